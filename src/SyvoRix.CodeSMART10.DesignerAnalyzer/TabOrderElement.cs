/*
 * Mutable holder for one control's name, parent name, tab index, position and cost, used by
 * RuleTabOrder in both its recorded order and its working order.
 */
using System;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    class TabOrderElement
    {
        private String m_name = "";
        /// <summary>
        /// -1 means no tab index, the same value AddException stores when a control has none.
        /// </summary>
        private int m_tabIndex = -1;
        private float m_cost = 0.0f;
        private int m_left = 0;
        private int m_top = 0;
        private String m_parent = "";

        /// <summary>
        /// Sets the same defaults as the field initialisers: empty names, TabIndex -1, zero cost
        /// and position.
        /// </summary>
        public TabOrderElement()
        {
            m_name = "";
            m_tabIndex = -1;
            m_cost = 0.0f;
            m_left = 0;
            m_top = 0;
            m_parent = "";
        }

        public String ParentName
        { 
            get { return m_parent; }
            set { m_parent = value; }
        }

        public int Left
        {
            get { return m_left; }
            set { m_left = value; }
        }

        /// <summary>
        /// In the working copy, Process overwrites this with the row's snapped Top.
        /// </summary>
        public int Top
        {
            get { return m_top; }
            set { m_top = value; }
        }

        public float Cost
        {
            get { return m_cost; }
            set { m_cost = value; }
        }

        public int TabIndex
        {
            get { return m_tabIndex; }
            set { m_tabIndex = value; }
        }

        public String Name
        {
            get { return m_name; }
            set { m_name = value; }
        }
    }
}
