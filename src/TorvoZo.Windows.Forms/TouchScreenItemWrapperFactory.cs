using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace TorvoZo.Windows.Forms
{
  /// <summary>
  /// Takes responsibility for hashing item wrappers against items
  /// </summary>
  internal class TouchScreenItemWrapperFactory
  {

    // The hashtable that maps every object to its wrapper.
    private static Dictionary<object, ITouchScreenItemWrapper> _items = new Dictionary<object, ITouchScreenItemWrapper>();

    /// <summary>
    /// Returns an instance of a wrapper for the given item
    /// </summary>
    /// <param name="item">the item to wrap</param>
    /// <param name="create">indicator if the wrapper is to be created when it does not already exist</param>
    /// <returns></returns>
    public static ITouchScreenItemWrapper GetItem(object item, bool create)
    {
      // A null item never gets a wrapper, whatever the create flag says.
      if (item == null)
        return null;
      // The map is static, so one wrapper per item is shared across the whole process and lasts
      // until RemoveItem is called.
      if (_items.ContainsKey(item))
        return _items[item];
      // Only a Control or a ToolStripItem is wrapped; any other type gets null even when create is
      // true.
      if (create)
      {
        // Only create if it's a known object that we currently support
        if (item is System.Windows.Forms.Control)
        {
          System.Windows.Forms.Control ctrItem = (System.Windows.Forms.Control)item;
          _items.Add(ctrItem, new ControlWrapper(ctrItem));
          return _items[ctrItem];
        }
        else if (item is ToolStripItem)
        {
          ToolStripItem tsiItem = item as ToolStripItem;
          _items.Add(tsiItem, new ToolStripItemWrapper(tsiItem));
          return _items[tsiItem];
        }

      }
      return null;
    }


    /// <summary>
    /// Returns an instance of the wrapper for a given item and if this is not yet
    /// hashed, it will be hashed
    /// </summary>
    /// <param name="item"></param>
    /// <returns></returns>
    public static ITouchScreenItemWrapper GetItem(object item)
    {
      return GetItem(item, true);
    }

    /// <summary>
    /// Returns the original underlying item that is wrapped by the given wrapper
    /// </summary>
    /// <param name="itemWrapper">the wrapper whose corresponding container needs to be found</param>
    /// <returns></returns>
    public static object GetItemKey(ITouchScreenItemWrapper itemWrapper)
    {
      // This is a linear search over all entries, since the map is keyed by item and not by
      // wrapper.
      foreach (object item in _items.Keys)
        if (_items[item] == itemWrapper)
          return item;
      // no matching wrapper found
      return null;
    }

    /// <summary>
    /// Removes the given item wrapper from hashtable
    /// </summary>
    /// <param name="itemWrapper">the itemWrapper to remove</param>
    public static void RemoveItem(ITouchScreenItemWrapper itemWrapper)
    {
      // Removing inside the loop is allowed only because the loop stops right afterwards; going on
      // after Remove would make the key enumerator throw.
      foreach (object item in _items.Keys)
        if (_items[item] == itemWrapper)
        {
          _items.Remove(item);
          break;
        }
    }
  }
}
