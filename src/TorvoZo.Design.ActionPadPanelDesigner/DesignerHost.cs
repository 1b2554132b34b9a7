/*
 * Hosts a design surface in which DesignerHost acts as the container, the service provider, the
 * component-change notifier, the extender registry and the loader host all at once, so several
 * registered services resolve to this same object. Components enter through CreateComponent or
 * Add, which site each one under a unique name and attach a designer; the first component gets the
 * root designer and becomes RootComponent. Remove and DestroyComponent undo those steps, and
 * DestroyComponent wraps them in a transaction. Five services are built lazily through
 * OnCreateService and cached in fields that GlobalInvoke, IsLocked and Dispose read.
 * DesignerOptionService keeps grid settings per page, and DesignerSerializationService copies
 * ActionButton objects through a binary memory stream.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Reflection;
using TorvoZo.Resources;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    /// <summary>
    /// Implements the designer interfaces itself and registers itself in serviceContainer for five
    /// of them, so a request for IDesignerHost, IContainer, IComponentChangeService,
    /// IExtenderProviderService or IExtenderListService returns this same instance.
    /// </summary>
    public class DesignerHost : IDisposable, IContainer, IDesignerHost, IServiceContainer, IServiceProvider, IComponentChangeService, IExtenderProviderService, IExtenderListService, IDesignerLoaderHost
    {
        /// <summary>
        /// Holds every service: both constructors create it and register the standard set, and the
        /// public AddService, RemoveService and GetService methods forward to it.
        /// </summary>
        private IServiceContainer serviceContainer;
        /// <summary>
        /// These fields are filled by OnCreateService the first time the matching service is
        /// requested through its creator callback; Dispose disposes whichever of them hold an
        /// IDisposable instance.
        /// </summary>
        private SelectionService selectionService;
        private NameCreationService nameCreationService;
        private TypeDescriptorFilterService typeDescriptorFilterService;
        private TypeResolutionService typeResolutionService;
        private MenuCommandService menuCommandService;
        private DesignerOptionService designerOptionService;
        private DesignerSerializationService designerSerializationService;

        /// <summary>
        /// XmlString, Loading and Reload read it, and Dispose disposes it and then clears it.
        /// </summary>
        protected DesignerLoader _designerLoader;

        /// <summary>
        /// Open transactions, innermost on top; InTransaction and TransactionDescription read it,
        /// and Transactions exposes it to other code in the assembly.
        /// </summary>
        private Stack<DesignerTransaction> transactions = new Stack<DesignerTransaction>();

        /// <summary>
        /// Sited components in order of addition; index 0 is the root component, because Add gives
        /// the root designer to whichever component brings the count to one.
        /// </summary>
        private List<IComponent> components = new List<IComponent>();
        /// <summary>
        /// Registered extender providers, kept without duplicates; Add registers components and
        /// designers that implement IExtenderProvider here, and Remove unregisters the component.
        /// </summary>
        private ArrayList extenders = new ArrayList();
        /// <summary>
        /// Maps each component to the designer Add created for it; Remove disposes that designer
        /// and drops the entry.
        /// </summary>
        private Hashtable designerTable = new Hashtable();
        /// <summary>
        /// Set at the end of Dispose(bool), so a second call, including the finalizer's, skips the
        /// cleanup.
        /// </summary>
        protected bool disposed = false;


        /// <summary>
        /// Creates a host whose service lookups go only to its own container.
        /// </summary>
        internal DesignerHost()
        {
            serviceContainer = new ServiceContainer();
            AttachStandardServices();
        }

        /// <summary>
        /// The ServiceContainer passes requests it cannot satisfy to parentProvider.
        /// </summary>
        internal DesignerHost(IServiceProvider parentProvider)
        {
            serviceContainer = new ServiceContainer(parentProvider);
            AttachStandardServices();
        }

        /// <summary>
        /// Registers this object for the five interfaces it implements, fixed instances for naming,
        /// designer creation, selection, property editors and the toolbox, and one creator callback
        /// for the remaining five services, which are built on first request.
        /// </summary>
        private void AttachStandardServices()
        {
            serviceContainer.AddService(typeof(IContainer), this);
            serviceContainer.AddService(typeof(IDesignerHost), this);
            serviceContainer.AddService(typeof(IComponentChangeService), this);
            serviceContainer.AddService(typeof(IExtenderProviderService), this);
            serviceContainer.AddService(typeof(IExtenderListService), this);

            serviceContainer.AddService(typeof(INameCreationService), new NameCreationService());
            serviceContainer.AddService(typeof(IDesignerCreationService), new DesignerCreationService());
            serviceContainer.AddService(typeof(ISelectionService), new SelectionService(this));
            serviceContainer.AddService(typeof(IPropertyEditorProviderService), new PropertyEditorProviderService());
            serviceContainer.AddService(typeof(System.Drawing.Design.IToolboxService), new ToolboxService());
            // One callback serves all five lazily created types; OnCreateService picks the
            // instance by the requested type.
            ServiceCreatorCallback creator = new ServiceCreatorCallback(OnCreateService);
            serviceContainer.AddService(typeof(System.ComponentModel.Design.IMenuCommandService), creator);
            serviceContainer.AddService(typeof(IDesignerSerializationService), creator);
            serviceContainer.AddService(typeof(ITypeDescriptorFilterService), creator);
            serviceContainer.AddService(typeof(ITypeResolutionService), creator);
            serviceContainer.AddService(typeof(IDesignerOptionService), creator);
        }

        internal IServiceContainer ServiceContainer
        {
            get
            {
                return serviceContainer;
            }
        }

        internal Stack<DesignerTransaction> Transactions
        {
            get
            {
                return transactions;
            }
        }

        /// <summary>
        /// Without a loader, this returns a document holding only the empty root element.
        /// </summary>
        internal string XmlString
        {
            get
            {
                string xml = string.Empty;
                if (_designerLoader != null)
                {
                    // Flush pushes pending designer changes into the loader first, so the text
                    // matches the current design; the cast that follows requires the loader to be
                    // a MyXamlDesignerLoader.
                    _designerLoader.Flush();
                    xml = ((MyXamlDesignerLoader)_designerLoader).XmlString;
                }
                else
                {
                    xml = "<?xml version='1.0' encoding='utf-8'?><MyXaml></MyXaml>";
                }
                return xml;
            }
        }

        /// <summary>
        /// Runs a menu command across the design surface and returns the menu command service's
        /// result for it.
        /// </summary>
        internal bool GlobalInvoke(CommandID commandID)
        {
            // The returned service is discarded: the request reaches OnCreateService, which stores
            // the new instance in menuCommandService for the next line.
            if (menuCommandService == null)
                GetService(typeof(System.ComponentModel.Design.IMenuCommandService));

            bool result = menuCommandService.GlobalInvoke(commandID);

            // bug workaround: standard command 'Lock Controls' doesn't fire LockChanged
            if (result && commandID == StandardCommands.LockControls)
                OnLockChanged(EventArgs.Empty);

            return result;
        }

        /// <summary>
        /// Reports the checked state of the standard Lock Controls command; when that command is
        /// not registered the result stays false.
        /// </summary>
        public bool IsLocked()
        {
            // Same lazy creation as in GlobalInvoke, filling menuCommandService.
            if (menuCommandService == null)
                GetService(typeof(System.ComponentModel.Design.IMenuCommandService));

            bool result = false;
            MenuCommand lockControls = menuCommandService.FindCommand(StandardCommands.LockControls);
            if (lockControls != null)
                result = lockControls.Checked;

            return result;
        }

        /// <summary>
        /// Raised by GlobalInvoke after a successful Lock Controls command.
        /// </summary>
        public event EventHandler LockChanged;

        protected virtual void OnLockChanged(EventArgs args)
        {          
            if (LockChanged != null)
                LockChanged(this, args);
        }

        /// <summary>
        /// Both helpers return null when no IDesignerCreationService is registered or it makes no
        /// designer; Add turns a null designer into an exception.
        /// </summary>
        private IDesigner CreateDesigner(IComponent component)
        {
            IDesigner designer = null;
            IDesignerCreationService designerCreationService = GetService(typeof(IDesignerCreationService)) as IDesignerCreationService;
            if (designerCreationService != null)
            {
                designer = designerCreationService.CreateDesigner(component);
            }
            return designer;
        }

        private IRootDesigner CreateRootDesigner(IComponent component)
        {
            IRootDesigner designer = null;
            IDesignerCreationService designerCreationService = GetService(typeof(IDesignerCreationService)) as IDesignerCreationService;
            if (designerCreationService != null)
            {
                designer = designerCreationService.CreateRootDesigner(component);
            }
            return designer;
        }

        /// <summary>
        /// Returns a snapshot array, so callers may add or remove components while enumerating it,
        /// as Dispose does.
        /// </summary>
        public ComponentCollection Components
        {
            get
            {
                return new ComponentCollection(components.ToArray());
            }
        }

        /// <summary>
        /// Passes no name, so INameCreationService chooses one.
        /// </summary>
        public void Add(IComponent component)
        {
            Add(component, null);
        }

        /// <summary>
        /// Sites the component in this container under a unique name, attaches a designer and
        /// registers extender providers, raising ComponentAdding before the work and ComponentAdded
        /// after it.
        /// </summary>
        public void Add(IComponent component, string name)
        {
            if (component == null)
                throw new ArgumentNullException("component", "component instance must not be null!");

            DesignSite ds;
            IDesigner designer;

            // find a site name for the new component
            if (string.IsNullOrEmpty(name))   // name was not provided, use INameCreationService
            {
                INameCreationService nameCreationService = GetService(typeof(INameCreationService)) as INameCreationService;
                if (nameCreationService != null)
                {
                    name = nameCreationService.CreateName(this, component.GetType());
                }
            }
            else                                // name was provided, make sure no other component with the same name exists
            {
                // first validate the name
                INameCreationService nameCreationService = GetService(typeof(INameCreationService)) as INameCreationService;
                if (nameCreationService != null)
                {
                    nameCreationService.ValidateName(name);
                }
                // then check if by any chance the name is already in use
                foreach (IComponent c in components)
                {
                    // The comparison ignores case, so "button1" clashes with an existing
                    // "Button1".
                    if (string.Compare(c.Site.Name, name, true) == 0)
                        throw new ArgumentException("A component with this name already exists in this container.", "name");
                }
            }

            // A component already sited here only has its name updated; no events are raised and
            // no designer is created.
            if (component.Site != null && (component.Site.Container == this))
            {
                if (component.Site.Name.CompareTo(name) != 0)
                    component.Site.Name = name;

                return;
            }

            // ComponentAdding fires before the component leaves any previous container, so
            // handlers still see its old site.
            OnComponentAdding(new ComponentEventArgs(component));

            // A component sited in another container is taken out of that container before it gets
            // a site here.
            if (component.Site != null)
                component.Site.Container.Remove(component);

            ds = new DesignSite(this, name);
            ds.SetComponent(component);

            component.Site = ds;

            // was the new component an IExtenderProvider
            if (component is IExtenderProvider)
                AddExtenderProvider(component as IExtenderProvider);


            // The Contains check keeps the list free of duplicates.
            if (!components.Contains(component))
                components.Add(component);

            designer = null;
            // create a designer for this component
            if (components.Count == 1)
            {
                designer = CreateRootDesigner(component);                
            }
            else
            {
                designer = CreateDesigner(component);                
            }

            if (designer != null)
            {
                // Was there already a designer for this component?
                // If true, we better get rid of it
                if (designerTable.Contains(component) && designerTable[component] is IDisposable)
                {
                    ((IDisposable)designerTable[component]).Dispose();
                }

                // Mono's ControlDesigner.Initialize gives the control its site name as text, the
                // default of a new component: a control loaded with a text keeps it.
                Control control = component as Control;
                string text = control != null ? control.Text : null;
                designer.Initialize(component);
                // Example: a control loaded with Text "OK" gets "OK" back after Initialize, while
                // a control with empty Text keeps what Initialize gave it.
                if (!string.IsNullOrEmpty(text)) control.Text = text;
                designerTable[component] = designer;

                // was the newly created designer an IExtenderProvider ?
                if ((designer is IExtenderProvider) && (!TypeDescriptor.GetAttributes(designer).Contains(InheritanceAttribute.InheritedReadOnly)))
                    AddExtenderProvider((IExtenderProvider)designer);
            }
            else
            {
                // At this point the component is already sited and listed; when the call came from
                // CreateComponent, its catch block destroys the component again.
                throw new ApplicationException("Could not create a designer for the component.");
            }

            OnComponentAdded(new ComponentEventArgs(component));
        }

        /// <summary>
        /// Undoes Add by disposing and forgetting the designer, unregistering the component as an
        /// extender provider, dropping it from the list and clearing its site. Components not sited
        /// in this container are ignored and raise no events.
        /// </summary>
        public void Remove(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component", "component instance must not be null!");

            // is the component already removed 
            if (component.Site == null)
                return;

            // is the component already removed
            if (component.Site.Container != this)
                return;

            // ComponentRemoving fires while the designer and the site are still in place.
            OnComponentRemoving(new ComponentEventArgs(component));

            if (designerTable.Contains(component))
            {
                if (designerTable[component] is IDisposable)
                    ((IDisposable)designerTable[component]).Dispose();

                designerTable.Remove(component);
            }

            // is the component an IExtenderProvider ?
            if (component is IExtenderProvider)
                RemoveExtenderProvider(component as IExtenderProvider);


            if (components.Contains(component))
                components.Remove(component);

            // The site is cleared last, so designer disposal and earlier handlers can still read
            // the component's name and container.
            component.Site = null;

            OnComponentRemoved(new ComponentEventArgs(component));
        }        

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// With disposing true, raises Deactivated, disposes the lazily created services, the
        /// loader and the service container, and then destroys every component; when called from
        /// the finalizer, only the flag is set.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    if (Deactivated != null)
                        Deactivated(this, EventArgs.Empty);

                    if (selectionService is IDisposable)
                        ((IDisposable)selectionService).Dispose();

                    if (nameCreationService is IDisposable)
                        ((IDisposable)nameCreationService).Dispose();

                    if (typeDescriptorFilterService is IDisposable)
                        ((IDisposable)typeDescriptorFilterService).Dispose();

                    if (menuCommandService is IDisposable)
                        ((IDisposable)menuCommandService).Dispose();

                    if (designerOptionService is IDisposable)
                        ((IDisposable)designerOptionService).Dispose();

                    if (designerSerializationService is IDisposable)
                        ((IDisposable)designerSerializationService).Dispose();

                    if (_designerLoader != null)
                    {
                        _designerLoader.Dispose();
                        _designerLoader = null;
                    }

                    if (serviceContainer is IDisposable)
                        ((IDisposable)serviceContainer).Dispose();

                    // Components returns a copy, so DestroyComponent can remove entries from the
                    // live list during this loop.
                    foreach (IComponent component in Components)
                    {
                        DestroyComponent(component);
                    }
                }
            }

            disposed = true;
        }

        ~DesignerHost()
        {
            Dispose(false);
        }

        public IContainer Container
        {
            get
            {
                return this;
            }
        }

        /// <summary>
        /// Reports false when there is no loader.
        /// </summary>
        public bool Loading
        {
            get
            {
                if (_designerLoader != null)
                    return _designerLoader.Loading;

                return false;
            }
        }

        /// <summary>
        /// True while the stack holds any transaction.
        /// </summary>
        public bool InTransaction
        {
            get
            {
                return transactions.Count > 0;
            }
        }

        /// <summary>
        /// Describes the innermost open transaction, the one on top of the stack, or returns an
        /// empty string when none is open.
        /// </summary>
        public string TransactionDescription
        {
            get
            {
                string result = string.Empty;
                if (Transactions.Count > 0)
                {
                    result = Transactions.Peek().Description;
                }
                return result;
            }
        }

        /// <summary>
        /// The full type name of the root component, or null before any component has been added.
        /// </summary>
        public string RootComponentClassName
        {
            get
            {
                if (RootComponent != null)
                    return RootComponent.GetType().FullName;

                    return null;
            }
        }

        /// <summary>
        /// The first component added; see the note on the components field.
        /// </summary>
        public IComponent RootComponent
        {
            get
            {
                IComponent component = null;
                if (components.Count > 0)
                    component = components[0];

                return component;
            }
        }

        public event EventHandler LoadComplete;

        public event EventHandler Activated;

        public event EventHandler Deactivated;

        public event EventHandler TransactionOpening;

        public event EventHandler TransactionOpened;

        public event DesignerTransactionCloseEventHandler TransactionClosing;

        public event DesignerTransactionCloseEventHandler TransactionClosed;

        /// <summary>
        /// Creates an instance of componentClass and adds it under name; any exception is caught,
        /// and a failed creation whose cleanup succeeds returns null.
        /// </summary>
        public IComponent CreateComponent(Type componentClass, string name)
        {
            if (componentClass == null)
                throw new ArgumentNullException("componentClass", "type name must be a valid one!");

            IComponent component = null;
            try
            {
                // find the right constructor 
                if (componentClass.GetConstructor(new Type[]{ typeof(IContainer)}) != null)
                {
                    component = Activator.CreateInstance(componentClass, new object[]{this}) as IComponent;
                }
                
                // If componentClass does not implement IComponent, both attempts yield null, and
                // Add then throws ArgumentNullException, which the catch turns into a null result.
                if (component == null)
                {
                    // Either no constructor with a IContainer as single parameter can be found
                    // or the call to the constructor with one IContainer parameter failed
                    // (internally the component might be added to this container). Anyway we 
                    // try to instantiate it with the default constructor.
                    component = Activator.CreateInstance(componentClass) as IComponent;
                }

                Add(component, name);
            }
            catch
            {
                // the creation of the component has failed
                if (component != null)
                {
                    // if the creation of the component failed because Add() raised an exception
                    // the component has no designer and thus will never get disposed and this never
                    // released. Call destroy to avoid that. If the component has a designer, Dispose of it will
                    // automatically call destroy thus it's safe to call it here.
                    // We wrap the call to DestroyComponent() because there is no guarantee that
                    // the component has been added to this container at all.
                    try
                    {
                        DestroyComponent(component);
                        component = null;
                    }
                    catch
                    {}
                }
            }
            return component;
        }

        public IComponent CreateComponent(Type componentClass)
        {
            return CreateComponent(componentClass, null);
        }

        /// <summary>
        /// Removes and then disposes the component inside a "Destroy Component" transaction.
        /// </summary>
        public void DestroyComponent(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component", "component instance must not be null");

            // Destroying a component requires removing it from the container first, then
            // disposing the component.  This causes all sorts of events to fire, allowing
            // the user code to clean up any resources that might be cached, eg. accessability
            // layers, etc.  To ensure that someone unregisters themselves during dispose,
            // we wrap the whole procedure within a transaction.
            DesignerTransaction destroyTransaction = CreateTransaction("Destroy Component");
            try
            {
                Remove(component);
                component.Dispose();
            }
            finally
            {
                // Commit runs in finally, so the transaction is closed even when Remove or Dispose
                // throws, and the exception still propagates to the caller.
                destroyTransaction.Commit();
            }
        }

        /// <summary>
        /// Returns null for components that were never added or have already been removed.
        /// </summary>
        public IDesigner GetDesigner(IComponent component)
        {
            if (component == null)
                throw new ArgumentNullException("component", "component must not be null!");

            IDesigner designer = null;

            // get the designer associated with this component
            if (designerTable.Contains(component))
            {
                designer = designerTable[component] as IDesigner;
            }

            return designer;
        }

        public void Activate()
        {
            if (Activated != null)
                Activated(this, EventArgs.Empty);
        }

        /// <summary>
        /// Resolves the name through the ITypeResolutionService, which OnCreateService creates on
        /// demand; passing false makes a missing type return null instead of throwing. Type.GetType
        /// is used only when no resolution service is available.
        /// </summary>
        public Type GetType(string typeName)
        {
            if (typeName == null)
                throw new ArgumentNullException("typeName", "type name must not be null!");

            ITypeResolutionService typeResolutionService = GetService(typeof(ITypeResolutionService)) as ITypeResolutionService;
            if (typeResolutionService != null)
            {
                return typeResolutionService.GetType(typeName, false);
            }
            else
            {
                return Type.GetType(typeName, false);
            }
        }

        /// <summary>
        /// Every transaction is an ActionPadDesignerTransaction bound to this host; a null or empty
        /// description is rejected.
        /// </summary>
        public DesignerTransaction CreateTransaction(string description)
        {
            if (string.IsNullOrEmpty(description))
                throw new ArgumentException("transaction description must not be null or empty", "description");

            return new ActionPadDesignerTransaction(this, description);
            
        }

        /// <summary>
        /// Supplies a fixed description so the check in the other overload passes.
        /// </summary>
        public DesignerTransaction CreateTransaction()
        {
            return CreateTransaction("a transaction");
        }

        /// <summary>
        /// The AddService and RemoveService overloads forward to serviceContainer unchanged.
        /// </summary>
        public void AddService(Type serviceType, ServiceCreatorCallback callback, bool promote)
        {
            if (serviceContainer != null)
                serviceContainer.AddService(serviceType, callback, promote);
        }

        public void AddService(Type serviceType, ServiceCreatorCallback callback)
        {
            if (serviceContainer != null)
                serviceContainer.AddService(serviceType, callback);
        }

        public void AddService(Type serviceType, object serviceInstance, bool promote)
        {
            if (serviceContainer != null)
                serviceContainer.AddService(serviceType, serviceInstance, promote);
        }

        public void AddService(Type serviceType, object serviceInstance)
        {
            if (serviceContainer != null)
                serviceContainer.AddService(serviceType, serviceInstance);
        }

        public void RemoveService(Type serviceType, bool promote)
        {
            if (serviceContainer != null)
                serviceContainer.RemoveService(serviceType, promote);
        }

        public void RemoveService(Type serviceType)
        {
            if (serviceContainer != null)
                serviceContainer.RemoveService(serviceType);
        }

        /// <summary>
        /// Returns null for unregistered types; a type registered with the creator callback gets
        /// its instance built on its first request.
        /// </summary>
        public object GetService(Type serviceType)
        {
            if (serviceType == null)
                throw new ArgumentNullException("serviceType");

            object serviceInstance = null;

            if (serviceContainer != null)
                serviceInstance = serviceContainer.GetService(serviceType);

            return serviceInstance;
        }

        /// <summary>
        /// The three public On methods raise the IComponentChangeService events for callers that
        /// report property changes and renames.
        /// </summary>
        public virtual void OnComponentChanged(object component, MemberDescriptor member, object oldValue, object newValue)
        {
            if (ComponentChanged != null)
                ComponentChanged(this, new ComponentChangedEventArgs(component, member, oldValue, newValue));
        }

        public virtual void OnComponentChanging(object component, MemberDescriptor member)
        {
            if (ComponentChanging != null)
                ComponentChanging(this, new ComponentChangingEventArgs(component, member));
        }

        public virtual void OnComponentRename(object component, string oldName, string newName)
        {
            if (ComponentRename != null)
                ComponentRename(this, new ComponentRenameEventArgs(component, oldName, newName));
        }

        /// <summary>
        /// Add and Remove raise these four notifications around their work.
        /// </summary>
        protected virtual void OnComponentAdding(ComponentEventArgs args)
        {
            if (ComponentAdding != null)
                ComponentAdding(this, args);
        }

        protected virtual void OnComponentAdded(ComponentEventArgs args)
        {
            if (ComponentAdded != null)
                ComponentAdded(this, args);
        }

        protected virtual void OnComponentRemoving(ComponentEventArgs args)
        {
            if (ComponentRemoving != null)
                ComponentRemoving(this, args);
        }

        protected virtual void OnComponentRemoved(ComponentEventArgs args)
        {
            if (ComponentRemoved != null)
                ComponentRemoved(this, args);
        }

        public event ComponentEventHandler ComponentAdded;

        public event ComponentRenameEventHandler ComponentRename;

        public event ComponentEventHandler ComponentAdding;

        public event ComponentEventHandler ComponentRemoving;

        public event ComponentEventHandler ComponentRemoved;

        public event ComponentChangingEventHandler ComponentChanging;

        public event ComponentChangedEventHandler ComponentChanged;

        /// <summary>
        /// Adding the same provider twice leaves one entry.
        /// </summary>
        public void AddExtenderProvider(IExtenderProvider provider)
        {
            if (provider == null)
                throw new ArgumentNullException("provider", "provider must not be a null reference!");

            if (!extenders.Contains(provider))
                extenders.Add(provider);
        }

        /// <summary>
        /// Removing a provider that is not registered does nothing.
        /// </summary>
        public void RemoveExtenderProvider(IExtenderProvider provider)
        {
            if (provider == null)
                throw new ArgumentNullException("provider", "provider must not be a null reference!");

            if (extenders.Contains(provider))
                extenders.Remove(provider);
        }

        /// <summary>
        /// Returns a new array, so later additions or removals do not change it.
        /// </summary>
        public IExtenderProvider[] GetExtenderProviders()
        {
            return extenders.ToArray(typeof(IExtenderProvider)) as IExtenderProvider[];
        }

        /// <summary>
        /// Starts a new load with this host as IDesignerLoaderHost unless a load is already
        /// running; _designerLoader must be assigned first.
        /// </summary>
        public void Reload()
        {
            if (!_designerLoader.Loading)
                _designerLoader.BeginLoad(this);
        }

        /// <summary>
        /// LoadComplete fires first, whatever the outcome; each Exception in errorCollection is
        /// then shown in its own message box after a localized prefix, and other entries are
        /// skipped.
        /// </summary>
        public virtual void EndLoad(string baseClassName, bool successful, ICollection errorCollection)
        {
            if (LoadComplete != null)
                LoadComplete(this, EventArgs.Empty);

            if (errorCollection != null && errorCollection.Count > 0)
            {
                foreach (object errObj in errorCollection)
                {
                    if (errObj is Exception)
                    {
                        MessageBox.Show(Localization.GetText(Design.Properties.Resources.DesignerHost_MessageBox, "DesignerHost_MessageBox_Text") + " " + ((Exception)errObj).Message);
                    }
                }
            }
        }

        /// <summary>
        /// The three selection methods delegate to ISelectionService; without one, setting does
        /// nothing, the selection reads as an empty array and no component counts as selected.
        /// </summary>
        public void SetSelectedComponents(ICollection components)
        {
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
            if (selectionService != null)
            {
                selectionService.SetSelectedComponents(components);
            }
        }

        public ICollection GetSelectedComponents()
        {
            ICollection components = new IComponent[0];
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
            if (selectionService != null)
            {
                components = selectionService.GetSelectedComponents();
            }
            return components;
        }

        public bool GetComponentSelected(object component)
        {
            if (component == null)
                throw new ArgumentNullException("component");

            bool selected = false;
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
            if (selectionService != null)
            {
                selected = selectionService.GetComponentSelected(component);
            }
            return selected;
        }

        /// <summary>
        /// Selects every component whose bounds lie wholly outside the root control's bounds and
        /// replaces the current selection with them; if none do, the selection is left unchanged.
        /// </summary>
        internal void FindNonVisibleComponents()
        {
            ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
            IMenuCommandService menuService = GetService(typeof(IMenuCommandService)) as IMenuCommandService;
            if (selectionService != null && menuService != null)
            {
                ArrayList list = new ArrayList();
                // The cast in foreach requires every component, the root included, to be a
                // Control; the root is compared with itself and never matches.
                foreach (Control comp in components)
                {
                    // The comparisons are strict: with the root at Left 0 and Width 200, a
                    // component at Left 250 is outside, one at Left 200 is not, and one at Left
                    // -50 with Width 40 ends at -10 and is outside.
                    if ((comp.Left + comp.Width < (RootComponent as Control).Left) ||
                        (comp.Left > (RootComponent as Control).Left + (RootComponent as Control).Width) ||
                        (comp.Top + comp.Height < (RootComponent as Control).Top) ||
                        (comp.Top > (RootComponent as Control).Top + (RootComponent as Control).Height))
                    {
                        list.Add(comp);
                    }
                }
                if (list.Count > 0)
                    selectionService.SetSelectedComponents(list, SelectionTypes.Replace);
            }
        }

        /// <summary>
        /// These four internal methods raise the transaction events.
        /// </summary>
        internal void OnTransactionOpening()
        {
            if (TransactionOpening != null)
                TransactionOpening(this, EventArgs.Empty);
        }

        internal void OnTransactionOpened()
        {
            if (TransactionOpened != null)
                TransactionOpened(this, EventArgs.Empty);
        }

        /// <summary>
        /// Each close is reported with lastTransaction set to true, however deep the nesting.
        /// </summary>
        internal void OnTransactionClosing(bool commit)
        {
            if (TransactionClosing != null)
                TransactionClosing(this, new DesignerTransactionCloseEventArgs(commit, true));
        }

        internal void OnTransactionClosed(bool commit)
        {
            if (TransactionClosed != null)
                TransactionClosed(this, new DesignerTransactionCloseEventArgs(commit, true));
        }

        /// <summary>
        /// Creator for the types registered with the callback in AttachStandardServices: it builds
        /// one instance per type, keeps it in the matching field for GlobalInvoke, IsLocked and
        /// Dispose, and returns null for any other type.
        /// </summary>
        private object OnCreateService(IServiceContainer container, System.Type serviceType)
        {
            if (serviceType == typeof(ISelectionService))
            {
                if (this.selectionService == null)
                {
                    this.selectionService = new SelectionService(this);
                }
                return this.selectionService;
            }
            if (serviceType == typeof(INameCreationService))
            {
                if (this.nameCreationService == null)
                {
                    this.nameCreationService = new NameCreationService();
                }
                return this.nameCreationService;
            }
            if (serviceType == typeof(ITypeDescriptorFilterService))
            {
                if (this.typeDescriptorFilterService == null)
                {
                    this.typeDescriptorFilterService = new TypeDescriptorFilterService(this);
                }
                return this.typeDescriptorFilterService;
            }
            if (serviceType == typeof(ITypeResolutionService))
            {
                if (this.typeResolutionService == null)
                {
                    this.typeResolutionService = new TypeResolutionService();
                }
                return this.typeResolutionService;
            }
            if (serviceType == typeof(IMenuCommandService))
            {
                if (this.menuCommandService == null)
                {
                    this.menuCommandService = new MenuCommandService(this);
                }
                return this.menuCommandService;
            }
            if (serviceType == typeof(IDesignerOptionService))
            {
                if (this.designerOptionService == null)
                {
                    this.designerOptionService = new DesignerOptionService();
                }
                return this.designerOptionService;
            }
            if (serviceType == typeof(System.ComponentModel.Design.Serialization.IDesignerSerializationService))
            {
                if (this.designerSerializationService == null)
                    this.designerSerializationService = new Design.ActionPadPanelDesigner.DesignerSerializationService();
                return this.designerSerializationService;
            }
            return null;
        }
    }


    /// <summary>
    /// Stores grid options per page name; a page gets defaults of an 8 by 8 grid, a hidden grid and
    /// no snapping the first time it is read or written.
    /// </summary>
    internal class DesignerOptionService : IDesignerOptionService
    {
        /// <summary>
        /// Option names, matched exactly and case-sensitively against valueName.
        /// </summary>
        private const string GridSize = "GridSize";
        private const string GridSizeWidth = "GridSize.Width";
        private const string GridSizeHeight = "GridSize.Height";
        private const string ShowGrid = "ShowGrid";
        private const string SnapToGrid = "SnapToGrid";

        /// <summary>
        /// Stored boxed in pageTable, so its fields cannot be changed in place; each setter builds
        /// a new struct and stores it back.
        /// </summary>
        struct PageStruct
        {
            public Size GridSize;
            public bool ShowGrid;
            public bool SnapToGrid;

            public PageStruct(Size pGridSize, bool pShowGrid, bool pSnapToGrid)
            {
                GridSize = pGridSize;
                ShowGrid = pShowGrid;
                SnapToGrid = pSnapToGrid;
            }
        }

        private Hashtable pageTable = new Hashtable();

        internal DesignerOptionService()
        {
        }

        /// <summary>
        /// Updates one option; a value of the wrong type or an unknown option name leaves the page
        /// unchanged, apart from creating it.
        /// </summary>
        public void SetOptionValue(string pageName, string valueName, object value)
        {
            if (!pageTable.Contains(pageName))
                pageTable.Add(pageName, new PageStruct(new System.Drawing.Size(8, 8), false, false));

            if (valueName == GridSize)
            {
                if (value is System.Drawing.Size)
                {
                    pageTable[pageName] = new PageStruct((Size)value, ((PageStruct)pageTable[pageName]).ShowGrid, ((PageStruct)pageTable[pageName]).SnapToGrid);
                    return;
                }
            }
            else if (valueName == GridSizeWidth)
            {
                // Only a boxed int passes; a long or short value is ignored.
                if (value is int)
                {
                    // Example: on a new page, setting GridSize.Width to 16 turns the default 8 by
                    // 8 grid into 16 by 8 and keeps the height.
                    pageTable[pageName] = new PageStruct(new System.Drawing.Size((int)value, ((PageStruct)pageTable[pageName]).GridSize.Height), ((PageStruct)pageTable[pageName]).ShowGrid, ((PageStruct)pageTable[pageName]).SnapToGrid);
                    return;
                }
            }
            else if (valueName == GridSizeHeight)
            {
                if (value is int)
                {
                    pageTable[pageName] = new PageStruct(new System.Drawing.Size(((PageStruct)pageTable[pageName]).GridSize.Width, (int)value), ((PageStruct)pageTable[pageName]).ShowGrid, ((PageStruct)pageTable[pageName]).SnapToGrid);
                    return;
                }
            }
            else if (valueName == ShowGrid)
            {
                if (value is bool)
                {
                    pageTable[pageName] = new PageStruct(((PageStruct)pageTable[pageName]).GridSize, (bool)value, ((PageStruct)pageTable[pageName]).SnapToGrid);
                    return;
                }
            }
            else if (valueName == SnapToGrid)
            {
                if (value is bool)
                {
                    pageTable[pageName] = new PageStruct(((PageStruct)pageTable[pageName]).GridSize, ((PageStruct)pageTable[pageName]).ShowGrid, (bool)value);
                    return;
                }
            }
            return;
        }

        /// <summary>
        /// Reading also creates a missing page with the defaults; an unknown valueName returns
        /// null.
        /// </summary>
        public object GetOptionValue(string pageName, string valueName)
        {

            if (!pageTable.Contains(pageName))
                pageTable.Add(pageName, new PageStruct(new System.Drawing.Size(8, 8), false, false));

            if (valueName == GridSize)
            {
                return ((PageStruct)pageTable[pageName]).GridSize;
            }
            else if (valueName == GridSizeWidth)
            {
                PageStruct ps = (PageStruct)pageTable[pageName];
                return ps.GridSize.Width;
            }
            else if (valueName == GridSizeHeight)
            {
                PageStruct ps = (PageStruct)pageTable[pageName];
                return ps.GridSize.Height;
            }
            else if (valueName == ShowGrid)
            {
                return ((PageStruct)pageTable[pageName]).ShowGrid;
            }
            else if (valueName == SnapToGrid)
            {
                return ((PageStruct)pageTable[pageName]).SnapToGrid;
            }
            return null;
        }
    }


    /// <summary>
    /// Copies ActionButton objects through an in-memory binary stream and serves as the host's
    /// IDesignerSerializationService.
    /// </summary>
    internal class DesignerSerializationService : IDesignerSerializationService
    {
        /// <summary>
        /// Configured once in the constructor: the formatter uses the Clone streaming context, the
        /// same context under which ActionButtonSurrogate is registered, so that surrogate handles
        /// ActionButton on every call.
        /// </summary>
        private readonly System.Runtime.Serialization.Formatters.Binary.BinaryFormatter _formatter;

        internal DesignerSerializationService()
        {
            System.Runtime.Serialization.SurrogateSelector ss = new System.Runtime.Serialization.SurrogateSelector();
            ss.AddSurrogate(typeof(TorvoZo.Windows.Forms.ActionButton), new System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Clone), new ActionButtonSurrogate());
            _formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter(ss, new System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Clone));
        }

        /// <summary>
        /// Only ActionButton instances are kept: a collection of three objects that holds two
        /// buttons yields a stream containing an ArrayList of those two. The stream is rewound so
        /// that Deserialize reads it from the start.
        /// </summary>
        public object Serialize(ICollection objects)
        {
            // we simply serialize all ActionButton objects in the object collection
            ArrayList serializedButtons = new ArrayList(objects.Count);
            foreach (object o in objects)
            {
                if (o is TorvoZo.Windows.Forms.ActionButton)
                    serializedButtons.Add(o);
            }

            MemoryStream ms = new MemoryStream();
            _formatter.Serialize(ms, serializedButtons);
            ms.Position = 0;
            return ms;
        }

        /// <summary>
        /// Accepts only a MemoryStream and returns null for anything else or when the content is
        /// not an ICollection; the position is reset afterwards so the same data can be
        /// deserialized again.
        /// </summary>
        public ICollection Deserialize(object serializationData)
        {
            ICollection deserializedObjects = null;

            MemoryStream ms = serializationData as MemoryStream;
            if (ms != null)
            {
                deserializedObjects = _formatter.Deserialize(ms) as ICollection;
                ms.Position = 0;
            }

            return deserializedObjects;
        }
    }
}
