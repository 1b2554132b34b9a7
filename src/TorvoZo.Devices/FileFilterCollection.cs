/*
 * List of file filters that renders itself as alternating description and pattern entries joined
 * by vertical bars.
 */
using System.Collections.Generic;
using System.Text;

namespace TorvoZo.Devices
{
    public class FileFilterCollection : List<FileFilter>
    {
        public FileFilterCollection()
            : base()
        {
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            bool first = true;

            foreach (FileFilter filter in this)
            {
                // The bar goes between filters only, so two filters give Text|*.txt|All|*.*, and
                // an empty list gives an empty string.
                if (!first)
                {
                    sb.Append("|");
                }

                sb.Append(filter.Description);
                sb.Append("|");
                sb.Append(filter.FilterPattern);

                first = false;
            }

            return sb.ToString();
        }
    }
}
