/*
 * Enumerates the global assembly cache once at construction and keeps the resulting assembly names
 * in a list that COM callers read by index or by full name. Assemblies are loaded only when a Get
 * method asks for one. The constructor creates the enumerator and drains it into the list, and GAC
 * entries whose name cannot be built are skipped. AddAssemblyToList appends further entries taken
 * from files on disk.
 */
using System;
using System.Reflection;
using System.Collections.Generic;
using SyvoRix.CodeSMART2008_2K5.Globals;
using System.Runtime.InteropServices;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    [ComVisibleAttribute(true), GuidAttribute("B88FE6E8-3C61-399E-86FE-20CDD7274D3D")]
    public class GACAssemblyForCOM
    {
        /// <summary>
        /// Consumed to its end by LoadAssembliesInList during construction; it is not reset or read
        /// again afterwards.
        /// </summary>
        private IAssemblyEnum m_enum; // Assembly enumerator interface.

        private List<AssemblyName> m_assemblyNamesList = new List<AssemblyName>();
        /// <summary>
        /// Constructor for GACAssemblyForCOM class
        /// </summary>
        public GACAssemblyForCOM()
        {
            m_enum = AssemblyCache.CreateGACEnum();
            LoadAssembliesInList();
        }
        public int GetAssembliesNumber
        {
            get
            {
                return m_assemblyNamesList.Count;
            }
        }
        /// <summary>
        /// Returns the full display name, while GetAssemblyName(int) returns only the short name.
        /// </summary>
        public string GetAnAssemblyName(int index)
        {
            return m_assemblyNamesList[index].FullName;
        }
        public string GetAssemblyName(int index)
        {
            return m_assemblyNamesList[index].Name;
        }
        public Assembly GetAnAssembly(int index)
        {
            return Assembly.Load(m_assemblyNamesList[index]);
        }

        /// <summary>
        /// Linear scan by exact full-name match in which the first matching entry wins, so a later
        /// duplicate is never chosen.
        /// </summary>
        public Assembly GetAnAssemblyFromString(string name)
        {
            AssemblyName aname = null;
            foreach (AssemblyName anameX in m_assemblyNamesList)
            {
                if (anameX.FullName == name)
                {
                    aname = anameX;
                    break;
                }
            }

            return Assembly.Load(aname);

        }
        private void LoadAssembliesInList()
        {
            IAssemblyName aname;
            // Enumeration continues while GetNextAssembly returns 0, and any other return value
            // ends it. Each entry's conversion is guarded separately so one bad entry does not
            // stop the rest.
            while (AssemblyCache.GetNextAssembly(m_enum, out aname) == 0)
            {
                try
                {
                    AssemblyName an = GetAssemblyName(aname);
                    m_assemblyNamesList.Add(an);
                }
                catch
                {
                }                
            }
        }

        /// <summary>
        /// Loads the file only to read its full name, then appends that name without checking for
        /// duplicates already in the list.
        /// </summary>
        public void AddAssemblyToList(string assemblypath)
        {
            AssemblyName an;
            Assembly assembly = Assembly.LoadFrom(assemblypath);
            an = new AssemblyName(assembly.FullName);
            
            m_assemblyNamesList.Add(an);
        }
        /// <summary>
        /// Rebuilds a managed AssemblyName from the GAC entry's name, version, culture and public
        /// key token, so FullName yields a strong name that Assembly.Load can resolve.
        /// </summary>
        private AssemblyName GetAssemblyName(IAssemblyName nameRef)
        {
            AssemblyName an = new AssemblyName();
            an.Name = AssemblyCache.GetName(nameRef);
            an.Version = AssemblyCache.GetVersion(nameRef);
            an.CultureInfo = AssemblyCache.GetCulture(nameRef);
            an.SetPublicKeyToken(AssemblyCache.GetPublicKeyToken(nameRef));
            
            return an;
        }
    }
}
