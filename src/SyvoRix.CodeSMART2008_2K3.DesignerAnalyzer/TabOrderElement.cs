/*
 * Holds one control's name, parent name, tab index, position and cost as a mutable record. The
 * tab-order rule fills these records both for the designer's existing order and for the order it
 * computes from the layout.
 */
namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Constituents element of designer consisting of a pair Name-TabIndex
	/// </summary>

	internal class TabOrderElement
	{
		string m_name = "";
		/// <summary>
		/// A value of -1 means no tab index has been assigned; the tab-order rule also stores -1
		/// for exception controls that lack one.
		/// </summary>
		int m_tabIndex = -1;
		float m_cost = 0;
		int m_left = 0;
		int m_top = 0;
		string m_parent = "";

		public TabOrderElement()
		{
			m_name = "";
			m_tabIndex = -1;
			m_cost = 0;
			m_left = 0;
			m_top = 0;
			m_parent = "";
		}

		public string ParentName
		{
			get
			{
				return m_parent;
			}
			set
			{
				m_parent = value;
			}
		}

		public int Left
		{
			get
			{
				return m_left;
			}
			set
			{
				m_left = value;
			}
		}

		public int Top
		{
			get
			{
				return m_top;
			}
			set
			{
				m_top = value;
			}
		}

		public float Cost
		{
			get
			{
				return m_cost;
			}
			set
			{
				m_cost = value;
			}
		}

		public int TabIndex
		{
			get
			{
				return m_tabIndex;
			}
			set
			{
				m_tabIndex = value;
			}
		}

		public string Name
		{
			get
			{
				return m_name;
			}
			set
			{
				m_name = value;
			}
		}
	}
}
