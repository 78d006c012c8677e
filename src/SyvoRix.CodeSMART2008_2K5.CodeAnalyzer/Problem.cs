/*
 * Holds one finding about a code element: its category, a numeric kind, the element's name, its
 * start and end positions, whether it may be reported, and optional extra text. All three
 * constructors fill the same fields from an IElement. They differ only in where the kind comes
 * from and whether extra text is given. Every field can be changed later through its property.
 */
using System;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    class Problem : IProblem
    {
        private CategoryKind m_category;
        private CodeElement m_codElement;
        private string m_name;
        private int m_kind;
        private int m_line;
        private int m_col;
        private int m_endline;
        private int m_endcol;
        /// <summary>
        /// This starts false only for a dead-code finding whose element is marked as used. Every
        /// other case starts true.
        /// </summary>
        private bool m_canReport;
        private string m_additionalInfo;

        /// <summary>
        /// Takes the kind from the element's own Kind, converted to int. AdditionalInfo starts as
        /// an empty string, not null.
        /// </summary>
        public Problem(IElement element, CategoryKind category)
        {
            m_category = category;
            m_kind = Convert.ToInt32(element.Kind);
            m_codElement = element.CodElement;
            m_name = element.Name;
            m_line = element.Line;
            m_col = element.Col;
            m_endline = element.EndLine;
            m_endcol = element.EndCol;
            // For CategoryKind.DeadCode, an element with IsUsed true gives false, so it is held
            // back. A used element in any other category still gives true.
            m_canReport = (category == CategoryKind.DeadCode) ? (!element.IsUsed) : true;
            m_additionalInfo = string.Empty;
        }

        /// <summary>
        /// Same as the first constructor, except it stores the caller's kind instead of converting
        /// element.Kind.
        /// </summary>
        public Problem(IElement element, CategoryKind category, int kind)
        {
            m_category = category;
            m_kind = kind;
            m_codElement = element.CodElement;
            m_name = element.Name;
            m_line = element.Line;
            m_col = element.Col;
            m_endline = element.EndLine;
            m_endcol = element.EndCol;
            m_canReport = (category == CategoryKind.DeadCode) ? (!element.IsUsed) : true;
            m_additionalInfo = string.Empty;
        }

        /// <summary>
        /// Same as the kind overload, but stores info as AdditionalInfo. A null info is stored as
        /// null.
        /// </summary>
        public Problem(IElement element, CategoryKind category, int kind, string info)
        {
            m_category = category;
            m_kind = kind;
            m_codElement = element.CodElement;
            m_name = element.Name;
            m_line = element.Line;
            m_col = element.Col;
            m_endline = element.EndLine;
            m_endcol = element.EndCol;
            m_canReport = (category == CategoryKind.DeadCode) ? (!element.IsUsed) : true;
            m_additionalInfo = info;
        }


        public CategoryKind Category
        {
            get
            {
                return m_category;
            }
            set
            {
                m_category = value;
            }
        }
        public int Kind
        {

            get
            {
                return m_kind;
            }

            set
            {
                m_kind = value;
            }
        }
        public CodeElement CodElement
        {

            get
            {
                return m_codElement;
            }

            set
            {
                m_codElement = value;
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
        public int Line
        {

            get
            {
                return m_line;
            }

            set
            {
                m_line = value;
            }
        }
        public int Col
        {

            get
            {
                return m_col;
            }

            set
            {
                m_col = value;
            }
        }

        public int EndLine
        {
            get
            {
                return m_endline;
            }
            set
            {
                m_endline = value;
            }
        }
        public int EndCol
        {
            get
            {
                return m_endcol;
            }
            set
            {
                m_endcol = value;
            }
        }

        /// <summary>
        /// Has a setter, so callers can replace the value the constructor computed from the
        /// category and IsUsed.
        /// </summary>
        public bool CanBeReported
        {

            get
            {
                return m_canReport;
            }

            set
            {
                m_canReport = value;
            }
        }

        /// <summary>
        /// This is an empty string unless the info constructor or this setter supplied text.
        /// </summary>
        public string AdditionalInfo
        {

            get
            {
                return m_additionalInfo;
            }

            set
            {
                m_additionalInfo = value;
            }
        }
    }
}
