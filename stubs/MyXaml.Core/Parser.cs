// Stand-in for MyXaml.Parser (MyXaml declarative object loader): builds objects from MyXaml XML.
// An element's namespace URI names the CLR namespace of its type; def:Name names an object,
// ref:Name reopens a named object; attributes set properties through their type converters, and
// an attribute "{Object.Method}" binds an event to a method of a named object; a child element
// named like a property of its parent is that property: its children are added to a collection
// property, or its one child or its text becomes the value (Bitmap text is base64 image data);
// any other object element inside an object is built there (a control joins its parent's controls).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;

namespace MyXaml
{
    public class Parser
    {
        public const string DefinitionNamespace = "Definition";
        public const string ReferenceNamespace = "Reference";

        private readonly Dictionary<string, object> _references = new Dictionary<string, object>();

        /// <summary>Objects named so far (def:Name), by name.</summary>
        public IDictionary<string, object> References { get { return _references; } }

        /// <summary>Builds every top-level element of the file in order and returns the one named
        /// objectName (the first one if objectName is null, empty or "*"), or null.</summary>
        public object Instantiate(string fileName, string objectName)
        {
            XmlDocument document = new XmlDocument();
            document.Load(fileName);
            object result = null;
            foreach (XmlNode node in document.DocumentElement.ChildNodes)
            {
                XmlElement element = node as XmlElement;
                if (element == null) continue;
                object built = Build(element);
                string name = element.GetAttribute("Name", DefinitionNamespace);
                if (result == null && (string.IsNullOrEmpty(objectName) || objectName == "*" || name == objectName)) result = built;
            }
            return result;
        }

        private object Build(XmlElement element)
        {
            string referenceName = element.GetAttribute("Name", ReferenceNamespace);
            object target;
            if (referenceName.Length > 0)
            {
                if (!_references.TryGetValue(referenceName, out target))
                    throw new ApplicationException("Unknown reference '" + referenceName + "'.");
            }
            else
            {
                Type type = FindType(element.NamespaceURI, element.LocalName);
                if (type == typeof(string)) return element.InnerText;
                if (type == typeof(Bitmap) || type == typeof(Image)) return new Bitmap(new MemoryStream(Convert.FromBase64String(element.InnerText)));
                target = Activator.CreateInstance(type);
                string name = element.GetAttribute("Name", DefinitionNamespace);
                if (name.Length > 0)
                {
                    _references[name] = target;
                    PropertyInfo nameProperty = type.GetProperty("Name", typeof(string));
                    if (nameProperty != null && nameProperty.CanWrite) nameProperty.SetValue(target, name, null);
                }
            }
            foreach (XmlAttribute attribute in element.Attributes)
            {
                if (attribute.Prefix == "xmlns" || attribute.Name == "xmlns" || attribute.NamespaceURI == DefinitionNamespace || attribute.NamespaceURI == ReferenceNamespace) continue;
                SetMember(target, attribute.LocalName, attribute.Value);
            }
            foreach (XmlNode node in element.ChildNodes)
            {
                XmlElement child = node as XmlElement;
                if (child != null) SetPropertyElement(target, child);
            }
            return target;
        }

        private void SetMember(object target, string memberName, string value)
        {
            if (value.StartsWith("{") && value.EndsWith("}"))
            {
                EventInfo eventInfo = target.GetType().GetEvent(memberName);
                if (eventInfo != null)
                {
                    string[] parts = value.Substring(1, value.Length - 2).Split('.');
                    object handlerOwner = _references[parts[0]];
                    Delegate handler = Delegate.CreateDelegate(eventInfo.EventHandlerType, handlerOwner, parts[1]);
                    eventInfo.AddEventHandler(target, handler);
                    return;
                }
            }
            PropertyDescriptor property = TypeDescriptor.GetProperties(target)[memberName];
            if (property == null) throw new ApplicationException("Type " + target.GetType().FullName + " has no property '" + memberName + "'.");
            property.SetValue(target, ConvertValue(property, value));
        }

        private static object ConvertValue(PropertyDescriptor property, string value)
        {
            Type type = property.PropertyType;
            if (type == typeof(string)) return value;
            if (type.IsEnum) return Enum.Parse(type, value, true);
            if (type == typeof(Color)) return ColorTranslator.FromHtml(value);
            if (type == typeof(Font))
            {
                // "Family, 8.25pt, style=Bold, Italic"
                string[] parts = value.Split(new[] { ',' }, 3);
                float size = float.Parse(parts[1].Trim().Replace("pt", string.Empty), CultureInfo.InvariantCulture);
                FontStyle style = parts.Length > 2 ? (FontStyle)Enum.Parse(typeof(FontStyle), parts[2].Trim().Replace("style=", string.Empty), true) : FontStyle.Regular;
                return new Font(parts[0].Trim(), size, style);
            }
            TypeConverter converter = property.Converter ?? TypeDescriptor.GetConverter(type);
            return converter.ConvertFromString(null, CultureInfo.InvariantCulture, value);
        }

