/*
 * Describes one designer window for the analyzer. From the window and its project item it records
 * the project name, the designer host, whether the item is a form, the root form's size and font,
 * and a ControlWrapperRules for each component that counts as a control. The constructor computes
 * everything once in a fixed order, because the size getters need m_isForm and the host, and
 * GetControls and GetFont need the host. The item name and folder path are instead read from the
 * project item on each access.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel.Design;
using System.ComponentModel;
using EnvDTE;
using System.Reflection;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    class DesignerWrapper
    {
        /// <summary>
        /// Sentinel for Width and Height when the item is not a form or its root component cannot
        /// be cast to Form.
        /// </summary>
        private const int ERR = -2147483647;

        private IDesignerHost m_designerHost;
        private bool m_isForm;
        private ProjectItem m_projectItem;
        private string m_ProjectName;
        private Window m_window;
        private Font m_font;

        private int m_height;
        private int m_width;

        private List<ControlWrapperRules> m_controls;

        public DesignerWrapper(Window wndX, ProjectItem projectItem)
        {
            m_projectItem = projectItem;
            m_ProjectName = GetProjectName();
            // Must be set before GetHeight, GetWidth, GetControls and GetFont, which all read it.
            m_designerHost = DesignerHelper.GetDesignerHost(wndX);
            m_isForm = IsForm();
            m_window = wndX;
            m_height = GetHeight();
            m_width = GetWidth();
            m_controls = GetControls();
            m_font = GetFont();
        }

        /// <summary>
        /// Reads the root component's Font by reflection whether or not the item is a form. Any
        /// failure, including a null host, gives null.
        /// </summary>
        private Font GetFont()
        {
            try
            {
                IComponent component = m_designerHost.RootComponent;
                Type t = component.GetType();
                PropertyInfo pInfo = t.GetProperty("Font");
                if (!Object.ReferenceEquals(null, pInfo))
                {
                    return (Font)pInfo.GetValue(component, null);
                }
                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// The cast to Form throws when the root component is some other type, and the catch turns
        /// that into ERR. For example, a 300×200 form gives Width 300 and Height 200.
        /// </summary>
        private int GetWidth()
        {
            if (!m_isForm) return ERR;
            Form _Form;
            int _height;
            try
            {
                _Form = (Form)m_designerHost.RootComponent;
                _height = _Form.Size.Width;

            }
            catch
            {
                _height = ERR;
            }
            return _height;
        }

        private int GetHeight()
        {
            if (!m_isForm) return ERR;
            Form _Form;
            int _height;
            try
            {
                _Form = (Form)m_designerHost.RootComponent;
                _height = _Form.Size.Height;

            }
            catch
            {
                _height = ERR;
            }
            return _height;
        }

        /// <summary>
        /// Returns the name of the project that contains the collection holding this item.
        /// </summary>
        private string GetProjectName()
        {
            Project _parentProject = m_projectItem.Collection.ContainingProject;
            return _parentProject.Name;
        }

        /// <summary>
        /// Scans the item's properties for the first one named SubType, ignoring case. Returns true
        /// only if that property's value is a string equal to form, ignoring case. For example,
        /// Form gives true, while UserControl or no SubType property gives false.
        /// </summary>
        private bool IsForm()
        {
            Property _currProperty = null;
            foreach (EnvDTE.Property prop in m_projectItem.Properties)
            {
                string _sName = prop.Name.ToLower();
                if (_sName == "subtype")
                {
                    _currProperty = prop;
                    break;
                }
            }
            if (Object.ReferenceEquals(null, _currProperty)) return false;
            if (!Object.ReferenceEquals(_currProperty.Value.GetType(), typeof(string))) return false;
            if (_currProperty.Value.ToString().ToLower() == "form") return true;

            return false;
        }

        /// <summary>
        /// Wraps every component in the designer container, then keeps only the wrappers whose
        /// GetIsControl is true. This drops the root Form or UserControl and any component that is
        /// not a Control. The list keeps the container's enumeration order.
        /// </summary>
        private List<ControlWrapperRules> GetControls()
        {
            ComponentCollection components = m_designerHost.Container.Components;
            List<ControlWrapperRules> _controlWrapperS = new List<ControlWrapperRules>();
            ControlWrapperRules cwrapper;
            foreach (IComponent component in components)
            {
                cwrapper = new ControlWrapperRules(component);
                if (cwrapper.GetIsControl)
                {
                    _controlWrapperS.Add(cwrapper);
                }
            }
            return _controlWrapperS;
        }

        public IDesignerHost DesignerHost
        {
            get
            {
                return m_designerHost;
            }
        }

        public List<ControlWrapperRules> Controls
        {
            get
            {
                return m_controls;
            }
        }

        public bool GetIsForm
        {
            get
            {
                return m_isForm;
            }
        }

        public string ProjectName
        {
            get
            {
                return m_ProjectName;
            }
        }

        public string ProjectItemName
        {
            get
            {
                return m_projectItem.Name;
            }
        }

        /// <summary>
        /// Builds the folder path above the item by walking Collection.Parent upward, prepending
        /// each ProjectItem name with a backslash until a Project is reached. The item's own name
        /// is left out: an item inside Forms\Dialogs yields Dialogs, then Forms\Dialogs, then the
        /// walk stops at the project. An item directly under the project gives an empty path, and a
        /// parent that is neither a ProjectItem nor a Project resets the result to empty.
        /// </summary>
        private String GetPath(ProjectItem projectItem)
        {
            Boolean parentIsProject = false;
            String path = "";

            Object parentProjectItem = projectItem.Collection.Parent;

            ProjectItem expressionCompare = null;

            if (parentProjectItem is Project) parentIsProject = true;

            while (!parentIsProject)
            {
                if (parentProjectItem is ProjectItem)
                {
                    expressionCompare = (ProjectItem)parentProjectItem;
                    if (path.Length > 0) path = expressionCompare.Name + "\\" + path;
                    else path = expressionCompare.Name;
                    parentProjectItem = expressionCompare.Collection.Parent;
                    if (parentProjectItem is Project) parentIsProject = true;
                }
                else
                {
                    path = "";
                    break;
                }
            }
            return path;
        }

        /// <summary>
        /// Recomputed on every read, so it reflects the item's current position.
        /// </summary>
        public String ProjectItemPath
        {
            get
            {

                return GetPath(m_projectItem);
            }
        }

        public Window Window
        {
            get
            {
                return m_window;
            }
        }

        public int Width
        {
            get
            {
                return m_width;
            }
        }

        public int Height
        {
            get
            {
                return m_height;
            }
        }

        public Font Font
        {
            get
            {
                return m_font;
            }
        }

    }
}
