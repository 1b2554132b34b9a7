/*
 * Exposes one shared accessor that reads resources from this library's assembly.
 */
namespace TorvoZo.Resources.Manual
{
	using System.Reflection;
	using System.Resources;

	public sealed class ResourceAccessor : ResourceAccessorNew
	{
		static ResourceAccessor()
		{
			// The private constructor leaves this as the only instance.
			MyInstance = new ResourceAccessor();
		}

		private ResourceAccessor()
		{			
		}

		protected override Assembly ResourcesAssembly
		{
			get
			{
				// This returns the assembly containing this code.
				return Assembly.GetExecutingAssembly();
			}
		}

		public static ResourceAccessor MyInstance
		{
			get;
			private set;
		}
	}
}
