namespace TorvoZo.Design.ActionPadPanelDesigner
{
    using TorvoZo.Windows.Forms;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Collections.Generic;
    using System.Windows.Forms;

    /// <summary>
    /// Root designer host for a ActionPadPanel object.
    /// </summary>
    public class ActionPadPanelDesignerHost : DesignerHost
    {
        public ActionPadPanelDesignerHost()
            : base(new ServiceContainer())
        { }

        /// <summary>
        /// Lade alle ActionButton, die zum Panel gehören
        /// </summary>
        [Obsolete("From V02.00.00: use method 'GetComponents()' with the correct filter type!")]
        public ComponentCollection ActionButtons
        {
            get
            {
                // Copies the host's component list so the root can be dropped without touching the
                // container. The root is taken to be the first entry.
                ArrayList a = new ArrayList(this.Components);

                // erste letzt: Rootkomponente entfernen
                if (a.Count > 1)
                {
                    // erste löschen
                    a.RemoveAt(0);

                    // Everything after the first component, which is the root panel.
                    return new ComponentCollection(a.ToArray(typeof(IComponent)) as IComponent[]);
                }
                else
                {
                    // With only the root or nothing loaded, the result is an empty collection
                    // rather than null.
                    return new ComponentCollection(new IComponent[] { });
                }
            }
        }

        /// <summary>
        /// Lade alle Komponenten, die zum Panel gehören und dem gegebenen Filter entsprechen.
        /// </summary>
        /// <param name="filterType">
        /// Der Typ der Komponenten, die geliefert werden sollen.
        /// </param>
        /// <returns>
        /// Liste mit Komponenten des gegebenen Typs.
        /// </returns>
        public List<IComponent> GetComponents(Type filterType)
        {
            List<IComponent> list = new List<IComponent>();

            foreach (IComponent component in this.Components)
            {
                // IsAssignableFrom also matches subclasses, and passing typeof(IComponent) returns
                // every component including the root. A null filterType throws here.
                if (filterType.IsAssignableFrom(component.GetType()))
                {
                    list.Add(component);
                }
            }

            return list;
        }

        /// <summary>
        /// Holt die ausgewählten ActionButtons ab, inkl. der Root-Control
        /// </summary>
        internal ArrayList SelectedButtons
        {
            get
            {
                // Returns null, not an empty list, when no selection service is registered, so
                // callers must check for null.
                ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;

                if (selectionService == null)
                {
                    return null;
                }

                ArrayList list = new ArrayList(selectionService.GetSelectedComponents());

                // wenn Root-Componente dabei ist, aus der Liste entfernen
                if (list.Contains(this.RootComponent))
                {
                    // The root panel is removed so that only child controls remain.
                    list.Remove(this.RootComponent);
                }

                return list;
            }
        }

        /// <summary>
        /// Liefert die ausgewählte Komponente, wenn das Panel ausgewählt
        /// </summary>
        internal ArrayList SelectedPanels
        {
            get
            {
                // Returns an empty list when the root is not selected, and a list holding only the
                // root when it is. Other selected components are never included.
                ArrayList myList = new ArrayList();

                ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;

                if (selectionService == null)
                {
                    return null;
                }

                ArrayList list = new ArrayList(selectionService.GetSelectedComponents());

                if (list.Contains(this.RootComponent))
                {
                    myList = new ArrayList(new IComponent[] { this.RootComponent });
                }

                return myList;
            }
        }

        // Hilfsmethode, um das erzeugte Panel von Host zu erhalten
        internal Control GetView()
        {
            Control view = null;

            // Hole die Root-Komponente (= unser Basis-Control)
            IComponent comp = this.RootComponent;
            if (comp != null)
            {
                // der Host delegiert das Ausführen der meisten Methoden an den Designer des Controls
                // weil das nun nicht der Host ist muss ihn der Host erst besorgen. Mit dem Designer
                // kann dann mittels GetView das Control abgefragt werden.
                IRootDesigner designer = this.GetDesigner(comp) as IRootDesigner;

                if (designer != null)
                {
                    view = designer.GetView(ViewTechnology.Default) as Control;
                }
            }

            return view;
        }
            
        internal event EventHandler SelectionsChanged
        {
            add
            {
                // Locks on the host so that an add and a remove racing each other see the same
                // selection service. If no selection service exists, subscribing does nothing.
                lock (this)
                {
                    Object svc = this.GetService(typeof(ISelectionService));

                    if (svc is ISelectionService)
                    {
                        // Add the event.
                        ((ISelectionService)svc).SelectionChanged += value;
                    }
                }
            }

            remove
            {
                lock (this)
                {
                    Object svc = this.GetService(typeof(ISelectionService));

                    if (svc is ISelectionService)
                    {
                        // Remove the event.
                        ((ISelectionService)svc).SelectionChanged -= value;
                    }
                }
            }
        }

        /// <summary>
        /// generiert Control und fügt es via Designer-Operation im aktuellen Kontext ein
        /// </summary>
        /// <param name="toolboxItem"></param>
        public void AddNewControl(ToolboxItem toolboxItem)
        {
            IToolboxUser designer = this.GetDesigner(this.RootComponent) as IToolboxUser;
            if (designer != null)
            {
                // The root designer creates and places the component from the toolbox item. If the
                // root designer is not an IToolboxUser, nothing happens.
                designer.ToolPicked(toolboxItem);
            }
        }

