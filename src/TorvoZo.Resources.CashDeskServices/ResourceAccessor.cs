/*
 * Provides one shared accessor for this resources assembly. A static constructor creates the only
 * instance and exposes it through MyInstance. The ResourcesAssembly override returns the assembly
 * that this code is compiled into.
 */
namespace TorvoZo.Resources.CashDeskServices
{
    using System.Reflection;

    public sealed class ResourceAccessor : ResourceAccessorNew
    {
        static ResourceAccessor()
        {
            ResourceAccessor.MyInstance = new ResourceAccessor();
        }

        private ResourceAccessor()
        {
        }

        protected override Assembly ResourcesAssembly
        {
            get
            {
                return System.Reflection.Assembly.GetExecutingAssembly();
            }
        }

        public static ResourceAccessor MyInstance
        {
            get;
            private set;
        }
    }
}
