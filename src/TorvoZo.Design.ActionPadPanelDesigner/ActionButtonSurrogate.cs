/*
 * Serializes and deserializes an ActionButton property by property through TypeDescriptor.
 * GetObjectData flattens each StringDictionary property into three entries, a count under the
 * property name and ArrayLists of keys and values under the name plus "-keys" and "-values". Other
 * properties are written only when their type is serializable. SetObjectData builds a new
 * ActionButton and sets each property that has an entry in the info, skipping those without one.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;

using System.ComponentModel;

using TorvoZo.Windows.Forms;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
  internal class ActionButtonSurrogate : ISerializationSurrogate
  {
    internal ActionButtonSurrogate()
    {
    }

    public virtual void GetObjectData(object obj, SerializationInfo info, StreamingContext context)
    {
      if (obj == null)
      {
        throw new ArgumentNullException("obj");
      }
      if (info == null)
      {
        throw new ArgumentNullException("info");
      }
      if (!(obj is ActionButton))
      {
        throw new ArgumentException("Unsupported type found.", "obj");
      }

      // Example: a StringDictionary property "UserTagTable" holding two pairs is stored as
      // "UserTagTable" = 2, "UserTagTable-keys" = [k1, k2] and "UserTagTable-values" = [v1, v2],
      // paired by index.
      foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(typeof(ActionButton)))
      {
        if (pd.PropertyType == typeof(StringDictionary))
        {
          StringDictionary sd = (StringDictionary)pd.GetValue(obj);
          info.AddValue(pd.Name, sd.Count);
          info.AddValue(pd.Name + "-keys", new ArrayList(sd.Keys), typeof(ArrayList));
          info.AddValue(pd.Name + "-values", new ArrayList(sd.Values), typeof(ArrayList));
        }
        else if (pd.PropertyType.IsSerializable)
        {
          info.AddValue(pd.Name, pd.GetValue(obj));
        }
      }
    }

    public virtual object SetObjectData(
           object obj,
           SerializationInfo info,
           StreamingContext context,
           ISurrogateSelector selector)
    {
      if (info == null)
      {
        throw new ArgumentNullException("info");
      }
      if (obj == null)
      {
        throw new ArgumentNullException("obj");
      }
      if (!(obj is ActionButton))
      {
        throw new ArgumentException("Unsupported type found.", "obj");
      }
      // Only the type of the incoming object is checked. The values go into this new instance, and
      // the formatter takes the returned object.
      obj = new ActionButton();      

      AssignValues(obj, TypeDescriptor.GetProperties(typeof(ActionButton)), info);

      return obj;
    }

    /// <summary>
    /// GetValue throws SerializationException for a name that is not in the info, and this turns
    /// that case into null. As a result, a stored null cannot be told apart from a missing entry.
    /// </summary>
    protected object ExtractValue(SerializationInfo info, string name, Type type)
    {
      object value = null;
      try
      {
        value = info.GetValue(name, type);
      }
      catch (SerializationException)
      {
      }
      return value;
    }

    /// <summary>
    /// A StringDictionary is restored only when its count entry exists. Its entries are added only
    /// for the property named UserTagTable, pairing keys[j] with values[j] for j from 0 to count -
    /// 1. Any other property is set only when a non-null value was extracted.
    /// </summary>
    protected void AssignValues(
          object obj,
          PropertyDescriptorCollection propertyDescriptors,
          SerializationInfo info)
    {
      foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(typeof(ActionButton)))
      {
        if (pd.PropertyType == typeof(StringDictionary))
        {
          if (ExtractValue(info, pd.Name, typeof(int)) != null)
          {
            int count = (int)info.GetValue(pd.Name, typeof(int));
            ArrayList keys = (ArrayList)info.GetValue(pd.Name + "-keys", typeof(ArrayList));
            ArrayList values = (ArrayList)info.GetValue(pd.Name + "-values", typeof(ArrayList));

           if (pd.Name.CompareTo("UserTagTable") == 0)
            {
              for (int j = 0; j < count; j++)
              {
               ((ActionButton)obj).UserTagTable.Add((string)keys[j], (string)values[j]);
              }
            }
          }
        }
        else
        {
          object value = ExtractValue(info, pd.Name, pd.PropertyType);

          if(value != null)
          {
            pd.SetValue(obj, value);
          }
        }
      }
    }
  }
}
