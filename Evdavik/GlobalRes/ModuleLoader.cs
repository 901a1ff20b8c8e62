/*
 * Maps simple assembly names, ignoring case, to the assemblies already in the AppDomain plus named
 * DLLs found in a folder. SetLoader answers AssemblyResolve from that map, so Load must fill it
 * before a request arrives.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Evdavik.GlobalRes
{
    /// <summary>
    /// Loads the named assemblies from a folder and, once SetLoader is called, resolves requests
    /// for them by name.
    /// </summary>
    public class ModuleLoader
    {
        private readonly Dictionary<string, Assembly> m_loaded = new Dictionary<string, Assembly>(StringComparer.InvariantCultureIgnoreCase);

        public void Load(string[] names, string dir)
        {
            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
                m_loaded[a.GetName().Name] = a;
            foreach (string name in names)
            {
                // A name already present is not loaded again, and a missing file is skipped
                // without error.
                if (m_loaded.ContainsKey(name))
                    continue;
                string file = Path.Combine(dir, name + ".dll");
                if (File.Exists(file))
                    m_loaded[name] = Assembly.LoadFrom(file);
            }
        }

        public void SetLoader()
        {
            AppDomain.CurrentDomain.AssemblyResolve += (sender, args) =>
            {
                Assembly a;
                // Only the simple name is compared, so any requested version matches. An unknown
                // name gives null.
                return m_loaded.TryGetValue(new AssemblyName(args.Name).Name, out a) ? a : null;
            };
        }
    }
}
