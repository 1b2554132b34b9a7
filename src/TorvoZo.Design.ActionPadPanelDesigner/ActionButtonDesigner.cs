/*
 * Adds design-time behaviour for ActionButton controls: the default action and a "show properties"
 * verb hand the current selection to an IPropertyEditorProviderService, and four size verbs set
 * PredefinedSize on every selected ActionButton. All four size verbs share one handler,
 * DesignerVerb_ModifyPredefinedSize. It tells them apart only by the CommandID each verb carries,
 * maps that to a SizeType and applies it inside one designer transaction. Each button is changed
 * between component-change notifications. SelectionRules reads the same PredefinedSize value, so
 * after a preset size is applied the designer shows only move handles, and choosing Custom brings
 * back full resizing.
 */
using System;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.ComponentModel;
using System.ComponentModel.Design;

using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
  public class ActionButtonDesigner : ControlDesigner
  {
    /// <summary>
    /// Both services are looked up on every call, and nothing happens if either is missing. The
    /// whole selection is passed on, so it may include components that are not ActionButtons.
    /// </summary>
    private void ShowPropertiesOfSelectedComponents()
    {
      ISelectionService selService = GetService(typeof(ISelectionService)) as ISelectionService;
      IPropertyEditorProviderService designer = GetService(typeof(IPropertyEditorProviderService))
                                                         as IPropertyEditorProviderService;
      if (selService != null && designer != null)
      {
        System.Collections.ICollection selectedComponents = selService.GetSelectedComponents();
        designer.ShowProperties(selectedComponents);
      }
    }

    public override void DoDefaultAction()
    {
      ShowPropertiesOfSelectedComponents();
    }

    /// <summary>
    /// Any control that is not an ActionButton, or one whose PredefinedSize is None, can be moved
    /// and resized on all four edges. Any other PredefinedSize leaves only Moveable and Visible,
    /// which removes the resize handles.
    /// </summary>
    public override SelectionRules SelectionRules
    {
      get
      {
        SelectionRules sr = SelectionRules.Moveable
                          | SelectionRules.Visible
                          | SelectionRules.TopSizeable
                          | SelectionRules.BottomSizeable
                          | SelectionRules.LeftSizeable
                          | SelectionRules.RightSizeable;
        ActionButton button = this.Control as ActionButton;
        if (button != null && button.PredefinedSize != ActionButton.SizeType.None)
        {
          sr = SelectionRules.Moveable
             | SelectionRules.Visible;
        }
        return sr;
      }
    }

    /// <summary>
    /// The four size commands share one group GUID and differ only by number (1 to 4), while
    /// ShowProperties has its own group. DesignerVerb_ModifyPredefinedSize compares these by value
    /// to find which verb was clicked.
    /// </summary>
    private static class ActionButtonCommands
    {
      private static readonly Guid MenuGroupSize = new Guid("7972DEE3-8DBB-4fe7-B236-B87AD897E26B");
      public static readonly CommandID SizeTypeCustom = new CommandID(MenuGroupSize, 1);
      public static readonly CommandID SizeTypeNormal = new CommandID(MenuGroupSize, 2);
      public static readonly CommandID SizeTypeLarge  = new CommandID(MenuGroupSize, 3);
      public static readonly CommandID SizeTypeBroad  = new CommandID(MenuGroupSize, 4);

      private static readonly Guid MenuGroupProps = new Guid("6B114A25-32DD-4744-B88A-9CDB1EA92A03");
      public static readonly CommandID ShowProperties = new CommandID(MenuGroupProps, 1);
    }

    /// <summary>
    /// The collection is built again on every get, in this order: Normal, Large, Broad, Custom,
    /// then Properties. Each label comes from Localization.GetText, given a resource value and a
    /// key string.
    /// </summary>
    public override DesignerVerbCollection Verbs
    {
      get
      {
        DesignerVerbCollection verbs = new DesignerVerbCollection();

        string localizedLabel = TorvoZo.Resources.Localization.GetText(TorvoZo.Design.Properties.Resources.DesignerCommand_SetButtonSizeNormal, "ActionButtonDesigner_DesignerCommand_SetButtonSizeNormal");
        verbs.Add(new DesignerVerb(localizedLabel, DesignerVerb_ModifyPredefinedSize, ActionButtonCommands.SizeTypeNormal));

        localizedLabel = TorvoZo.Resources.Localization.GetText(TorvoZo.Design.Properties.Resources.DesignerCommand_SetButtonSizeLarge, "ActionButtonDesigner_DesignerCommand_SetButtonSizeLarge");
        verbs.Add(new DesignerVerb(localizedLabel, DesignerVerb_ModifyPredefinedSize, ActionButtonCommands.SizeTypeLarge));

        localizedLabel = TorvoZo.Resources.Localization.GetText(TorvoZo.Design.Properties.Resources.DesignerCommand_SetButtonSizeBroad, "ActionButtonDesigner_DesignerCommand_SetButtonSizeBroad");
        verbs.Add(new DesignerVerb(localizedLabel, DesignerVerb_ModifyPredefinedSize, ActionButtonCommands.SizeTypeBroad));

        localizedLabel = TorvoZo.Resources.Localization.GetText(TorvoZo.Design.Properties.Resources.DesignerCommand_SetButtonSizeCustom, "ActionButtonDesigner_DesignerCommand_SetButtonSizeCustom");
        verbs.Add(new DesignerVerb(localizedLabel, DesignerVerb_ModifyPredefinedSize, ActionButtonCommands.SizeTypeCustom));

        localizedLabel = TorvoZo.Resources.Localization.GetText(TorvoZo.Design.Properties.Resources.DesignerCommand_ShowProperties, "ActionButtonDesigner_DesignerCommand_ShowProperties");
        verbs.Add(new DesignerVerb(localizedLabel, DesignerVerb_ShowProperties, ActionButtonCommands.ShowProperties));

        return verbs;
      }
    }

    private void DesignerVerb_ShowProperties(object sender, EventArgs args)
    {
      ShowPropertiesOfSelectedComponents();
    }

    /// <summary>
    /// Without an IDesignerHost no button is changed. Components that are not ActionButtons are
    /// skipped. If any change throws, the transaction is cancelled and the exception is not
    /// rethrown, so the caller gets no error.
    /// </summary>
    private void ModifyPredefinedSize(System.Collections.ICollection selectedComponents, ActionButton.SizeType newPredefinedSize)
    {
      IDesignerHost host = GetService(typeof(IDesignerHost)) as IDesignerHost;

      if (host != null)
      {
        DesignerTransaction tx = host.CreateTransaction("resize button");
        try
        {
          foreach (object component in selectedComponents)
          {
            ActionButton target = component as ActionButton;
            if (target != null)
            {
              ModifyPredefinedSize(target, newPredefinedSize);
            }
          }
          tx.Commit();
        }
        catch
        {
          tx.Cancel();
        }
      }
    }

    /// <summary>
    /// Buttons that already hold newValue are left alone and raise no notifications. The
    /// Changing/Changed pair around the assignment tells the host the property, the old value and
    /// the new value. If there is no IComponentChangeService, the value is still set, only without
    /// notifications.
    /// </summary>
    private void ModifyPredefinedSize(ActionButton button, ActionButton.SizeType newValue)
    {
      if(button == null) throw new ArgumentNullException("button");

      ActionButton.SizeType oldValue = button.PredefinedSize;
      if (!oldValue.Equals(newValue))
      {
        // The lookup is by the literal name "PredefinedSize", so renaming that property changes
        // what this descriptor finds.
        PropertyDescriptor sizeProperty = TypeDescriptor.GetProperties(button)["PredefinedSize"];
        IComponentChangeService changeService = GetService(typeof(IComponentChangeService)) as IComponentChangeService;
        if (changeService != null) changeService.OnComponentChanging(button, sizeProperty);

        button.PredefinedSize = newValue;

        if (changeService != null) changeService.OnComponentChanged(button, sizeProperty, oldValue, newValue);
      }
    }

    /// <summary>
    /// Example: a verb whose CommandID is (size group, 3) matches SizeTypeLarge and sets
    /// SizeType.Large. Custom maps to SizeType.None, which restores resize handles through
    /// SelectionRules. A sender that is not a DesignerVerb, or a missing selection service, does
    /// nothing.
    /// </summary>
    private void DesignerVerb_ModifyPredefinedSize(object sender, EventArgs args)
    {
      ISelectionService selService = GetService(typeof(ISelectionService)) as ISelectionService;

      if (selService != null)
      {
        System.Collections.ICollection selectedComponents = selService.GetSelectedComponents();
        DesignerVerb verb = sender as DesignerVerb;

        if (verb != null)
        {
          if (ActionButtonCommands.SizeTypeNormal.Equals(verb.CommandID))
          {
            ModifyPredefinedSize(selectedComponents, ActionButton.SizeType.Normal);
            return;
          }
          if (ActionButtonCommands.SizeTypeLarge.Equals(verb.CommandID))
          {
            ModifyPredefinedSize(selectedComponents, ActionButton.SizeType.Large);
            return;
          }
          if (ActionButtonCommands.SizeTypeBroad.Equals(verb.CommandID))
          {
            ModifyPredefinedSize(selectedComponents, ActionButton.SizeType.Broad);
            return;
          }
          if (ActionButtonCommands.SizeTypeCustom.Equals(verb.CommandID))
          {
            ModifyPredefinedSize(selectedComponents, ActionButton.SizeType.None);
            return;
          }
        }
      }
    }
  }
}
