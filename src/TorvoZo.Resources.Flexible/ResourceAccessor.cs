/*
 * Gives the base accessor this library's assembly as the place to read resources from; the static
 * constructor builds one instance, which is shared through MyInstance.
 */
using TorvoZo.Resources;
using System.Reflection;

namespace TorvoZo.Resources.Flexible
{
    public sealed class ResourceAccessor : ResourceAccessorNew
    {
        #region properties
        protected override Assembly ResourcesAssembly //override for getting the executing assembly
        {
            get { return System.Reflection.Assembly.GetExecutingAssembly(); }
        }

        public static ResourceAccessor MyInstance { get; private set; }
        #endregion

        static ResourceAccessor()
        {
            ResourceAccessor.MyInstance = new ResourceAccessor();
        }

        /// <summary>
        /// The constructor is private and the class is sealed, so outside code cannot create any
        /// other instances.
        /// </summary>
        private ResourceAccessor()
        {

        }
    }
}
