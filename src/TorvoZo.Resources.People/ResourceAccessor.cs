/*
 * A single shared accessor that points its base class at this library's own assembly for resource
 * lookup; the static constructor creates the only instance before MyInstance is first read.
 */
using System.Reflection;

namespace TorvoZo.Resources.People
{
    public sealed class ResourceAccessor : ResourceAccessorNew
    {
        static ResourceAccessor()
        {
            MyInstance = new ResourceAccessor();
        }

        private ResourceAccessor()
        {
            // Private constructor to prevent instantiation
        }

        protected override Assembly ResourcesAssembly
        {
            get
            {
                // GetExecutingAssembly returns the assembly that holds this code, so resource
                // names such as those in Logo resolve against this library.
                return Assembly.GetExecutingAssembly();
            }
        }

        public static ResourceAccessor
            MyInstance
        { get; private set; }
    }
}
