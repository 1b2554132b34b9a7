// Stand-in for GuiTransmission, the suite's data-transmission program, which is not among the parts.
// The programs start it unattended as "Auto:<file>,Recv,Local" (047 GuiKDReader receives #GD, the
// general data): it logs the call in G7PATH/Log/GuiTransmission.log, takes the file
// WorkTrans\<file>.g7data out of the work folder into WorkTrans\Received (the data are not read
// into the databases) and ends.
using System;
using System.Globalization;
using System.IO;

namespace GuiTransmission
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string root = Environment.GetEnvironmentVariable("G7PATH") ?? ".";
            string call = string.Join(" ", args);
            string result = "nothing to do";
            int rc = 0;
            string[] p = call.StartsWith("Auto:", StringComparison.OrdinalIgnoreCase) ? call.Substring(5).Split(',') : new string[0];
            if (p.Length == 3 && p[1].Trim().Equals("Recv", StringComparison.OrdinalIgnoreCase))
            {
                string file = Path.Combine(Path.Combine(root, "WorkTrans"), p[0].Trim() + ".g7data");
                if (File.Exists(file))
                {
                    string received = Path.Combine(Path.Combine(root, "WorkTrans"), "Received");
                    Directory.CreateDirectory(received);
                    string target = Path.Combine(received, p[0].Trim() + DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) + ".g7data");
                    File.Move(file, target);
                    result = "received " + file + " (" + new FileInfo(target).Length + " bytes) into " + target;
                }
            }
            else
            {
                result = "unknown call (Auto:<file>,Recv,Local expected)";
                rc = 1;
            }
            Directory.CreateDirectory(Path.Combine(root, "Log"));
            File.AppendAllText(Path.Combine(Path.Combine(root, "Log"), "GuiTransmission.log"),
                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + " " + call + ": " + result + Environment.NewLine);
            return rc;
        }
    }
}
