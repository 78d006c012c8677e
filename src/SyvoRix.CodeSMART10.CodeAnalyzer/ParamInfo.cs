/*
 * Wraps one method parameter from the Visual Studio code model as an IElement, so it can be
 * tracked with a usage flag like other element kinds. The owning method supplies CodElement and
 * Signature, while the name and position come from the parameter element itself. Signature and
 * column are worked out on first read and then cached, with null and -1 as the not-yet-computed
 * markers, so only the first access queries the code model.
 */
using System;
using EnvDTE;
using EnvDTE80;
using VSLangProj;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    // ==================================================================================================
    internal class ParamInfo : IElement
    {
        /// <summary>
        /// Starts false and changes only through the IsUsed setter.
        /// </summary>
        private bool m_isUsed;
        private CodeElement m_method;
        private string m_sSignature;
        private CodeElement m_param;
        /// <summary>
        /// -1 means the column has not been resolved yet; see Col.
        /// </summary>
        private int m_iCol;

        // ----------------------------------------------------------------------------------------------
        public ParamInfo(CodeElement methodX, CodeElement paramX)
        {
            m_method = methodX;
            m_param = paramX;
            m_isUsed = false;
            m_sSignature = null;
            m_iCol = -1;
        }

        public bool IsOptional
        {
            get
            {
                // Only the optional bit of ParameterKind is tested, so a parameter that combines
                // optional with other kind flags still counts as optional.
                if ( (Convert.ToInt32((m_param as CodeParameter2).ParameterKind) &
                     Convert.ToInt32(vsCMParameterKind.vsCMParameterKindOptional)) ==
                     Convert.ToInt32(vsCMParameterKind.vsCMParameterKindOptional) )
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        public DeadCodeKind Kind
        {
            get
            {
                // The kind is fixed, and the setter ignores any assigned value.
                return DeadCodeKind.Param;
            }
            set
            {
                // Do nothing
            }
        }

        public CodeElement CodElement
        {
            get
            {
                // Returns the owning method rather than the parameter element; Signature is built
                // from this same method.
                return m_method;
            }
        }

        public string Signature
        {
            get
            {
                if (m_sSignature == null)
                {
                    // Computed once from the method, so every parameter of the same method gets
                    // the same signature string.
                    m_sSignature = Utils.GetSignature(m_method);
                }
                return m_sSignature;
            }
        }

        public string Name
        {
            get
            {
                return m_param.Name;
            }
        }

        public int Line
        {
            get
            {
                return m_param.StartPoint.Line;
            }
        }

        public int EndLine
        {
            get
            {
                // A parameter is treated as one line: the end line is the start line, and the
                // setter discards its value.
                return m_param.StartPoint.Line;
            }
            set
            {
            }
        }

        public int Col
        {
            get
            {
                if (m_iCol == -1)
                {
                    try
                    {
                        // C# uses the navigate point and VB the name point; any other language
                        // leaves m_iCol at -1 here.
                        if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                        {
                            m_iCol = m_param.GetStartPoint(vsCMPart.vsCMPartNavigate).LineCharOffset;
                        }
                        else if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageVB)
                        {
							m_iCol = m_param.GetStartPoint(vsCMPart.vsCMPartName).LineCharOffset;
                        }
                    }
                    catch
                    {
                    }

                    // Falls back to the element's plain start offset when the language-specific
                    // lookup threw or did not apply.
                    if (m_iCol == -1)
                    {
                        m_iCol = m_param.StartPoint.LineCharOffset;
                    }
                }
                return m_iCol;
            }
        }

        public int EndCol
        {
            get
            {
				// End column is the start column plus the name length: a name "count" starting at
				// column 10 gives 15.
				return this.Col + m_param.Name.Length;
            }
            set
            {
            }
        }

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
