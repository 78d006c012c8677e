/*
 * Wraps one designer component and captures, once in the constructor, what the analyzer's rules
 * read: whether it counts as a control or a Button, its site name, parent name, Text, TabIndex,
 * location, size, AutoSize and Font. Each value comes from a private getter and is stored in a
 * field, and the public properties only return those fields, so later edits to the component are
 * not reflected. Most getters check m_isControl and swallow exceptions. On failure they fall back
 * to ERR for geometry, -1 for TabIndex, an empty string for text and parent name, false for flags
 * and null for Font.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    class ControlWrapperRules
    {
        /// <summary>
        /// Sentinel returned by GetLeft, GetTop, GetWidth and GetHeight when the component is not a
        /// control, lacks the property, or reading it throws.
        /// </summary>
        private const int ERR = -2147483647;

        private IComponent m_component;
        /// <summary>
        /// Set only when m_isControl is true and null otherwise, so every reflection call on it
        /// must sit behind that check.
        /// </summary>
        private Type m_type;
        private Control m_control;

        private bool m_isButton;
        private bool m_isControl;
        private bool m_hasMnemonic;
        private string m_componentName;
        private string m_text;
        private bool m_hastext;
        private bool m_hasAllProperties;
        private string m_parentName;
        private int m_tabIndex;
        private int m_left;
        private int m_top;
        private int m_height;
        private int m_width;
        private bool m_hasTabIndex;
        private bool m_hasLocation;
        private bool m_hasSize;
        private bool m_autosize;
        private Font m_font;





        public ControlWrapperRules(IComponent component)
        {
            m_component = component;
            m_control = m_component as Control;

            // Computed first, since IsControl reads only m_control and every later getter tests
            // m_isControl.
            m_isControl = IsControl();

            if (m_isControl)
            {
                m_type = m_control.GetType();
            }

            // IsButton and HasMnemonic read m_type, so they must run after it has been assigned
            // above.
            m_isButton = IsButton();
            m_hasMnemonic = HasMnemonic();
            m_componentName = GetComponentName();
            m_parentName = GetParentName();
            // These flags must be set before GetTextPropertyValue and the geometry getters, which
            // test them; if a getter ran before its flag, it would return its fallback value.
            m_hastext = ControlHasProperty("Text");
            m_text = GetTextPropertyValue();
            m_hasTabIndex = ControlHasProperty("TabIndex");
            m_hasLocation = ControlHasProperty("Location");
            m_hasSize = ControlHasProperty("Size");
            m_tabIndex = GetTabIndex();
            m_left = GetLeft();
            m_top = GetTop();
            m_height = GetHeight();
            m_width = GetWidth();
            m_autosize = GetAutoSize();
            // Reads the TabIndex, Location and Size flags, so it runs after them.
            m_hasAllProperties = TestAllProperties();
            m_font = GetFont();
        }

        /// <summary>
        /// Looks up a public property by exact name through reflection. Type.GetProperty throws
        /// AmbiguousMatchException when more than one property has that name, for example when a
        /// derived control hides a base property with new. The catch turns that into false, and
        /// non-controls also give false.
        /// </summary>
        private bool ControlHasProperty(string _propname)
        {
            if (!m_isControl) return false;
            try
            {
                PropertyInfo _pInfo = m_type.GetProperty(_propname);
                return !Object.ReferenceEquals(null, _pInfo);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Reads Font by reflection rather than through Control. Returns null when the component is
        /// not a control, the property is absent, or reading or casting it throws.
        /// </summary>
        private Font GetFont()
        {
            if (!m_isControl) return null;
            try
            {
                PropertyInfo _pInfo = m_type.GetProperty("Font");
                if (!Object.ReferenceEquals(null, _pInfo))
                {
                    return (Font)_pInfo.GetValue(m_component, null);
                }
            }
            catch
            { }
            return null;
        }

        /// <summary>
        /// Unboxes the AutoSize value. Returns false for a non-control, a missing property, or a
        /// failed read or cast.
        /// </summary>
        private bool GetAutoSize()
        {
            if (!m_isControl) return false;
            try
            {
                PropertyInfo _pInfo = m_type.GetProperty("AutoSize");
                if (!Object.ReferenceEquals(null, _pInfo))
                {
                    return (bool)_pInfo.GetValue(m_control, null);
                }
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// Width comes from Control.Size, read only when the type exposes a Size property. For
        /// example, a 75×23 button gives Width 75 and Height 23, while a non-control gives ERR for
        /// both.
        /// </summary>
        private int GetWidth()
        {
            if (!m_isControl) return ERR;

            try
            {
                if (m_hasSize) return m_control.Size.Width;
            }
            catch
            { }
            return ERR;
        }

        private int GetHeight()
        {
            if (!m_isControl) return ERR;
            try
            {
                if (m_hasSize) return m_control.Size.Height;
            }
            catch
            { }
            return ERR;
        }

        /// <summary>
        /// Top and Left come from Control.Location. For example, a control at (12, 30) yields Left
        /// 12 and Top 30.
        /// </summary>
        private int GetTop()
        {
            if (!m_isControl) return ERR;
            try
            {
                if (m_hasLocation) return m_control.Location.Y;
            }
            catch
            { }
            return ERR;
        }

        private int GetLeft()
        {
            if (!m_isControl) return ERR;
            try
            {
                if (m_hasLocation) return m_control.Location.X;
            }
            catch
            { }
            return ERR;
        }

        /// <summary>
        /// Falls back to -1 rather than ERR, so callers must test the two sentinels separately.
        /// </summary>
        private int GetTabIndex()
        {
            if (!m_isControl) return -1;
            try
            {
                if (m_hasTabIndex) return m_control.TabIndex;
            }
            catch
            {

            }
            return -1;
        }

        /// <summary>
        /// Returns an empty string for non-controls and for controls whose Parent is null.
        /// </summary>
        private string GetParentName()
        {
            if (!m_isControl) return "";
            if (Object.ReferenceEquals(null, m_control.Parent)) return "";
            return m_control.Parent.Name;
        }

        /// <summary>
        /// Works from the component's type through TypeDescriptor, so unlike the private getters it
        /// also answers for non-controls. Find matches the name case-sensitively and returns null
        /// when no such property exists. The resulting NullReferenceException is caught, so a
        /// missing property yields false, the same as one marked not browsable.
        /// </summary>
        public bool HasThisPropertyAndBrowsable(string sPropertyName)
        {
            try
            {

                Type type = m_component.GetType();
                PropertyDescriptor pd = TypeDescriptor.GetProperties(type).Find(sPropertyName, false);
                if (pd.IsBrowsable) return true;
                return false;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true for a control whose type exposes none of TabIndex, Location and Size, or
        /// that exposes Name. Returns false for non-controls and in every other case.
        /// </summary>
        private bool TestAllProperties()
        {
            if (!m_isControl) return false;

            if (!m_hasTabIndex && !m_hasLocation && !m_hasSize) return true;
            if (ControlHasProperty("Name")) return true;
           
            return false;
        }

        /// <summary>
        /// Returns an empty string unless the control exposes Text; an exception while reading it
        /// also gives an empty string.
        /// </summary>
        private string GetTextPropertyValue()
        {
           if (!m_isControl) return "";

            try
            {
                if (m_hastext)
                {
                    return m_control.Text;
                }
            }
            catch
            {
                
            }
            return "";
        }

        /// <summary>
        /// Takes the name from the component's designer site.
        /// </summary>
        private string GetComponentName()
        {
            return m_component.Site.Name;
        }

        /// <summary>
        /// Checks only that a UseMnemonic property exists, not its current value.
        /// </summary>
        private bool HasMnemonic()
        {
            if (!m_isControl) return false;
            try
            {
                PropertyInfo _pInfo = m_type.GetProperty("UseMnemonic");
                return !Object.ReferenceEquals(null, _pInfo);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Excludes Form and UserControl by comparing the exact full type name without regard to
        /// case. A type deriving from either has a different full name and is treated as a control.
        /// A component that is not a Control at all gives false.
        /// </summary>
        private bool IsControl()
        {
            if (!Object.ReferenceEquals(null, m_control))
            {
                Type _type;
                _type = m_control.GetType();
                if (_type.FullName.ToLower().Equals("system.windows.forms.form")) return false;
                if (_type.FullName.ToLower().Equals("system.windows.forms.usercontrol")) return false;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Matches the exact full name, so a class derived from Button is not counted as a button.
        /// </summary>
        private bool IsButton()
        {
            if (!m_isControl) return false;
            return m_type.FullName.ToLower().Equals("system.windows.forms.button");
        }

        public IComponent Component
        {
            get
            {
                return m_component;
            }
        }

        public bool GetIsControl
        {
            get
            {
                return m_isControl;
            }
        }

        public bool GetIsButton
        {
            get
            {
                return m_isButton;
            }
        }

        public bool GetHasMnemonic
        {
            get
            {
                return m_hasMnemonic;
            }
        }

        public string ComponentName
        {
            get
            {
                return m_componentName;
            }
        }

        /// <summary>
        /// Snapshot taken in the constructor; later changes to the control's Text are not seen
        /// here.
        /// </summary>
        public string Text
        {
            get
            {
                return m_text;
            }
        }

        public bool HasAllProperties
        {
            get
            {
                return m_hasAllProperties;
            }
        }

        public string ParentName
        {
            get
            {
                return m_parentName;
            }
        }

        public int TabIndex
        {
            get
            {
                return m_tabIndex;
            }
        }

        public int Left
        {
            get
            {
                return m_left;
            }
        }

        public int Top
        {
            get
            {
                return m_top;
            }
        }

        public bool HasTabIndex
        {
            get
            {
                return m_hasTabIndex;
            }
        }

        public bool HasLocation
        {
            get
            {
                return m_hasLocation;
            }
        }

        public int Height
        {
            get
            {
                return m_height;
            }
        }

        public int Width
        {
            get
            {
                return m_width;
            }
        }

        public bool HasSize
        {
            get
            {
                return m_hasSize;
            }
        }

        public bool AutoSize
        {
            get
            {
                return m_autosize;
            }
        }

        public Font Font
        {
            get
            {
                return m_font;
            }
        }

        public bool HasTextProperty
        {
            get
            {
                return m_hastext;
            }
        }

    }
}
