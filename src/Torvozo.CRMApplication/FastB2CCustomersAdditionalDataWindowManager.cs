/*
 * Drives a two-step wizard window that picks a B2C customer group first and then its members,
 * built on the AdditionalDataWindowManager base. The group step is the
 * FastGroupDisplayerAdditionalData created in the constructor, and the member step is whatever
 * that object exposes as NextAdditionalData. SetNewCurrentAttribute is the only place that changes
 * _currentAttribute and _currentControlContext, and it moves the event subscriptions along with
 * them; every overridden display property reads from the current step. GoToNext and GoToBack move
 * between the two steps, and FinishProcess saves through the group step and then records the
 * chosen group and customer ids for the caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using TorvoZo.Resources.CashDeskServices;
using TorvoZo.Windows.Forms;

using Torvozo.Internationalization;

using Torvozo.Services;

using Torvozo.CRMServices;

using Torvozo.PresentationLayer;

using Torvozo.Application;

using Torvozo.Helpers;

namespace Torvozo.CRMApplication
{
  public class FastB2CCustomersAdditionalDataWindowManager : AdditionalDataWindowManager
  {
    /// <summary>
    /// Order matters here: the group step must exist and have its control built before
    /// SetNewCurrentAttribute is called, and FinalizeInitialization reads _showTheWindow, so that
    /// value must already be set.
    /// </summary>
    public FastB2CCustomersAdditionalDataWindowManager(LoginView login, IWindowManager windowManagerOwner)
    {
      _windowManagerOwner = windowManagerOwner;
      _login = login;

      ValidationView isAllowedRight = TouchScreenServiceManager.MyInstance.GetTouchScreenRight();
      // A null right counts as allowed, so the touch-screen extension is off only when the service
      // returns a ValidationView whose Value is false.
      UseTouchScreenExtension = (isAllowedRight == null) || isAllowedRight.Value;

      Size = PresentationLayerHelper.cStandardWindowSize;

      _attributeFastGroup = new FastGroupDisplayerAdditionalData(login, this);
      _attributeFastGroup.CreateControl();

      // This is false when the group step reports ControlMustBeShow as false; the window then has
      // no current step, and ShowTheWindow reports this result to the caller.
      _showTheWindow = this.SetNewCurrentAttribute(_attributeFastGroup, CurrentControlContext.B2CCustomerGroup);

      FinalizeInitialization();
    }

    /// <summary>
    /// Returns the result of the first SetNewCurrentAttribute call made in the constructor; it is
    /// not recomputed afterwards.
    /// </summary>
    public bool ShowTheWindow()
    {
      return _showTheWindow;
    }

    /// <summary>
    /// Set only by FinishProcess; it stays null unless a group was selected and a linked entry with
    /// the B2CCustomer contact type was found.
    /// </summary>
    public string SelectedFamilyId { get; private set; }

    public string SelectedB2CCustomerId { get; private set; }

    /// <summary>
    /// This and the other display overrides below return null while no step is current, and
    /// otherwise forward to the current step.
    /// </summary>
    public override Icon TitleIcon
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return _currentAttribute.Icon;
      }
    }

    public override string TitleText
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return _currentAttribute.Title;
      }
    }

    public override string ControlHeader
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return _currentAttribute.ControlHeader;
      }

    }
    public override Control AdditionalDataControl
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return (Control)_currentAttribute.Control;
      }
    }

    public override Image DefinitionImage
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return _currentAttribute.DefinitionImage;
      }
    }

    public override string DefinitionText
    {
      get
      {
        if (_currentAttribute == null)
          return null;

        return _currentAttribute.DefinitionText;
      }
    }

    /// <summary>
    /// Starts from every action and removes the ones that do not apply. For example, on the group
    /// step with mandatory data filled the result is GoToNext, FinishProcess and
    /// EnabledCancelProcess; on the member step with mandatory data missing it is GoToBack,
    /// EnabledCancelProcess and AllowApplyToAll. In the None context, which lasts until the first
    /// successful SetNewCurrentAttribute, nothing is enabled.
    /// </summary>
    public override EnabledActions4AdditionalDataWindowEnum EnabledActions
    {
      get
      {
        EnabledActions4AdditionalDataWindowEnum enabledActions = EnabledActions4AdditionalDataWindowEnum.GoToBack | EnabledActions4AdditionalDataWindowEnum.GoToNext | EnabledActions4AdditionalDataWindowEnum.FinishProcess | EnabledActions4AdditionalDataWindowEnum.EnabledCancelProcess | EnabledActions4AdditionalDataWindowEnum.AllowApplyToAll;

        //No mandatory data field filled
        if ((_currentAttribute == null) || (!_currentAttribute.IsMandatoryDataFilled))
        {
          enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.FinishProcess;
        }

        //Total restrictions depending on the index
        switch (_currentControlContext)
        {
          case CurrentControlContext.B2CCustomerGroup:
            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToBack;
            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.AllowApplyToAll;
            break;

          case CurrentControlContext.B2CCustomers:
            enabledActions &= ~EnabledActions4AdditionalDataWindowEnum.GoToNext;
            break;

          default:
            enabledActions = EnabledActions4AdditionalDataWindowEnum.None;
            break;
        }

        return enabledActions;
      }
    }

    /// <summary>
    /// Removes the handlers that SetNewCurrentAttribute attached, then disposes the current step
    /// and its control, then disposes the group step.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (_currentAttribute != null)
        {
          if (_currentAttribute.Control != null)
            _currentAttribute.Control.Dispose();

          _currentAttribute.ValueChanged -= new ValueChangedEventHandler(UpdateContextFromValueChanged);
          ((INotifyPropertyChanged)_currentAttribute).PropertyChanged -= new PropertyChangedEventHandler(UpdateContextFromAttributeChanged);

          _currentAttribute.Dispose();
        }

        if (_attributeFastGroup != null)
          _attributeFastGroup.Dispose();
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// The only transition here is from the group step to the members step; on the member step this
    /// call just validates and returns. The previous step's Modified and FirstPresentation flags
    /// are cleared only when the member step was actually shown, so a refused switch leaves the
    /// group step unchanged.
    /// </summary>
    public override void GoToNext(bool withSkip)
    {
      Cursor = Cursors.WaitCursor;

      if ((_currentAttribute != null) && (_currentAttribute.ValidateValues()))
      {
        if (_currentControlContext == CurrentControlContext.B2CCustomerGroup)
        {
          IAdditionalData tmpPreviousAttribute = _currentAttribute;

          if (SetNewCurrentAttribute(_attributeFastGroup.NextAdditionalData, CurrentControlContext.B2CCustomers))
          {
            tmpPreviousAttribute.Modified = false;
            tmpPreviousAttribute.FirstPresentation = false;
          }
        }
      }
      Cursor = Cursors.Default;
    }

    /// <summary>
    /// Clears FirstPresentation on whichever step is current, even on the group step, where nothing
    /// else changes.
    /// </summary>
    public override void GoToBack()
    {
      Cursor = Cursors.WaitCursor;
      if (_currentAttribute != null)
      {
        _currentAttribute.FirstPresentation = false;
      }

      if (_currentControlContext == CurrentControlContext.B2CCustomers)
      {
        SetNewCurrentAttribute(_attributeFastGroup, CurrentControlContext.B2CCustomerGroup);
      }
      Cursor = Cursors.Default;
    }

    /// <summary>
    /// Returns false with no side effects when the current step fails validation. Otherwise
    /// DialogResult is set to OK before saving, and the return value becomes the group step's save
    /// result.
    /// </summary>
    public override bool FinishProcess(bool withSkip)
    {
      bool result = false;
      if ((_currentAttribute != null) && (_currentAttribute.ValidateValues()))
      {
        Cursor = Cursors.WaitCursor;

        this.DialogResult = DialogResult.OK;

        result = true;

        if (_attributeFastGroup != null)
        {
          result = _attributeFastGroup.SaveDataOnFinishProcess();

          // Cleared first, so a finish that finds no matching entry leaves both ids null instead
          // of keeping values from an earlier call.
          SelectedB2CCustomerId = null;
          SelectedFamilyId = null;
          if ((!String.IsNullOrEmpty(_attributeFastGroup.SelectedGroupId)) &&
              (_attributeFastGroup.NextAdditionalData != null))
          {
            bool existsPre = false;

            // Previously linked members take precedence: the first entry whose ContactType is
            // B2CCustomer wins, and the newly linked list is searched only when none is found
            // here. For example, if the previous list holds only other contact types and the new
            // list holds X with type B2CCustomer, SelectedB2CCustomerId becomes X's id.
            List<B2CCustomerView> b2cCustomers = _attributeFastGroup.NextAdditionalData.PreviousLinkedFastB2CCustomers;
            if ((b2cCustomers != null) && (b2cCustomers.Count > 0))
            {
              foreach (B2CCustomerView b2cc in b2cCustomers)
              {
                if (b2cc.ContactType == B2CCustomerContactTypeEnum.B2CCustomer)
                {
                  existsPre = true;
                  SelectedFamilyId = _attributeFastGroup.SelectedGroupId;
                  // The id taken is that of the personal entry.
                  SelectedB2CCustomerId = b2cc.Id;

                  break;
                }
              }
            }

            if (!existsPre)
            {
              b2cCustomers = _attributeFastGroup.NextAdditionalData.NewLinkedFastB2CCustomers;
              if ((b2cCustomers != null) && (b2cCustomers.Count > 0))
              {
                foreach (B2CCustomerView b2cc in b2cCustomers)
                {
                  if (b2cc.ContactType == B2CCustomerContactTypeEnum.B2CCustomer)
                  {
                    SelectedFamilyId = _attributeFastGroup.SelectedGroupId;
                    SelectedB2CCustomerId = b2cc.Id;

                    break;
                  }
                }
              }
            }
          }
        }

        Cursor = Cursors.Default;
      }

      return result;
    }

    /// <summary>
    /// Passes a message-box request on to the base class's OnStandardMessageBoxRequired and ignores
    /// null arguments.
    /// </summary>
    internal void ShowStandardMessageBox(StandardMessageBoxEventArgs e)
    {
      if (e != null)
        OnStandardMessageBoxRequired(e);
    }

    /// <summary>
    /// Refuses a null step or one whose ControlMustBeShow is false; in that case the current step
    /// and context stay unchanged and the method returns false. On success the old step's handlers
    /// are removed before the new ones are added, so only the current step can refresh the window.
    /// Removing with a fresh delegate works because delegates compare equal by target and method.
    /// </summary>
    private bool SetNewCurrentAttribute(IAdditionalData newCurrentAttribute, CurrentControlContext newContext)
    {
      bool result = false;

      if ((newCurrentAttribute != null) && (newCurrentAttribute.ControlMustBeShow))
      {
        if (_currentAttribute != null)
        {
          _currentAttribute.ValueChanged -= new ValueChangedEventHandler(UpdateContextFromValueChanged);
          ((INotifyPropertyChanged)_currentAttribute).PropertyChanged -= new PropertyChangedEventHandler(UpdateContextFromAttributeChanged);
        }

        _currentAttribute = newCurrentAttribute;

        _currentAttribute.ValueChanged += new ValueChangedEventHandler(UpdateContextFromValueChanged);
        ((INotifyPropertyChanged)_currentAttribute).PropertyChanged += new PropertyChangedEventHandler(UpdateContextFromAttributeChanged);

        _currentControlContext = newContext;

        this.UpdateContext();

        result = true;
      }

      return result;
    }

    /// <summary>
    /// Raises PropertyChanged for every property the window exposes, including ApplyToAll from the
    /// base class, so bound views read them again after a step switch.
    /// </summary>
    private void UpdateContext()
    {
      // Refresh window context
      OnPropertyChanged(new PropertyChangedEventArgs("TitleIcon"));
      OnPropertyChanged(new PropertyChangedEventArgs("TitleText"));
      OnPropertyChanged(new PropertyChangedEventArgs("ControlHeader"));
      OnPropertyChanged(new PropertyChangedEventArgs("AdditionalDataControl"));
      OnPropertyChanged(new PropertyChangedEventArgs("DefinitionImage"));
      OnPropertyChanged(new PropertyChangedEventArgs("DefinitionText"));
      OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
      OnPropertyChanged(new PropertyChangedEventArgs("ApplyToAll"));
    }

    /// <summary>
    /// A value edit refreshes only EnabledActions, which depends on IsMandatoryDataFilled; a
    /// property change on the step refreshes everything instead.
    /// </summary>
    private void UpdateContextFromValueChanged(object sender, ValueChangedEventArgs e)
    {
      OnPropertyChanged(new PropertyChangedEventArgs("EnabledActions"));
    }

    private void UpdateContextFromAttributeChanged(object sender, PropertyChangedEventArgs e)
    {
      UpdateContext();
    }

    private void FinalizeInitialization()
    {
      if (_showTheWindow)
        UpdateContext();
    }

    private IWindowManager _windowManagerOwner;

    private LoginView _login;

    private FastGroupDisplayerAdditionalData _attributeFastGroup;

    private IAdditionalData _currentAttribute;
    private CurrentControlContext _currentControlContext = CurrentControlContext.None;

    private bool _showTheWindow;

    /// <summary>
    /// None holds until the first successful SetNewCurrentAttribute; the other two values are the
    /// two wizard steps.
    /// </summary>
    private enum CurrentControlContext
    {
      None,
      B2CCustomerGroup,
      B2CCustomers
    }
  }
}
