/*
 * Records one finding about an element as a fixed snapshot. The constructors copy category, kind,
 * code element, name, line and column from an IElement, and reading Line and Col there can trigger
 * that element's lazy position lookup. The three constructors differ only in whether Kind comes
 * from the element or the caller, and whether AdditionalInfo is supplied. All properties remain
 * writable afterwards.
 */
using System;
using EnvDTE;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class Problem : IProblem
    {
        CategoryKind m_category;
        EnvDTE.CodeElement m_codElement;
        string m_name;
        int m_kind;
        int m_line;
        int m_col;
        bool m_canReport;
        string m_additionalInfo;

        public Problem(IElement element, CategoryKind category)
        {
            this.m_category = category;
            // Stores the element's DeadCodeKind as its integer value. The other constructors let
            // the caller pass a kind code directly.
            this.m_kind = Convert.ToInt32(element.Kind);
            this.m_codElement = element.CodElement;
            this.m_name = element.Name;
            this.m_line = element.Line;
            this.m_col = element.Col;

            // A dead-code finding is reportable only while its element is unused, so a used
            // MemberInfo gives false; every other category is always reportable. The flag is fixed
            // here, so later changes to the element's IsUsed do not affect it.
            this.m_canReport = (category == CategoryKind.DeadCode) ? !element.IsUsed : true;
            this.m_additionalInfo = string.Empty;
        }

        public Problem(IElement element, CategoryKind category, int kind)
        {
            this.m_category = category;
            this.m_kind = kind;
            this.m_codElement = element.CodElement;
            this.m_name = element.Name;
            this.m_line = element.Line;
            this.m_col = element.Col;

            this.m_canReport = (category == CategoryKind.DeadCode) ? !element.IsUsed : true;
            this.m_additionalInfo = string.Empty;
        }
        public Problem(IElement element, CategoryKind category, int kind, string info)
        {
            this.m_category = category;
            this.m_kind = kind;
            this.m_codElement = element.CodElement;
            this.m_name = element.Name;
            this.m_line = element.Line;
            this.m_col = element.Col;

            this.m_canReport = (category == CategoryKind.DeadCode) ? !element.IsUsed : true;
            // Info is stored as passed, so it can be null here, whereas the other constructors use
            // an empty string.
            this.m_additionalInfo = info;
        }


        public CategoryKind Category
        {
            get { return this.m_category; }
            set { this.m_category = value; }
        }

        public int Kind
        {
            get { return this.m_kind; }
            set { this.m_kind = value; }
        }

        public EnvDTE.CodeElement CodElement
        {
            get { return this.m_codElement; }
            set { this.m_codElement = value; }
        }

        public string Name
        {
            get { return this.m_name; }
            set { this.m_name = value; }
        }

        public int Line
        {
            get { return this.m_line; }
            set { this.m_line = value; }
        }

        public int Col
        {
            get { return this.m_col; }
            set { this.m_col = value; }
        }

        public bool CanBeReported
        {
            get { return this.m_canReport; }
            set { this.m_canReport = value; }
        }

        public string AdditionalInfo
        {
            get { return this.m_additionalInfo; }
            set { this.m_additionalInfo = value; }
        }
    }
}
