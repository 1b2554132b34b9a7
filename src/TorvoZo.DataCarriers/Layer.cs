/*
 * Abstract base for serializable data-carrier layers: it holds the layer action, copies it in the
 * copy constructor, and writes each layer as one XML element. Xml writes the start element, then
 * the contents, then the end element, and subclasses override these virtual steps to add their own
 * data. The XmlInclude attributes name the subclasses so that XmlSerializer can handle them
 * through this base type.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace TorvoZo.DataCarriers
{
	/// <summary>
	/// base class for all layer (information carrier) classes
	/// </summary>
	[Serializable]
	[XmlInclude(typeof(MagnetLayer))]
	[XmlInclude(typeof(FreeSpaceLayer))]
	[XmlInclude(typeof(BarcodeLayer))]
	[XmlInclude(typeof(RFLayer))] 
	[XmlInclude(typeof(MifareLayer))]
	public abstract class Layer : ICloneable
	{
		/// <summary>
		/// action to be done with this data carrier layer, e.g. either print information or read information
		/// </summary>
		private LayerAction _layerAction;

        public abstract object Clone();

		protected Layer() {;}

		protected Layer(Layer obj)
		{
			if (obj == null)
			{
				throw new ArgumentNullException("obj", "specified object must not be a null reference!");
			}

			_layerAction = obj._layerAction;
		}
		
		public LayerAction LayerAction
		{
			get{return _layerAction;}
			set{_layerAction = value;}
		}


		public void Xml(XmlWriter xmlWriter)
		{
			if (xmlWriter == null)
			{
				throw new ArgumentNullException("xmlWriter");
			}

			// The order is required: XmlContents writes attributes right after the start element,
			// so any override must write its attributes before any text.
			XmlStartLayer(xmlWriter);
			XmlContents(xmlWriter);
			XmlEndLayer(xmlWriter);
		}


        protected virtual void XmlStartLayer(XmlWriter xmlWriter)
		{
			xmlWriter.WriteStartElement("L");
		}


        protected virtual void XmlEndLayer(XmlWriter xmlWriter)
		{
			xmlWriter.WriteEndElement();
		}


        protected virtual void XmlContents(XmlWriter xmlWriter)
		{
			// Uses the runtime type, so a MagnetLayer is written as Type="MagnetLayer".
			xmlWriter.WriteAttributeString("Type", GetType().Name);
			xmlWriter.WriteAttributeString("Action", _layerAction.ToString());
		}
	}
}
