using System;
using System.Reflection;

namespace SelraLia
{
    /// <summary>
    /// Version information of the .NET application
    /// </summary>
    public static class VersionInfo
    {
        /// <summary>
        /// const values are copied into referencing assemblies at build time; after a change, those
        /// assemblies must be rebuilt.
        /// </summary>
        public const string AssemblyCompany = @"TORVOZO France S.A.S.";
        public const string AssemblyProduct = "Flexible";
        public const string AssemblyCopyright = "Copyright © TORVOZO 2009";
        public const string AssemblyTrademark = @"http://www.torvozo.com/";
        public const string AssemblyCulture = "";
    }
}
