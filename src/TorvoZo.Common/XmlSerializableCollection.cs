using System;
using System.Collections.Generic;

namespace TorvoZo.Common
{
    /// <summary>
    /// A list that the XmlSerializer writes and reads as a sequence of its items.
    /// </summary>
    [Serializable]
    public class XmlSerializableCollection<T> : List<T>
    {
    }
}
