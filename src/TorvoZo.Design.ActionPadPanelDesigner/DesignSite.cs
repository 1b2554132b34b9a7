/*
 * Serves as the site that ties one designed component to a DesignerHost, holding its name, always
 * reporting design mode and forwarding service requests to the host. IDictionaryService is the
 * exception: the site answers it itself from a private Hashtable. The constructor supplies the
 * host and initial name, and SetComponent then attaches the component and may rename it.
 */
using System;

using System.ComponentModel;
using System.ComponentModel.Design;

using System.Collections;

using System.Windows.Forms;

using System.ComponentModel.Design.Serialization;


namespace TorvoZo.Design.ActionPadPanelDesigner {
	
	internal class DesignSite : ISite, IServiceProvider, IDictionaryService{
		/// <summary>
		/// Hidden so that every site has a host, since Container, Name and GetService use _host
		/// without a null check.
		/// </summary>
		private DesignSite(){}
		
		internal DesignSite(DesignerHost host, string name){
			if(host == null){
				throw new ArgumentNullException("host");
			}
			this._host = host;
			this._name = name;
		}
		
		internal void SetComponent(IComponent component){
			this._component = component;
			// The component is stored first because CreateName reads Component.GetType(). A
			// replacement name goes through the Name setter, so it is checked for uniqueness and
			// reported to the host.
			INameCreationService s = (GetService(typeof(INameCreationService)) as INameCreationService ); 
			if(s != null && !s.IsValidName(this.Name)){
				this.Name = s.CreateName(this._host.Container, this.Component.GetType());
			}
		}
		
		#region ISite implementation
		public IComponent Component{
			get{
				return this._component;
			}
		}
		
		public IContainer Container{
			get{
				return this._host.Container;
			}
		}
		
		public bool DesignMode{
			get{
				return true;
			}
		}
		
		public string Name{
			get{
				return this._name;
			}
			set{
				if(value == null){
					throw new ArgumentNullException("name", "Name must not be null.");
				}
				if(value.Length == 0){
					throw new ArgumentNullException("name", "Name must not empty.");
				}
				// A name already used in the host's component collection is rejected. Only a name
				// that differs from the current one raises OnComponentRename with the old and new
				// names.
				if(this._host.Components[value] != null){
					throw new ArgumentException("A component with this name is already in the container. Name: " + value);
				}
				if(this._name.CompareTo(value) != 0){
					string oldName = this._name;
					this._name = value;
					this._host.OnComponentRename(this.Component, oldName, value);
				}
			}
		}
		
		/// <summary>
		/// Each site hands out itself as the dictionary, so every component gets its own key/value
		/// store.
		/// </summary>
		public object GetService(Type serviceType){
			if(serviceType == typeof(IDictionaryService)){
				return this;
			}
			return this._host.GetService(serviceType);
		}
		
		#endregion
		
		#region IDictionaryService implementation
		public object GetValue(object key){
			return this._dictionary[key];
		}
		
		public void SetValue(object key, object value){
			this._dictionary[key] = value;
		}
		
		/// <summary>
		/// This is a linear search. If several keys hold equal values, the first in Hashtable
		/// enumeration order wins, which need not be insertion order.
		/// </summary>
		public object GetKey(object value){
			if(this._dictionary.ContainsValue(value)){
				foreach(DictionaryEntry entry in this._dictionary){
					if(Object.Equals(entry.Value, value)){
						return entry.Key;
					}
				}
			}
			return null;
		}
		#endregion
	
		
		DesignerHost	_host;
		IComponent 		_component = null;
		string			_name = String.Empty;
		Hashtable 		_dictionary = new Hashtable();
		
		
	}
}
