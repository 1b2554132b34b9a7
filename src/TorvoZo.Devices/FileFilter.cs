/*
 * Pairs a human-readable description with a file name pattern and joins them into one string.
 */
namespace TorvoZo.Devices
{
    public class FileFilter
    {
        public FileFilter()
        {
        }

        public FileFilter(string description, string pattern)
        {
            Description = description;
            FilterPattern = pattern;
        }

        public string Description
        {
            get;
            set;
        }

        public string FilterPattern
        {
            get;
            set;
        }

        public override string ToString()
        {
            // A null part is treated as an empty string, so for example "Text files" and "*.txt"
            // give "Text files|*.txt".
            return Description + "|" + FilterPattern;
        }
    }
}
