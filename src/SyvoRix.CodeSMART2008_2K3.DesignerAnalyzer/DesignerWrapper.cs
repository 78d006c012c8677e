/*
 * Captures a snapshot of one open designer window. At construction it resolves the window's
 * designer host, decides from the project item's SubType property whether the root component is a
 * form, and reads the root's width, height, font and qualifying controls into fields. The
 * read-only properties then return those fields. ProjectItemPath is the exception: it is
 * recomputed on each access by walking the item's parent collections up to the project.
 */
using System;

using EnvDTE;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Reflection;
using System.Collections;
 
namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	class DesignerWrapper
	{
		/// <summary>
		/// Sentinel returned for Width and Height when the root component is not treated as a form.
		/// </summary>
		private const int ERR = -2147483647;

		
		#region Member Variables
		private Boolean m_isForm;
		private ProjectItem m_projectItem;
		private string m_ProjectName;
		private Window m_window;

		private IDesignerHost m_designerHost = null;
		
		private Font m_font;
		private Int32 m_height;
		private Int32 m_width;
		
		private ArrayList m_controls;
		#endregion

		#region Constructor
		/// <summary>
		/// The order of assignments matters. The project item must be set before GetProjectName and
		/// IsForm read it, m_isForm before GetHeight and GetWidth test it, and the designer host
		/// before GetControls and GetFont dereference it. So the window passed in must resolve to a
		/// designer host.
		/// </summary>
		public DesignerWrapper(Window wndX, ProjectItem projectItem)
		{
			m_projectItem = projectItem;
			m_ProjectName = GetProjectName();
			m_designerHost = DesignerHelper.GetDesignerHost (wndX);
			m_isForm = IsForm();
			m_window = wndX;
			m_height = GetHeight();
			m_width = GetWidth();
			m_controls = GetControls();
			m_font = GetFont();
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Reads a public Font property by reflection on the root component's runtime type, so a
		/// root that is not a form still yields a font if it exposes one; returns null when there
		/// is no such property.
		/// </summary>
		private Font GetFont()
		{
			IComponent rootComponent = m_designerHost.RootComponent;
			Type type = rootComponent.GetType();
			PropertyInfo property = type.GetProperty("Font");
			if (property != null)
				return (Font)property.GetValue(rootComponent, null);
			else
				return null;
		}

		private int GetWidth()
		{
			if (m_isForm == false) return ERR;

			Form form = (Form)m_designerHost.RootComponent;
			return form.Width;
		}

		private int GetHeight()
		{
			if (m_isForm == false) return ERR;
			
			Form form = (Form)m_designerHost.RootComponent;
			return form.Height;
		}

		private string GetProjectName()
		{
			return m_projectItem.Collection.ContainingProject.Name;
		}


		/// <summary>
		/// True only when the first property named SubType (in any case) holds a string equal to
		/// form in any case; an item whose SubType is UserControl gives false.
		/// </summary>
		private Boolean IsForm()
		{    
			Property oProp = null;
			foreach (Property p in m_projectItem.Properties)
			{
				string sName = p.Name.ToLower();
				if (sName == "subtype")
				{
					oProp = p;
					break;
				}
			}
			if (oProp != null && oProp.Value.GetType() == typeof(string) && oProp.Value.ToString().ToLower() == "form")
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Wraps every component in the designer container and keeps only the wrappers whose
		/// GetIsControl is true.
		/// </summary>
		private ArrayList GetControls()
		{   
			//get all components that could be considered controls
			ComponentCollection cmpnts = m_designerHost.Container.Components;
			ArrayList myList = new ArrayList();
			foreach (System.ComponentModel.IComponent component in cmpnts)
			{
				ControlWrapperRules cnW = new ControlWrapperRules(component);
				if (cnW.GetIsControl)
					myList.Add(cnW);
			}
			return myList;
		}
		
		#endregion

		#region Public Properties
		public IDesignerHost DesignerHost
		{
			get { return m_designerHost; }
		}
		
        		
		public ArrayList Controls
		{
			get { return m_controls; }
		}
		
		public Boolean GetIsForm
		{
			get { return m_isForm; }
		}

		public string ProjectName
		{
			get { return m_ProjectName; }
		}

		/// <summary>
		/// Returns the Name and the Extension of the Project Item (form/Usercontrol)
		/// </summary>
		public string ProjectItemName
		{
			get { return m_projectItem.Name; }
		}

		/// <summary>
		/// Builds the folder path from the outermost folder down by following Collection.Parent
		/// until a Project is met. For an item in folder Forms inside folder UI, the loop yields
		/// Forms, then UI\Forms, then stops at the project. An item directly in the project gives
		/// an empty string, and so does any parent that is neither a ProjectItem nor a Project.
		/// </summary>
		private string GetPath(ProjectItem projectItem)
        {
            string sPath = "";
            bool bEnd = false;

            object oNext = projectItem.Collection.Parent;
            ProjectItem piTemp = null;

            if (oNext is Project)
            bEnd = true;
            while (!bEnd)
            {
                if (oNext is ProjectItem)
                {
                    piTemp = (ProjectItem)oNext;
                    
                    if (sPath.Length > 0)
                        sPath = piTemp.Name + @"\" + sPath;
                    else
                        sPath = piTemp.Name;

                    oNext = piTemp.Collection.Parent;
                    if (oNext is Project)
                        bEnd = true;
                }
                else
                {
                    sPath = "";
                    break;
                }
            }
            return sPath;
        }
        
        public string ProjectItemPath
        {
            get { return GetPath(m_projectItem); }
        }

		public Window Window
		{
			get { return m_window; }
		}

		public Int32 Width
		{
			get { return m_width; }
		}

		public Int32 Height
		{
			get { return m_height; }
		}

		public Font Font
		{
			get { return m_font; }
		}

		#endregion
		
	}
}
