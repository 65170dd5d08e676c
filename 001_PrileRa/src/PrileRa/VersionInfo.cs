/*
 * Builds "file vVersion" strings, or bare version strings, for the entry assembly and its direct
 * references whose names start with given prefixes. GetList filters the assemblies that
 * GetListOfEntryAssemblyWithReferences gathers into small structs, then formats them.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using System.IO;


namespace PrileRa
{
    public class VersionInfo
    {
        /// <summary>
        /// Matching is case-sensitive; an assembly that matches two prefixes appears twice in the
        /// result.
        /// </summary>
        public List<string> GetList(string[] pNamesPrefix, bool WithFile = true)
        {
            List<AssIdVer> myList = new List<AssIdVer>();
            foreach (Assembly ass in GetListOfEntryAssemblyWithReferences())
            {
                foreach (var pNamePrefix in pNamesPrefix)
                {
                    if (ass.GetName().Name.StartsWith(pNamePrefix))
                    {
                        AssIdVer info;
                        info.File = Path.GetFileName(ass.Location);
                        info.Version = ass.GetName().Version.ToString();
                        myList.Add(info);
                    }
                }
            }

            var returns = new List<string>();
            foreach (AssIdVer info in myList)
            {
                if (WithFile)
                {
                    returns.Add(String.Format("{0} v{1}", info.File, info.Version));
                }
                else
                {
                    returns.Add(info.Version);
                }
            }
            return returns;
        }

        private List<Assembly> GetListOfEntryAssemblyWithReferences()
        {
            var ListOfGetReferencedAssemblies = new List<Assembly>();

            Assembly currAsm = Assembly.GetEntryAssembly();
            // GetEntryAssembly returns null when the process was not started from managed code, so
            // the executing assembly stands in as the root.
            if (currAsm == null) currAsm = Assembly.GetExecutingAssembly();
            ListOfGetReferencedAssemblies.Add(currAsm);

            // Only direct references are loaded, not their references; an assembly that cannot be
            // loaded throws out of this method.
            foreach (AssemblyName refAsmName in currAsm.GetReferencedAssemblies())
            {
                ListOfGetReferencedAssemblies.Add(Assembly.Load(refAsmName));
            }
            return ListOfGetReferencedAssemblies;
        }

        private struct AssIdVer
        {
            public string File;
            public string Version;
            
        }
    }
}
