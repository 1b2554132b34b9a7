/*
 * Wraps a TaskPadControl so GetTaskPad can return it as one settable view object.
 */
using TorvoZo.Windows.Forms;

namespace Torvozo.ConfiguratorServices
{
    public class TaskPadView
    {
        public TaskPadView(TaskPadControl taskPad)
        {
            TaskPad = taskPad;
        }

        public TaskPadControl TaskPad
        {
            get;
            set;
        }
    }
}
