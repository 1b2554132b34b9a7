namespace TorvoZo.Design.ActionPadPanelDesigner
{
    using TorvoZo.Resources;
    using TorvoZo.Windows.Forms;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing.Design;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;
    using System.Runtime.Serialization;

    /// <summary>
    /// Designer for the root ActionPadPanel control.
    /// </summary>
    public class ActionPadPanelRootDesigner : DocumentDesigner
    {
        private void ShowPropertiesOfSelectedComponents()
        {
            ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;
            // Both services are required. If either is missing, the action silently does nothing.
            IPropertyEditorProviderService propertyEditorProviderService = this.GetService(typeof(IPropertyEditorProviderService)) as IPropertyEditorProviderService;
            if ((null != selectionService) && (null != propertyEditorProviderService))
            {
                ICollection selectedComp = selectionService.GetSelectedComponents();
                // Shows whatever is currently selected, which may be the root panel, child
                // buttons, or both.
                propertyEditorProviderService.ShowProperties(selectedComp);
            }
        }

        public override void DoDefaultAction()
        {
            this.ShowPropertiesOfSelectedComponents();
        }

        public override DesignerVerbCollection Verbs
        {
            get
            {
                // definiere die Verben
                DesignerVerbCollection verbs = new DesignerVerbCollection();
                string text = Localization.GetText(Properties.Resources.DesignerCommand_Rename, "ActionPadPanelRootDesigner_DesignerCommand_Rename");
                verbs.Add(new DesignerVerb(text, new EventHandler(this.DesignerVerb_EditName)));
                text = Localization.GetText(Properties.Resources.DesignerCommand_ShowProperties, "ActionPadPanelRootDesigner_DesignerCommand_ShowProperties");
                verbs.Add(new DesignerVerb(text, new EventHandler(this.DesignerVerb_ShowProperties)));

                return verbs;
            }
        }

        private void DesignerVerb_ShowProperties(object sender, System.EventArgs args)
        {
            this.ShowPropertiesOfSelectedComponents();
        }

        private void DesignerVerb_EditName(object sender, System.EventArgs args)
        {
            ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;
            if (null != selectionService)
            {
                Control selectedControl = selectionService.PrimarySelection as Control;

                // Renaming is only offered for an ActionPadPanel as the primary selection.
                // Anything else, including no selection, gets the message box below.
                if ((null != selectedControl) && (selectedControl is ActionPadPanel))
                {
                    // modaler Dialog, der Daten ändert
                    using (NameEditOnlyPropertyGridForm dlg = new NameEditOnlyPropertyGridForm(selectedControl))
                    {
                        dlg.ShowDialog();
                    }

                    // Achtung: Änderungen im Name werden dem Designer erst signalisiert wenn
                    // wir wenn wir den Dialog per Idle-Event Prozessor aktivieren
                    // wenn wir vorher manuell den Contol-Designer davon in Kenntnis setzen
                    // kommt es zu Abstürzen weil das Control noch nicht hundertprozentig initialisiert
                    // ist z.B. DataContext. D.h. ohne den folgenden Call steht der Name erst in der CS - Zeile
                    System.Windows.Forms.Application.DoEvents();
                }
                else
                {
                    MessageBox.Show("Name can only be changed on the root component!");
                }
            }
        }
    }

    /// <summary>
    /// In eine Designer-Kontrollen läßt sich erst dann ein neues Objekt durchs ziehen hereinziehen
    /// wenn die Toolbox GetToolboxItem einen entsprechenden Type liefert.
    /// Um allerdings eigene Types verwenden zu können benutzt man eine serialisierbare ToolboxItem, die
    /// das Erzeugen aller nötigen Konstruktoren selber übernimmt in seiner ToolboxItem Ableitung ist noch
    /// ein spezieller serialisierbarer Eintrag enthalten ( EntryAttribute ), der das Knecht Ruprecht
    /// zu überschreibende Serializable/Deserialize überflüssig macht.
    /// </summary>
    [Serializable()]
    internal class ActionPadPanelToolboxItem : ToolboxItem
    {
        /// <summary>
        /// Constructs a new instance of the ActionPadPanelToolboxItem class.
        /// </summary>
        public ActionPadPanelToolboxItem()
            : base(typeof(ActionPadPanel))
        { }

        public ActionPadPanelToolboxItem(IDictionary dict)
            : base(typeof(ActionPadPanel))
        {
            // Every entry is copied into Properties, keeping its key. A key that is
            // already present is overwritten.
            foreach (DictionaryEntry d in dict)
            {
                this.Properties[d.Key] = d.Value;
            }
        }

        /// <summary>
        /// Lets callers create the toolbox item for a type other than ActionPadPanel.
        /// </summary>
        public ActionPadPanelToolboxItem(Type type)
            : base(type)
        { }

        /// <summary>
        /// Construcst a ActionPadPanelToolboxItem from a serialization stream.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        private ActionPadPanelToolboxItem(SerializationInfo info, StreamingContext context)
        {
            // Deserialization constructor: restores the item's state from the serialized stream.
            this.Deserialize(info, context);
        }

        protected override IComponent[] CreateComponentsCore(IDesignerHost host, IDictionary defaultValues)
        {
            IComponent[] temp = base.CreateComponentsCore(host, defaultValues);

            // das Panel soll einen leeren Namen haben, da wir diesen aus der View holen wollen
            ActionPadPanel panel = temp[0] as ActionPadPanel;
            if (panel != null)
            {
                // An empty name lets the name be taken from the view instead of the default
                // generated one.
                panel.Name = string.Empty;
            }

            return temp;
        }
    }
}
