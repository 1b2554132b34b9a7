/*
 * Three topic kinds, numbered 0 to 2 in declaration order, so reordering changes values.
 */
namespace Torvozo.ConfiguratorServices
{
	public enum TopicTypeEnum : int
	{
		ObjectPad,
		TaskPad,
		PropertySheet,
	}
}
