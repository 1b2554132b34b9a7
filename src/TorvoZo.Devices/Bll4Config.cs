/*
 * Declares an empty configuration type with no members or behavior.
 */
namespace TorvoZo.Devices
{
	public class Bll4Config
	{
	}
}
