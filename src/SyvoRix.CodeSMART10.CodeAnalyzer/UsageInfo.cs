/*
 * Records one reference to a name at a node of the parsed code held by Grammar, together with the
 * code element that contains it, and exposes it as an IElement. The name is read from the node at
 * construction, and positions are computed lazily, with -1 meaning not yet known. Node lines are
 * relative to the parent element, so absolute lines are the parent's start line plus the node line
 * minus one. Kind, QualifiedString, IsEventRaised and IsUsed are plain fields set by callers,
 * while IsDelegate is evaluated once per instance for C# or VB.
 */
using EnvDTE;
using EnvDTE80;
using VSLangProj;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    // ==================================================================================================
    internal class UsageInfo : IElement
    {
        /// <summary>
        /// Index of the node in Grammar; every name and position lookup goes through it.
        /// </summary>
        private int m_iNodeIndex;
        private CodeElement m_ceParent;
        private DeadCodeKind m_kind;
        private string m_sName;
        private string m_sSignature;
        private int m_iLine;
        private int m_iCol;
        private int m_iEndLine;
        private int m_iEndCol;
        private bool m_isUsed;
        private string m_sQualifiedString;
        private bool m_isEventRaised;
        private bool m_isDelegate;
        /// <summary>
        /// Guards the one-time IsDelegate evaluation and starts false.
        /// </summary>
        private bool m_isDelegateChecked;

        // ----------------------------------------------------------------------------------------------
        public UsageInfo(CodeElement ceParent, int iNodeIndex)
        {
            m_iNodeIndex = iNodeIndex;
            m_ceParent = ceParent;
            m_isUsed = false;
            m_sSignature = null;
            // Starts as an empty string rather than null.
            m_sQualifiedString = "";
            m_isEventRaised = false;

            // Reads the name immediately, so Grammar must already hold this node when the object
            // is constructed.
            GetGrammarNodeData();
        }

        // ----------------------------------------------------------------------------------------------
        private void GetGrammarNodeData()
        {
            m_sName = Grammar.GetValue(m_iNodeIndex);
            // -1 marks positions not yet computed; each getter fills in its own value on first
            // read.
            m_iLine = -1;
            m_iCol = -1;
            m_iEndLine = -1;
            m_iEndCol = -1;
            // Kind stays None until a caller assigns one.
            m_kind = DeadCodeKind.None;
        }

		// ----------------------------------------------------------------------------------------------
        public int NodeIndex
        {
            get
            {
                return m_iNodeIndex;
            }
        }
		
		// ----------------------------------------------------------------------------------------------
        public string QualifiedString
        {
            get { return m_sQualifiedString; }
            set { m_sQualifiedString = value; }
        }

        // ----------------------------------------------------------------------------------------------
        public bool IsDelegate
        {
            get
            {
                // The result is cached after the first read, including false; a language other
                // than C# or VB leaves it false.
                if (!m_isDelegateChecked)
                {
                    if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                    {
                        m_isDelegate = CouldBeCSharpEventImplementor();
                    }
                    else
                    {
                        if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                        {
                            // In VB the node counts as a delegate when it lies under a
                            // DelegateExpression node.
                            m_isDelegate = Grammar.IsChildOf(m_iNodeIndex, VB_SymbolID.DelegateExpression);
                        }
                    }
                    m_isDelegateChecked = true;
                }
                return m_isDelegate;
            }
        }

        // ----------------------------------------------------------------------------------------------
		private bool CouldBeCSharpEventImplementor()
		{
			// True when the grandparent node's value is the same string as this node's name.
			return ((Grammar.GetValue(Grammar.GetGrandParent(m_iNodeIndex))) == m_sName);
		}

        // ----------------------------------------------------------------------------------------------
        public bool IsEventRaised
        {
            get { return m_isEventRaised; }
            set { m_isEventRaised = value; }
        }

        // ----------------------------------------------------------------------------------------------
        public DeadCodeKind Kind
        {
            get { return m_kind; }
            set { m_kind = value; }
        }

		// ----------------------------------------------------------------------------------------------
        public CodeElement CodElement
        {
            get
            {
                return m_ceParent;
            }
        }

		// ----------------------------------------------------------------------------------------------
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

		// ----------------------------------------------------------------------------------------------
        public string Name
        {
            get
            {
                return m_sName;
            }
        }

		// ----------------------------------------------------------------------------------------------
        public int Line
        {
            get
            {
                if (m_iLine == -1)
                {
                    m_iLine = m_ceParent.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
                }
                return m_iLine;
            }
        }

		// ----------------------------------------------------------------------------------------------
        public int Col
        {
            get
            {
                if (m_iCol == -1)
                {
                    // The column is taken from the node unchanged and is not offset by the
                    // parent's position.
                    m_iCol = Grammar.GetCol(m_iNodeIndex);
                }
                return m_iCol;
            }
        }

		// ----------------------------------------------------------------------------------------------
        public int EndLine
        {
            get
            {
                if (m_iEndLine == -1)
                {
                    // Uses the same relative-to-absolute formula as Line, applied to the node's
                    // end line.
                    m_iEndLine = m_ceParent.StartPoint.Line + Grammar.GetEndLine(m_iNodeIndex) - 1;
                }
                return m_iEndLine;
            }
            set
            {
                // Assigning -1 makes the next read recompute the value from the node.
                m_iEndLine = value;
            }
        }

		// ----------------------------------------------------------------------------------------------
        public int EndCol
        {
            get
            {
                if (m_iEndCol == -1)
                {
					// Unless set explicitly, the end column is the start column plus the name
					// length: column 8 with "Foo" gives 11.
					m_iEndCol = this.Col + m_sName.Length;
                }
                return m_iEndCol;
            }
            set
            {
                // Assigning -1 makes the next read recompute it from Col and the name.
                m_iEndCol = value;
            }
        }

		// ----------------------------------------------------------------------------------------------
        public bool IsUsed
        {
            get
            {
                return m_isUsed;
            }
            set
            {
                m_isUsed = value;
            }
        }
    }
}
