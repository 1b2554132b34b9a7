using System;
using System.ComponentModel.Design;
using System.Reflection;

namespace TorvoZo.Design.ActionPadPanelDesigner
{
    /// <summary>
    /// Resolves the type names the designer meets (a full name, or an assembly-qualified one)
    /// among the assemblies loaded in the process, and loads assemblies by name.
    /// </summary>
    internal class TypeResolutionService : ITypeResolutionService
    {
        public Assembly GetAssembly(AssemblyName name)
        {
            return GetAssembly(name, false);
        }

        public Assembly GetAssembly(AssemblyName name, bool throwOnError)
        {
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (AssemblyName.ReferenceMatchesDefinition(name, assembly.GetName()))
                    return assembly;
            }
            try
            {
                return Assembly.Load(name);
            }
            catch
            {
                if (throwOnError)
                    throw;
                return null;
            }
        }

        public string GetPathOfAssembly(AssemblyName name)
        {
            Assembly assembly = GetAssembly(name, false);
            return assembly == null ? null : assembly.Location;
        }

        public Type GetType(string name)
        {
            return GetType(name, false, false);
        }

        public Type GetType(string name, bool throwOnError)
        {
            return GetType(name, throwOnError, false);
        }

        public Type GetType(string name, bool throwOnError, bool ignoreCase)
        {
            Type type = Type.GetType(name, false, ignoreCase);
            if (type == null)
            {
                // A name without its assembly is looked for in every loaded assembly.
                string typeName = name.Split(',')[0].Trim();
                foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
                {
                    type = assembly.GetType(typeName, false, ignoreCase);
                    if (type != null)
                        break;
                }
            }
            if (type == null && throwOnError)
                throw new TypeLoadException("Type '" + name + "' not found.");
            return type;
        }

        public void ReferenceAssembly(AssemblyName name)
        {
            GetAssembly(name, false);
        }
    }
}
