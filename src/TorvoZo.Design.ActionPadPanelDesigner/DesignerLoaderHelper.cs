/*
 * Clears a designer loader host by destroying each component in its container; a null host throws
 * ArgumentNullException.
 */
using System;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;

using TorvoZo.Design.ActionPadPanelDesigner;


namespace TorvoZo.Design.ActionPadPanelDesigner
{
  public class DesignerLoaderHelper
  {
    public static void ResetLoaderHost(IDesignerLoaderHost host)
    {
      if (host == null) throw new ArgumentNullException("host");
      foreach (System.ComponentModel.IComponent comp in host.Container.Components)
      {
        host.DestroyComponent(comp);
      }
    }
  }
}
