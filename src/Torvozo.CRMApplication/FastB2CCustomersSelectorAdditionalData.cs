/*
 * Represents the member-selection step of the customer-group wizard as an IAdditionalData,
 * wrapping a FastMembersSelectorControlManager that is shown through a ControlGenericSelector.
 * CreateControl builds the manager and the control. Each value change in the manager marks the
 * step modified, invalidates the cached validation and is raised again as ValueChanged.
 * ValidateValues caches its result and, on success, takes a snapshot of the manager's four
 * customer lists: previous-linked, new-linked, to-delete and to-unlink. SaveDataOnFinishProcess
 * then works through the delete and unlink lists using the customer and link services.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Torvozo.Services;

using Torvozo.CRMServices;

using Torvozo.PresentationLayer;

using TorvoZo.Windows.Forms;


namespace Torvozo.CRMApplication
{
  internal class FastB2CCustomersSelectorAdditionalData : Torvozo.Application.IAdditionalData, INotifyPropertyChanged, IDisposable
  {
    /// <summary>
    /// Control stays null until CreateControl runs; _isInitialized is set last so that manager
    /// events are ignored until construction is complete.
    /// </summary>
    public FastB2CCustomersSelectorAdditionalData(LoginView login, IWindowManager windowManagerOwner, B2CCustomerView fastGroup, int newMembersQuantity, bool isNewCreatedGroup)
    {
      _login = login;
      _windowManagerOwner = windowManagerOwner;
      _fastGroup = fastGroup;
      _newMembersQuantity = newMembersQuantity;
      _isNewCreatedGroup = isNewCreatedGroup;

      _typeDisplay = HelperClass.B2CCustomerSimpleTypeDisplay;

      Control = null;
      ControlMustBeShow = true;
      FirstPresentation = true;
      Modified = false;

      _isInitialized = true;
    }

    /// <summary>
    /// Reading this property may run validation. It returns null whenever validation fails, and
    /// otherwise the snapshot taken by the last successful ValidateValues.
    /// </summary>
    public List<B2CCustomerView> PreviousLinkedFastB2CCustomers
    {
      get
      {
        if (!ValidateValues())
          return null;

        return _finalPreviousLinkedFastB2cCustomers;
      }
      private set { _finalPreviousLinkedFastB2cCustomers = value; }
    }

    /// <summary>
    /// Follows the same rule as PreviousLinkedFastB2CCustomers, for the newly linked entries.
    /// </summary>
    public List<B2CCustomerView> NewLinkedFastB2CCustomers
    {
      get
      {
        if (!ValidateValues())
          return null;

        return _finalNewLinkedFastB2cCustomers;
      }
      private set { _finalNewLinkedFastB2cCustomers = value; }
    }

    /// <summary>
    /// Returns false without calling any service if validation fails. Deletions run before unlinks,
    /// and each call is still attempted after earlier ones fail. Failure messages are joined with
    /// newlines into one ValidationView passed to ShowValidationViewMessage; for example, failures
    /// "A" and "B" give "A\nB". Once validation has passed, the method returns true whatever the
    /// individual calls returned.
    /// </summary>
    public bool SaveDataOnFinishProcess()
    {
      if (!ValidateValues())
        return false;
      
      ValidationView vv;

      //Remove Customers
      if ((_b2CCustomersToDelete != null) && (_b2CCustomersToDelete.Count > 0))
      {
        vv = null;
        foreach (B2CCustomerView b2cc in _b2CCustomersToDelete)
        {
          ValidationView tmpResult = B2CCustomerServiceManager.MyInstance.RemoveObject(_login, b2cc);

          //Dump an exception
          if ((tmpResult != null) && (!tmpResult.Value))
          {
            if (vv == null)
              vv = new ValidationView(false);

            if (!String.IsNullOrEmpty(tmpResult.Message))
              vv.Message += (String.IsNullOrEmpty(vv.Message) ? null : "\n") + tmpResult.Message;
          }
        }

        Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, vv);
      }

      //Remove Link Group - Customers
      if ((_b2CCustomersToUnlink != null) && (_b2CCustomersToUnlink.Count > 0))
      {
        vv = null;

        // The group is described once as a ShortView and reused as the parent for every unlink
        // call; each member gets its own ShortView as the child.
        ShortView sv = new ShortView();
        sv.Id = _fastGroup.Id;
        sv.ShortName = _fastGroup.InternalReference;
        sv.StringRepresentation = _fastGroup.ToString();

        foreach (B2CCustomerView b2cc in _b2CCustomersToUnlink)
        {
          ShortView cusSv = new ShortView();
          cusSv.Id = b2cc.Id;
          cusSv.ShortName = b2cc.InternalReference;
          cusSv.StringRepresentation = b2cc.ToString();

          ValidationView tmpResult = B2CCustomerLinkServiceManager.MyInstance.RemoveChildLink(_login, sv, cusSv);

          //Dump an exception
          if ((tmpResult != null) && (!tmpResult.Value))
          {
            if (vv == null)
              vv = new ValidationView(false);

            if (!String.IsNullOrEmpty(tmpResult.Message))
              vv.Message += (String.IsNullOrEmpty(vv.Message) ? null : "\n") + tmpResult.Message;
          }
        }
        Application.HelperClass.ShowValidationViewMessage(_windowManagerOwner, vv);
      }
      return true;
    }

    #region IAdditionalData Members
    /// <summary>
    /// These display values come from the simple type display for B2C customers; the header is
    /// always empty.
    /// </summary>
    public Icon Icon
    {
      get { return _typeDisplay.Icon; }
    }
    public string Title
    {
      get { return _typeDisplay.PluralText; }
    }

    public string ControlHeader
    {
      get { return String.Empty; }
    }
    public Image DefinitionImage
    {
      get { return _typeDisplay.Image; }
    }

    public string DefinitionText
    {
      get { return _typeDisplay.GlossaryDefinition; }
    }

    public Control Control { get; protected set; }
    public bool ControlMustBeShow { get; protected set; }

    public bool FirstPresentation { get; set; }

    public bool Modified { get; set; }

    /// <summary>
    /// Stays false until CreateControl has built the manager.
    /// </summary>
    public bool IsMandatoryDataFilled
    {
      get
      {
        if (_createdControlManager == null)
          return false;

        return _createdControlManager.IsMandatoryDataFilled;
      }
    }

    /// <summary>
    /// Does something only while Control is null and a group is set, so the control is built at
    /// most once. Resetting _validateValues makes the next ValidateValues call consult the new
    /// manager.
    /// </summary>
    public void CreateControl()
    {
      if ((Control == null) && (_fastGroup != null))
      {
        FirstPresentation = true;

        _createdControlManager = new FastMembersSelectorControlManager(_windowManagerOwner, _login, _fastGroup, _newMembersQuantity, _isNewCreatedGroup);
        _createdControlManager.OneValueChanged += new ValueChangedEventHandler(ControlManager_OneValueChanged);
        _createdControl = new ControlGenericSelector(_createdControlManager);

        Control = _createdControl;

        _validateValues = false;
      }
    }

    /// <summary>
    /// _validateValues works as a cache: once it is true, later calls return true without asking
    /// the manager again, until ControlManager_OneValueChanged or CreateControl resets it. While it
    /// is false, each call clears all four lists first, so a failed validation never leaves lists
    /// from an earlier success behind.
    /// </summary>
    public bool ValidateValues()
    {
      if (!_validateValues)
      {
        //Clean values to consume
        PreviousLinkedFastB2CCustomers = null;
        NewLinkedFastB2CCustomers = null;
        _b2CCustomersToDelete = null;
        _b2CCustomersToUnlink = null;

        if ((_createdControlManager != null) && (_createdControlManager.IsMandatoryDataFilled))
        {
          _validateValues = _createdControlManager.ValidateValues();
          if (_validateValues)
          {
            PreviousLinkedFastB2CCustomers = _createdControlManager.PreviousLinkedFastB2CCustomers;
            NewLinkedFastB2CCustomers = _createdControlManager.NewLinkedFastB2CCustomers;
            _b2CCustomersToDelete = _createdControlManager.B2CCustomersToDelete;
            _b2CCustomersToUnlink = _createdControlManager.B2CCustomersToUnlink;
          }
        }
      }

      return _validateValues;
    }

    #endregion IAdditionalData Members

    public event ValueChangedEventHandler ValueChanged;

    /// <summary>
    /// Raising the event after disposal throws ObjectDisposedException; OnPropertyChanged below
    /// follows the same rule.
    /// </summary>
    protected void OnValueChanged(ValueChangedEventArgs e)
    {
      if (Disposed)
        throw new ObjectDisposedException(GetType().Name);

      if (ValueChanged != null)
        ValueChanged(this, e);
    }

    #region INotifyPropertyChanged Members
    /// <summary>
    /// Occurs when a property value changes.
    /// </summary>
    public virtual event PropertyChangedEventHandler PropertyChanged;

    /// <summary>
    /// Raises the <see cref="PropertyChanged"/> event.
    /// </summary>
    /// <param name="e">A <see cref="PropertyChangedEventArgs"/> that contains the event data.</param>
    protected virtual void OnPropertyChanged(PropertyChangedEventArgs e)
    {
      if (Disposed)
        throw new ObjectDisposedException(GetType().Name);

      if (PropertyChanged != null)
        PropertyChanged(this, e);
    }

    #endregion INotifyPropertyChanged Members

    #region IDisposable Members

    private bool Disposed { get; set; }

    /// <summary>
    /// Performs the operations associated with freeing, releasing, or resetting resources.
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
    }

    /// <summary>
    /// The Disposed flag turns repeated calls into no-ops and also makes the raise methods above
    /// throw.
    /// </summary>
    protected void Dispose(bool disposing)
    {
      if (!Disposed)
      {
        if (disposing)
        {
          if (_createdControl != null)
            _createdControl.Dispose();
          Control = null;

          if (_createdControlManager != null)
          {
            _createdControlManager.OneValueChanged -= new ValueChangedEventHandler(ControlManager_OneValueChanged);
            _createdControlManager.Dispose();
          }
        }

        Disposed = true;
      }
    }
    #endregion IDisposable Members

    /// <summary>
    /// Each edit in the manager invalidates the cached validation and marks the step modified
    /// before ValueChanged is raised again, so listeners that then read validation results get
    /// fresh data.
    /// </summary>
    private void ControlManager_OneValueChanged(object sender, ValueChangedEventArgs e)
    {
      if (!_isInitialized)
        return;

      _validateValues = false;
      Modified = true;

      OnValueChanged(e);
    }

    private FastMembersSelectorControlManager _createdControlManager;
    private Control _createdControl;
    private TypeDisplay _typeDisplay = default(TypeDisplay);

    private LoginView _login;
    IWindowManager _windowManagerOwner;
    private B2CCustomerView _fastGroup;
    private int _newMembersQuantity;

    private bool _isNewCreatedGroup;
    private bool _isInitialized;
    private bool _validateValues;
    private List<B2CCustomerView> _b2CCustomersToUnlink;
    private List<B2CCustomerView> _b2CCustomersToDelete;

    private List<B2CCustomerView> _finalPreviousLinkedFastB2cCustomers;
    private List<B2CCustomerView> _finalNewLinkedFastB2cCustomers;
  }
}
