using System;
using System.ComponentModel;
using TorvoZo.Windows.Forms;

namespace Torvozo.PresentationLayer
{
    #region IObjectPadStringDataControlManager
    /// <summary>
    /// Manager of a string data control showing the object picked in an object pad; the pad's
    /// control is attached while the data control stands on a form.
    /// </summary>
    public interface IObjectPadStringDataControlManager : IStringDataControlManager, IDataControlManager,
        INotifyPropertyChanged, IDisposable
    {
        ObjectPadControl ObjectPadControl { get; set; }
    }
    #endregion IObjectPadStringDataControlManager

    /// <summary>
    /// The string data manager of an object pad attribute; its value is the ListItem of the
    /// object picked.
    /// </summary>
    public class ObjectPadStringDataControlManager : StringDataControlManager, IObjectPadStringDataControlManager
    {
        public ObjectPadStringDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension)
            : base(name, value, modified, useTouchScreenExtension, 0)
        {
        }

        public ObjectPadControl ObjectPadControl { get; set; }
    }

    /// <summary>
    /// The string data manager of a multiline text.
    /// </summary>
    public class MultilineStringDataControlManager : StringDataControlManager, IMultilineStringDataControlManager
    {
        public MultilineStringDataControlManager(string name, object value, bool modified, bool useTouchScreenExtension, int maxLength)
            : base(name, value, modified, useTouchScreenExtension, maxLength)
        {
        }
    }
}
