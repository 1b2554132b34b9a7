// Helpers over key-card layers.
namespace GKDLibCS
{
    public static class KDHelper
    {
        /// <summary>
        /// True for a layer of the ski access application: the Handshake-2 layer (application 30)
        /// and the on-card compatible access layer (application 32, written with its own date field).
        /// </summary>
        public static bool IsApplicationSki(int applicationNumber)
        {
            return applicationNumber == Coding.Handshake.CodeHandshake.ApplicationNumber || applicationNumber == 32;
        }
    }
}
