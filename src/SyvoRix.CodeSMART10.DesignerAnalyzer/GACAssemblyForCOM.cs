/*
 * Builds a list of assembly identities from the global assembly cache and serves it to COM clients
 * by index or by full name. The constructor walks the GAC enumerator to its end once. Each entry
 * becomes an AssemblyName that carries name, version, culture and public key token, so loading by
 * it targets that exact entry. AddAssemblyToList can add assemblies loaded from a file path to the
 * same list.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Reflection;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    //This class is used for read the Public Assembly Components from GAC and work with them

    [GuidAttribute("177FE989-32ED-4ec2-9C29-986D862B9E4B"), ComVisible(true)]
    public class GACAssemblyForCOM
    {

        #region Definitions
        //Store the GAC enumerator
        private IAssemblyEnum m_enum;

        //Store the List for Assembly Components
        private List<AssemblyName> m_assemblyNamesList = new List<AssemblyName>();
        #endregion

        #region Constructor

        /// <summary>
        /// The list is filled at construction, so the count and index lookups show the GAC contents
        /// as of that moment, plus any later AddAssemblyToList calls.
        /// </summary>
        public GACAssemblyForCOM()
        {
            //Create the enumerator for each Assembly entry in GAC
            this.m_enum = AssemblyCache.CreateGACEnum();

            //Load the List
            this.LoadAssembliesInList();

        }

        #endregion

        #region Public Interface

        //Get the number of assemblies in the list.
        public int GetAssembliesNumber
        {
            get
            {
                return this.m_assemblyNamesList.Count;
            }
        }

        public string GetAnAssemblyName(int index)
        {
            // The full display name, including version, culture and public key token.
            return this.m_assemblyNamesList[index].FullName;
        }

        public string GetAssemblyName(int index)
        {
            // Only the simple name, so several versions of one assembly give the same string.
            return this.m_assemblyNamesList[index].Name;
        }

        //Get an assembly for a particular index.
        public System.Reflection.Assembly GetAnAssembly(int index)
        {
            return Assembly.Load(this.m_assemblyNamesList[index]);
        }

        public System.Reflection.Assembly GetAnAssemblyFromString(string name)
        {
            AssemblyName assemblyName = null;
            // The match is an exact, case-sensitive comparison of full names, and the first match
            // wins when there are duplicates. If nothing matches, assemblyName stays null and
            // Assembly.Load throws ArgumentNullException.
            foreach (AssemblyName name2 in this.m_assemblyNamesList)
            {
                if (name2.FullName == name)
                {
                    assemblyName = name2;
                    break;
                }
            }
            return Assembly.Load(assemblyName);
        }
        #endregion

        #region Private Helper Methods


        private void LoadAssembliesInList()
        {
            IAssemblyName currentAssembly;
            // GetNextAssembly returns 0 while an entry is produced, so any non-zero result ends
            // the walk.
            while (AssemblyCache.GetNextAssembly(m_enum, out currentAssembly) == 0)
            {
                try
                {
                    // An entry whose name parts cannot be read is skipped, and enumeration goes on
                    // with the next.
                    AssemblyName assemblywithversion = this.GetAssemblyName(currentAssembly);
                    m_assemblyNamesList.Add(assemblywithversion);
                }
                catch
                {
                }
            }

        }

        public void AddAssemblyToList(string assemblypath)
        {
            // Loads the file and adds its parsed full name. Nothing stops a name that is already
            // in the list from being added again.
            Assembly asm = Assembly.LoadFrom(assemblypath);
            AssemblyName asmname = new AssemblyName(asm.FullName);
            this.m_assemblyNamesList.Add(asmname);
        }

        private AssemblyName GetAssemblyName(IAssemblyName nameRef)
        {
            AssemblyName name = new AssemblyName
            {
                Name = AssemblyCache.GetName(nameRef),
                Version = AssemblyCache.GetVersion(nameRef),
                CultureInfo = AssemblyCache.GetCulture(nameRef)
            };
            // The token is set so that the full name, and loading by this name, pin the assembly
            // to one signer.
            name.SetPublicKeyToken(AssemblyCache.GetPublicKeyToken(nameRef));
            return name;
        }


        #endregion

    }
}
