/*
 * Describes one occurrence of a name that the parser found inside a code element. It keeps the
 * parser node index and the enclosing element, and reads the name from Grammar at construction.
 * Kind starts as None and is assigned by the caller, while line and column come from the node on
 * first read and are cached. Signature and CodElement refer to the enclosing element, not to the
 * name itself.
 */
using EnvDTE;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class UsageInfo : IElement
    {
        /// <summary>
        /// Index into the Grammar node tree; every Grammar lookup in this class uses it.
        /// </summary>
        int m_iNodeIndex;
        EnvDTE.CodeElement m_ceParent;
        DeadCodeKind m_kind;
        string m_sName;
        string m_sSignature;
        int m_iLine;
        int m_iCol;
        bool m_isUsed;
        string m_sQualifiedString;
        // VB only
        bool m_isEventRaised;
        /// <summary>
        /// IsDelegate's stored answer. m_isDelegateChecked records that the answer has been
        /// computed, because false is also a valid result.
        /// </summary>
        bool m_isDelegate = false;
        bool m_isDelegateChecked = false;

        public UsageInfo(EnvDTE.CodeElement ceParent, int iNodeIndex)
        {
            this.m_iNodeIndex = iNodeIndex;
            this.m_ceParent = ceParent;
            this.m_isUsed = false;
            this.m_sSignature = null;
            this.m_sQualifiedString = "";
            this.m_isEventRaised = false;
            this.GetGrammarNodeData();
        }

        private void GetGrammarNodeData()
        {
            this.m_sName = Grammar.GetValue(this.m_iNodeIndex);
            this.m_iLine = -1;
            this.m_iCol = -1;
            this.m_kind = DeadCodeKind.None;
        }


        public int NodeIndex
        {
            get { return this.m_iNodeIndex; }
        }

        public string QualifiedString
        {
            get { return this.m_sQualifiedString; }
            set { this.m_sQualifiedString = value; }
        }


        /// <summary>
        /// In C#, a node counts as a delegate when CouldBeCSharpEventImplementor matches; in VB,
        /// when the node sits under a DelegateExpression. In any other language the value stays
        /// false, and in every case it is computed only once.
        /// </summary>
        public bool IsDelegate
        {
            get 
            {
                if(!m_isDelegateChecked)
                {
                    if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                    {
                        m_isDelegate = this.CouldBeCSharpEventImplementor();
                    }
                    else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                    {
                        m_isDelegate = Grammar.IsChildOf(m_iNodeIndex, VB_SymbolID.DelegateExpression);
                    }
                
                    m_isDelegateChecked = true;
                }

                return m_isDelegate; 
            }
        }

        private bool CouldBeCSharpEventImplementor()
        {
            // Check for method match
            int iGrandIndex = Grammar.GetGrandParent(m_iNodeIndex);
            // Compares the value of the node two levels up with this node's name.
            if (Grammar.GetValue(iGrandIndex) == m_sName)
            {
                // If the grand parent value matches the current
                // value -we have an event, and this could be a
                // delegate.
                return true;
            }

            return false;
        }

        public bool IsEventRaised
        {
            get { return m_isEventRaised; }
            set { m_isEventRaised = value; }
        }

        public DeadCodeKind Kind
        {
            get { return this.m_kind; }
            set { this.m_kind = value; }
        }

        public EnvDTE.CodeElement CodElement
        {
            get { return this.m_ceParent; }
        }

        public string Signature
        {
            get 
            {
                if (m_sSignature == null)
                {
                    m_sSignature = Utils.GetSignature(m_ceParent);
                }
                return m_sSignature;
            }
        }

        public string Name
        {
            get { return this.m_sName; }
        }

        public int Line
        {
            get 
            {
                if (m_iLine == -1)
                    m_iLine = (this.m_ceParent.StartPoint.Line + Grammar.GetLine(this.m_iNodeIndex)) - 1;
                return m_iLine;
            }
        }

        public int Col
        {
            get 
            {
                // The column is taken from the node unchanged, with no offset, unlike the line.
                if (m_iCol == -1)
                    m_iCol = Grammar.GetCol(this.m_iNodeIndex);
                return m_iCol;
            }
        }

        public bool IsUsed
        {
            get { return m_isUsed; }
            set { m_isUsed = value; }
        }
    }
}