        /// <summary>A child element naming a property of target (or, under a TableLayoutPanel's
        /// Controls, a TableLayoutPanelEntry placing a control in a cell).</summary>
        private void SetPropertyElement(object target, XmlElement element)
        {
            PropertyInfo property = target.GetType().GetProperty(element.LocalName);
            if (property == null && (FindTypeOrNull(element.NamespaceURI, element.LocalName) != null || element.HasAttribute("Name", DefinitionNamespace) || element.HasAttribute("Name", ReferenceNamespace)))
            {
                // An object element inside another (the designer's event dispatcher, a ref:Name
                // reopening a button): built in place, a control goes into its parent's controls.
                Control control = Build(element) as Control;
                if (control != null && target is Control && control.Parent != target) ((Control)target).Controls.Add(control);
                return;
            }
            if (property == null)
            {
                throw new ApplicationException("Type " + target.GetType().FullName + " has no property '" + element.LocalName + "'.");
            }
            object current = property.GetValue(target, null);
            List<XmlElement> children = new List<XmlElement>();
            foreach (XmlNode node in element.ChildNodes) if (node is XmlElement) children.Add((XmlElement)node);
            if (current is IList || current is IDictionary || (current != null && !property.CanWrite))
            {
                foreach (XmlElement child in children) AddToCollection(target, current, child);
                return;
            }
            if (children.Count == 1) property.SetValue(target, Build(children[0]), null);
            else if (children.Count == 0) property.SetValue(target, ConvertValue(TypeDescriptor.GetProperties(target)[element.LocalName], element.InnerText), null);
        }

        private void AddToCollection(object owner, object collection, XmlElement child)
        {
            if (child.LocalName == "TableLayoutPanelEntry" && owner is TableLayoutPanel)
            {
                TableLayoutPanel panel = (TableLayoutPanel)owner;
                XmlElement inner = child["Control", child.NamespaceURI];
                foreach (XmlNode node in inner.ChildNodes)
                {
                    XmlElement controlElement = node as XmlElement;
                    if (controlElement == null) continue;
                    Control control = (Control)Build(controlElement);
                    panel.Controls.Add(control, int.Parse(child.GetAttribute("Column")), int.Parse(child.GetAttribute("Row")));
                    if (child.HasAttribute("ColumnSpan")) panel.SetColumnSpan(control, int.Parse(child.GetAttribute("ColumnSpan")));
                    if (child.HasAttribute("RowSpan")) panel.SetRowSpan(control, int.Parse(child.GetAttribute("RowSpan")));
                }
                return;
            }
            IDictionary dictionary = collection as IDictionary;
            if (dictionary != null || (child.HasAttribute("Key") && child.HasAttribute("Value") && FindTypeOrNull(child.NamespaceURI, child.LocalName) == null))
            {
                MethodInfo add = collection.GetType().GetMethod("Add", new[] { typeof(string), typeof(string) });
                if (dictionary != null) dictionary[child.GetAttribute("Key")] = child.GetAttribute("Value");
                else add.Invoke(collection, new object[] { child.GetAttribute("Key"), child.GetAttribute("Value") });
                return;
            }
            object item = Build(child);
            MethodInfo typedAdd = collection.GetType().GetMethod("Add", new[] { item.GetType() });
            if (typedAdd != null) typedAdd.Invoke(collection, new[] { item });
            else ((IList)collection).Add(item);
        }

        private static Type FindType(string clrNamespace, string name)
        {
            Type type = FindTypeOrNull(clrNamespace, name);
            if (type == null) throw new ApplicationException("Type '" + clrNamespace + "." + name + "' not found.");
            return type;
        }

        private static Type FindTypeOrNull(string clrNamespace, string name)
        {
            if (string.IsNullOrEmpty(clrNamespace) || clrNamespace == "System.Windows.Forms")
            {
                if (name == "String") return typeof(string);
                if (name == "Bitmap") return typeof(Bitmap);
            }
            string fullName = (string.IsNullOrEmpty(clrNamespace) ? "System.Windows.Forms" : clrNamespace) + "." + name;
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type type = assembly.GetType(fullName, false);
                if (type != null) return type;
            }
            return null;
        }
    }
}
