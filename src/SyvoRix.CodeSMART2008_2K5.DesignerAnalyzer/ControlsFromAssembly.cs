/*
 * Loads a .NET assembly, either by display name or from a file path, and records the full names of
 * the public, non-abstract Control subclasses it contains. It exposes those names to COM callers
 * by index, together with toolbox images and a browsable-property check. Init or InitFileName must
 * run first, because they fill the assembly name, the loaded assembly, the type list and the count
 * that every other member reads. Images are handed back as OLE pictures through
 * StdOleImageConverter.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using SyvoRix.CodeSMART2008_2K5.Globals;
using System.Runtime.InteropServices;
using System.Drawing;
using stdole;
using System.IO;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    [ComVisible(true), GuidAttribute("2711E962-F859-343F-B9A5-70302F8442EF")]
    public class ControlsFromAssembly
    {
        /// <summary>
        /// Kept separately from the loaded assembly so that GetAssembly and GetAssemblyName can
        /// work from the requested identity.
        /// </summary>
        private AssemblyName m_assemblyName;
        private Assembly m_assembly;
        /// <summary>
        /// Mirrors m_controlTypes.Count and is set only after a load succeeds, so GetTypesNumber
        /// reports 0 until then.
        /// </summary>
        private int m_count;
        /// <summary>
        /// Holds the full type names in the order GetTypes returned them, which is the order that
        /// GetControlTypeName indexes.
        /// </summary>
        private List<string> m_controlTypes = new List<string>();
        public ControlsFromAssembly()
        {
        }
        /// <summary>
        /// The name is stored before the load, so GetAssemblyName reports the requested name even
        /// if the load does not produce an assembly.
        /// </summary>
        public void Init(string assemblyFullName)
        {
            AssemblyName an = new AssemblyName(assemblyFullName);
            m_assemblyName = an;

            Assembly aa = Assembly.Load(an);
           
            if (aa != null)
            {
                m_assembly = aa;
                m_controlTypes = ObtainAllComponents();
                m_count = m_controlTypes.Count;
            }
        }
        /// <summary>
        /// Reads the assembly identity from the file and then loads through that identity instead
        /// of the raw path; the AssemblyName created first is replaced at once.
        /// </summary>
        public void InitFileName(string assemblyFileName)
        {
            AssemblyName an = new AssemblyName();
            an = AssemblyName.GetAssemblyName(assemblyFileName);
            m_assemblyName = an;

            Assembly aa = Assembly.Load(an);

            if (aa != null)
            {
                m_assembly = aa;
                m_controlTypes = ObtainAllComponents();
                m_count = m_controlTypes.Count;
            }
        }
        /// <summary>
        /// Performs a fresh load from the stored name on every call instead of returning the cached
        /// assembly.
        /// </summary>
        public Assembly GetAssembly()
        {
            return Assembly.Load(m_assemblyName);
        }
        /// <summary>
        /// Copies the decoded image into a Bitmap so MakeTransparent can apply the default
        /// transparent color before the result becomes an OLE picture.
        /// </summary>
        public StdPicture FromStream(Stream stream)
        {
            Image image = Image.FromStream(stream);
            Bitmap bitmap = new Bitmap(image);
            bitmap.MakeTransparent();
            Image imm = (Image)bitmap;
            return (StdPicture)StdOleImageConverter.ImageToIPicture(imm);
        }
        /// <summary>
        /// The try covers each type's checks, so a type whose check throws is skipped and the rest
        /// are still collected; GetTypes itself runs outside the try, so its exceptions reach Init.
        /// </summary>
        private List<string> ObtainAllComponents()
        {
            List<string> aaTypes = new List<string>();
            Type[] types;
            types = m_assembly.GetTypes();
            
            
            foreach (Type tpX in types)
            {
                try
                {
                    // IsPublic is false for nested types, so only top-level public classes
                    // qualify; abstract base controls and non-public controls are left out as
                    // well.
                    if ((tpX.IsPublic && !tpX.IsAbstract) && (tpX.IsSubclassOf(typeof(Control))))
                    {
                        aaTypes.Add(tpX.FullName);
                    }
                }
                catch
                {
                }
            }
            return aaTypes;
        }
        /// <summary>
        /// Resolves the type by full name and asks ToolboxBitmapAttribute for its large or small
        /// image; an unknown name or any failure in lookup, image loading or conversion returns
        /// null.
        /// </summary>
        public StdPicture ImageControl(string controlName, bool large)
        {
            StdPicture ip = null;
            try
            {
                Type type = m_assembly.GetType(controlName);
                System.Drawing.ToolboxBitmapAttribute the_Attribute = new System.Drawing.ToolboxBitmapAttribute(type);
                Image im = the_Attribute.GetImage(type, large);

                ip = (StdPicture)StdOleImageConverter.ImageToIPicture(im);
                return ip;
            }
            catch
            {
            }
            return null;
        }
        /// <summary>
        /// Valid indexes run from 0 to GetTypesNumber - 1; any other index makes the List indexer
        /// throw.
        /// </summary>
        public string GetControlTypeName(int index)
        {
            return m_controlTypes[index];
        }
        public string GetAssemblyFullName()
        {
            return m_assembly.FullName;
        }
        /// <summary>
        /// Assemblies from the global assembly cache report a fixed label instead of their file
        /// location.
        /// </summary>
        public string GetAssemblyPath()
        {
            if (m_assembly.GlobalAssemblyCache)
            {
                return "Global Assembly Cache";
            }
            else
            {
                return m_assembly.Location;
            }
        }
        public string GetAssemblyName
        {
            get
            {
                return m_assemblyName.Name;
            }
        }
        public int GetTypesNumber
        {
            get
            {
                return m_count;
            }
        }
        /// <summary>
        /// Returns true only when the type resolves, TypeDescriptor lists a property of exactly
        /// that name (case-sensitive Find), and that property is browsable. Every other outcome
        /// returns false, including exceptions; for example, a property marked Browsable(false)
        /// yields false.
        /// </summary>
        public bool TypeHasThisProperty(string sType, string sPropertyName)
        {
            try
            {
                Type tType = m_assembly.GetType(sType);
                if (tType != null)
                {
                    System.ComponentModel.PropertyDescriptorCollection pdcProperties = System.ComponentModel.TypeDescriptor.GetProperties(tType);
                    if (pdcProperties != null)
                    {
                        System.ComponentModel.PropertyDescriptor pdProperty = pdcProperties.Find(sPropertyName, false);
                        if (pdProperty!=null)
                        {
                            if (pdProperty.IsBrowsable)
                            {
                                return true;
                            }
                            else
                            {
                                return false;
                            }
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }
    }
}
