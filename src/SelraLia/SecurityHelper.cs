/*
 * Adds an Allow FullControl entry for the world SID to the existing access control list of a
 * directory or a registry key. Each method reads the current security, appends the rule and writes
 * the whole descriptor back.
 */
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using Microsoft.Win32;

namespace SelraLia
{
    public static class SecurityHelper
    {
        public static void SetFolderFullControlForEveryone(string path)
        {
            // Allow full control for everyone
            SecurityIdentifier everyone = new SecurityIdentifier(WellKnownSidType.WorldSid, null);

            // ContainerInherit with ObjectInherit and no propagation flags makes the entry apply
            // to the folder, its subfolders and its files.
            FileSystemAccessRule rule = new FileSystemAccessRule(
                everyone,
                FileSystemRights.FullControl,
                InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                PropagationFlags.None,
                AccessControlType.Allow);

            DirectoryInfo dirInfo = new DirectoryInfo(path);
            // Existing entries are kept; AddAccessRule merges the new rule into the descriptor
            // that was read.
            DirectorySecurity dirSec = dirInfo.GetAccessControl();
            dirSec.AddAccessRule(rule);
            dirInfo.SetAccessControl(dirSec);

        }

        public static void SetRegistryFullControl(RegistryKey rkey)
        {
            // Allow full control for everyone
            RegistryAccessRule rule = new RegistryAccessRule(
                new SecurityIdentifier(WellKnownSidType.WorldSid, null),
                RegistryRights.FullControl,
                InheritanceFlags.ContainerInherit,
                PropagationFlags.None,
                AccessControlType.Allow);

            // The registry rule inherits only to subkeys, since keys have no leaf objects.
            RegistrySecurity rSec = rkey.GetAccessControl();
            rSec.AddAccessRule(rule);
            rkey.SetAccessControl(rSec);
        }
    }
}
