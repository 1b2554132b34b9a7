namespace TorvoZo.Communications
{
  using System;

  #region CommunicationHelper

  /// <summary>
  /// A helper class that offers some commonly used helper methods that work
  /// on top of a combination of multiple communication/protocol layers.
  /// </summary>
  public static class CommunicationHelper
  {
    /// <summary>
    /// Return the communication being in the stack as close as possible.
    /// </summary>
    /// <param name="comm">Outermost communication on top of the stack.</param>
    /// <returns>Innermost communication being as close as possible to bare metal.</returns>
    public static Communication ExtractInnermostCommunication(Communication comm)
    {
      #region Preconditions

      if (comm == null)
      {
        throw new ArgumentNullException("comm");
      }

      #endregion

      // Follows InnerCommunication until a layer has none, returning comm itself if it has no
      // inner layer. The chain must end in null for the loop to stop.
      while (comm.InnerCommunication != null)
      {
        comm = comm.InnerCommunication;
      }

      return comm;
    }
  }
  #endregion
}
