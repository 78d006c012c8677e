/*
 * Wraps one designer component and computes, once in the constructor, a snapshot of layout and
 * text facts about it, which the public properties then return unchanged. Every helper first calls
 * IsControl and, for a non-control, returns a fixed fallback: false, an empty string, -1 for the
 * tab index, or the ERR sentinel for position and size. Most checks look up a property by name
 * through reflection on the runtime type before reading it from the Control. Later changes to the
 * component are not picked up; only HasThisPropertyAndBrowsable queries the type on each call.
 */
using SyvoRix.CodeSMART2008_2K3.Globals;

using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer

{

	internal  class ControlWrapperRules
	{
		/// <summary>
		/// Equals -2147483647, one above Int32.MinValue, and is used for position and size on
		/// non-controls so it stands apart from real coordinates, which may be negative.
		/// </summary>
		private const int ERR = - System.Int32.MaxValue;

		private IComponent m_component;
		private bool m_isButton;
		private bool m_isControl;
		private bool m_hasMnemonic;
		private System.String m_componentName;
		private System.String m_text;
		private bool m_hastext;
		private bool m_hasAllProperties;
		private System.String m_parentName;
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

		/// <summary>
		/// No helper reads a field set earlier in this sequence; each one goes back to m_component,
		/// so the call order here carries no dependency.
		/// </summary>
		public ControlWrapperRules(IComponent component)
		{
			m_component = component;
			m_isButton = IsButton();
			m_isControl = IsControl();
			m_hasMnemonic = HasMnemonic();
			m_componentName = GetComponentName();
			m_parentName = GetParentName();
			m_text = GetTextPropertyValue();
			m_hastext = GetHasTextProperty();
			m_hasAllProperties = TestAllProperties();
			m_tabIndex = GetTabIndex();
			m_left = GetLeft();
			m_top = GetTop();
			m_height = GetHeight();
			m_width = GetWidth();
			m_hasTabIndex = GetHasTabIndex();
			m_hasLocation = GetHasLocation();
			m_hasSize = GetHasSize();
			m_autosize = GetAutoSize();
			m_font = GetFont();
			
		}


		/// <summary>
		/// Type.GetProperty finds an inherited public property too, so the result is true whenever
		/// the runtime type exposes a public property named Text.
		/// </summary>
		private bool GetHasTextProperty()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo textinfo = objectType.GetProperty("Text");

			if (textinfo != null)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Unlike the other helpers this does not require IsControl, so a Form or a non-control
		/// component with a Font property still yields its font; null means no Font property was
		/// found.
		/// </summary>
		private Font GetFont()

		{
			Type objectType = m_component.GetType();
			PropertyInfo info = objectType.GetProperty("Font");

			if (info != null)
			{
				return (Font) info.GetValue(m_component, null);
			}
			return null;
		}

		private bool GetAutoSize()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo autosizeinfo = objectType.GetProperty("AutoSize");

			if (autosizeinfo != null)
			{
				return (bool) autosizeinfo.GetValue(c, null);
			}
			return false;
		}

		private bool GetHasSize()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo sizeinfo = objectType.GetProperty("Size");

			if (sizeinfo != null)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Reflection only gates the read; the value comes from Control.Size. Example: a 75x23
		/// control gives Width 75 and Height 23, and a non-control gives ERR for both.
		/// </summary>
		private int GetWidth()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return ERR;
			}

			Type objectType = c.GetType();
			PropertyInfo sizeinfo = objectType.GetProperty("Size");

			if (sizeinfo != null)
			{
				return c.Size.Width;
			}
			return ERR;
		}

		private int GetHeight()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return ERR;
			}

			Type objectType = c.GetType();
			PropertyInfo sizeinfo = objectType.GetProperty("Size");

			if (sizeinfo != null)
			{
				return c.Size.Height;
			}
			return ERR;
		}

		private bool GetHasLocation()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo locationinfo = objectType.GetProperty("Location");

			if (locationinfo != null)
			{
				return true;
			}
			return false;
		}

		private bool GetHasTabIndex()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo tabinfo = objectType.GetProperty("TabIndex");

			if (tabinfo != null)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Control.Location is relative to the parent's client area, so a control at (12, 40) gives
		/// Left 12 and Top 40.
		/// </summary>
		private int GetTop()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return ERR;
			}

			Type objectType = c.GetType();
			PropertyInfo locationinfo = objectType.GetProperty("Location");

			if (locationinfo != null)
			{
				return c.Location.Y;
			}
			return ERR;
		}

		private int GetLeft()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return ERR;
			}

			Type objectType = c.GetType();
			PropertyInfo locationinfo = objectType.GetProperty("Location");

			if (locationinfo != null)
			{
				return c.Location.X;
			}
			return ERR;
		}

		/// <summary>
		/// -1 cannot clash with a real value, since Control.TabIndex does not accept negative
		/// numbers.
		/// </summary>
		private int GetTabIndex()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return - 1;
			}

			Type objectType = c.GetType();
			PropertyInfo tabinfo = objectType.GetProperty("TabIndex");

			if (tabinfo != null)
			{
				return c.TabIndex;
			}
			return - 1;
		}

		/// <summary>
		/// An empty result covers a non-control, a control with no parent and a parent whose Name
		/// is empty, so these cases look the same to callers.
		/// </summary>
		private System.String GetParentName()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return "";
			}

			if (c.Parent == null)
			{
				return "";
			}
			else
			{
				return c.Parent.Name;
			}
		}

		/// <summary>
		/// Descriptors come from the type, not the instance. Find is case-sensitive; on no match it
		/// returns null, IsBrowsable then throws, and the catch turns that, like any other
		/// exception, into false. Example: "Text" on a Button gives true, "text" gives false.
		/// </summary>
		public bool HasThisPropertyAndBrowsable(System.String sPropertyName)
		{
			try
			{
				Type objectType = m_component.GetType();

				PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(objectType);

				PropertyDescriptor pd = properties.Find(sPropertyName, false);
				if (pd.IsBrowsable)
				{
					return true;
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

		/// <summary>
		/// True only when all four of Name, TabIndex, Location and Size are found; a single missing
		/// one makes the result false.
		/// </summary>
		private bool TestAllProperties()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}

			Type objectType = c.GetType();
			PropertyInfo nameinfo = objectType.GetProperty("Name");
			PropertyInfo tabinfo = objectType.GetProperty("TabIndex");
			PropertyInfo locationinfo = objectType.GetProperty("Location");
			PropertyInfo sizeinfo = objectType.GetProperty("Size");

			if ((!(nameinfo == null)) && (!(locationinfo == null)) && (!(tabinfo == null)) && (!(sizeinfo == null)))
			{
				return true;
			}
			return false;
		}

		private System.String GetTextPropertyValue()

		{
			Control c = null;

			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return "";
			}

			Type objectType = c.GetType();
			PropertyInfo textinfo = objectType.GetProperty("Text");

			if (textinfo != null)
			{
				return c.Text;
			}
			return "";
		}

		private System.String GetComponentName()
		{
			// The component must be sited: with a null Site this throws NullReferenceException,
			// and the constructor fails.
			return m_component.Site.Name;
		}

		/// <summary>
		/// Only the existence of UseMnemonic is checked, not its value, so a control with
		/// UseMnemonic set to false still counts.
		/// </summary>
		private bool HasMnemonic()
		{
			Control c = null;
			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}
			Type objectType = c.GetType();
			PropertyInfo mnemonicInfo = objectType.GetProperty("UseMnemonic");
			if (mnemonicInfo != null)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Form and UserControl are excluded by a case-insensitive match on the exact full type
		/// name; a class derived from Form has its own full name and so counts as a control.
		/// </summary>
		private bool IsControl()
		{
			Control c = m_component as Control;
			if (c != null)
			{
                Type objectType = c.GetType();

				if ((objectType.FullName.ToLower().Equals("system.windows.forms.form")) || (objectType.FullName.ToLower().Equals("system.windows.forms.usercontrol")))
				{
					return false;
				}

				return true;
			}

			return false;
		}

		/// <summary>
		/// Only the exact System.Windows.Forms.Button type matches; a subclass of Button has a
		/// different full name and gives false.
		/// </summary>
		private bool IsButton()
		{
			Control c = null;
			if (IsControl())
			{
				c = (Control) m_component;
			}
			else
			{
				return false;
			}
			Type objectType = c.GetType();
			if (objectType.FullName.ToLower().Equals("system.windows.forms.button"))
			{
				return true;
			}
			return false;
		}

		public System.ComponentModel.IComponent Component
		{
			get
			{
				return m_component;
			}
		}

		/// <summary>
		/// Despite the Get prefix, these return values cached by the constructor and recompute
		/// nothing.
		/// </summary>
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

		public System.String ComponentName
		{
			get
			{
				return m_componentName;
			}
		}

		public System.String Text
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

		public System.String ParentName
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

		/// <summary>
		/// Holds ERR when the component is not a control or lacks Location; check GetIsControl or
		/// HasLocation first, and likewise HasSize before using Width or Height.
		/// </summary>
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