        /// <summary>
        /// Liste der Kontrollen zum aktuellen Designer hinzufügen
        /// </summary>
        internal void AddControls(ArrayList controls, Point offset)
        {
            // All controls share one outer transaction, so a single undo removes the whole batch.
            // Each AddControl call nests its own transaction inside it.
            DesignerTransaction transaction = this.CreateTransaction("Add Component List");

            try
            {
                // füge alle Kontrollen hinzu
                foreach (object thisComp in controls)
                {
                    if (!(thisComp is Control))
                    {
                        // Non-control entries are skipped here but still passed on to
                        // SetSelectedComponents below.
                        continue;
                    }

                    this.AddControl(thisComp as Control, offset);
                }

                // markiere die neu hinzugefügten Komponenten als ausgewählt
                ISelectionService selectionService = this.GetService(typeof(ISelectionService)) as ISelectionService;

                if (selectionService != null)
                {
                    selectionService.SetSelectedComponents(controls);
                }

                transaction.Commit();
            }
            catch
            {
                // Any exception cancels the outer transaction and is swallowed, so callers get no
                // failure signal.
                transaction.Cancel();
            }
        }

        /// <summary>
        /// Controll zum aktuellen Designer hinzufügen
        /// </summary>
        internal void AddControl(Control control, Point offset)
        {
            DesignerTransaction transaction = this.CreateTransaction("Add Component");

            try
            {
                // evtl. Offset berücksichtigen
                Point p = control.Location;
                // Offset and modulo work on a copy of Location, which is assigned back only after
                // the position is final.
                p.X += offset.X;
                p.Y += offset.Y;

                // innerhalb des Panels einpassen
                p.X %= ((Control)this.RootComponent).Size.Width;
                p.Y %= ((Control)this.RootComponent).Size.Height;

                // Komponente einfügen
                control.Name = string.Empty;        // ACHTUNG Name muss vor dem Add gesetzt werden damit AsControlName bereits ein Get besitzt
                control.Location = p;
                // Computed before the control joins Components, so the control's own index is
                // never counted.
                control.TabIndex = this.CalculateNextTabIndex();
                // Registers the control with the host first, then makes it a child of the panel so
                // it shows on screen.
                this.Add(control);
                ((Control)this.RootComponent).Controls.Add(control);
                // Brings the control to the top of the z-order so it is not hidden behind existing
                // controls.
                control.BringToFront();

                transaction.Commit();
            }
            catch
            {
                transaction.Cancel();
                throw;
            }
        }

        private int CalculateNextTabIndex()
        {
            // Starts at -1 so that an empty host yields 0.
            int highestTabIndex = -1;

            foreach (object component in this.Components)
            {
                // Components that are not controls are ignored. The result is the highest TabIndex
                // plus 1; for example, indexes 0, 3 and 1 give 4.
                Control control = (component as IComponent) as Control;
                if (control != null)
                {
                    highestTabIndex = Math.Max(highestTabIndex, control.TabIndex);
                }
            }

            highestTabIndex++;

            return highestTabIndex;
        }

        /// <summary>
        /// Lade XML aus Objekt
        /// </summary>
        /// <param name="xmlString"></param>
        internal void LoadFromXmlString(string xmlString)
        {
            this.LoadFromXmlString(xmlString, null);
        }

        internal void LoadFromXmlString(string xmlString, string panelName)
        {
            // schmiere den alten, falls vorhanden
            if( this._designerLoader != null )
            {
                // The old loader is unregistered as an extender before it is disposed, so no dead
                // provider stays attached.
                if( this._designerLoader is IExtenderProvider )
                    this.RemoveExtenderProvider(this._designerLoader as IExtenderProvider);

                this._designerLoader.Dispose();
                this._designerLoader = null;
            }

            this._designerLoader = new MyXamlDesignerLoader(xmlString, panelName);        // der Loader erhält seine Daten im Konstruktor
            // Reload uses the new loader, which already holds its markup from the constructor. The
            // extender is added only after the reload.
            this.Reload();

            if( this._designerLoader is IExtenderProvider )
                this.AddExtenderProvider(this._designerLoader as IExtenderProvider);
        }

        public override void EndLoad(string baseClassName, bool successful, ICollection errorCollection)
        {
            // Only passes through to the base implementation.
            base.EndLoad(baseClassName, successful, errorCollection);
        }
    }

    internal class ActionPadDesignerTransaction : DesignerTransaction
    {
        private DesignerHost _host;

        internal ActionPadDesignerTransaction(DesignerHost host, string description) : base(description)
        {
            if (host == null)
            {
                throw new ArgumentNullException("host");
            }

            this._host = host;
            // The stack depth tracks nesting. Only the outermost transaction raises the opening
            // and opened events.
            this._host.Transactions.Push(this);

            if (this._host.Transactions.Count == 1)
            {
                this._host.OnTransactionOpening();
                this._host.OnTransactionOpened();
            }
        }

        protected override void OnCommit()
        {
            if (this._host != null)
            {
                // Pops without checking identity, so commits and cancels must happen in reverse
                // order of creation.
                this._host.Transactions.Pop();

                // The closing and closed events fire only when the last open transaction ends.
                if (this._host.Transactions.Count == 0)
                {
                    this._host.OnTransactionClosing(true);
                    this._host.OnTransactionClosed(true);
                }

                // Clearing the host makes any later commit or cancel on this transaction do
                // nothing, so the stack is never popped twice.
                this._host = null;
            }
        }

        protected override void OnCancel()
        {
            if (this._host != null)
            {
                this._host.Transactions.Pop();

                if (this._host.Transactions.Count == 0)
                {
                    this._host.OnTransactionClosing(false);
                    this._host.OnTransactionClosed(false);
                }

                this._host = null;
            }
        }
    }
}
