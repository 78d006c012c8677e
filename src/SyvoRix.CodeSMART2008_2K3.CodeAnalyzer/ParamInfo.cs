/*
 * Presents one method parameter as an analysis element. Its name, line and column come from the
 * parameter, while CodElement and Signature refer to the method that owns it, so a problem raised
 * for the parameter points at that method. Kind is fixed to Param and ignores assignments.
 */
using System;
using EnvDTE;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    internal class ParamInfo : IElement
    {
        bool m_isUsed;
        EnvDTE.CodeElement m_method;
        string m_sSignature;
        EnvDTE.CodeElement m_param;
        int m_iCol;

        /// <summary>
        /// Starts unused, with signature and column not yet computed (null and -1).
        /// </summary>
        public ParamInfo(EnvDTE.CodeElement methodX, EnvDTE.CodeElement paramX)
        {
            this.m_method = methodX;
            this.m_param = paramX;
            this.m_isUsed = false;
            this.m_sSignature = null;
            this.m_iCol = -1;
        }


        public bool IsOptional
        {
            get
            {
                // Tests the Optional bit with a mask, so a parameter kind that combines Optional
                // with other flags still counts as optional.
                CodeParameter2 cpX = new CodeParameter2((EnvDTE.CodeParameter) m_param);
                if ((Convert.ToInt32(cpX.ParameterKind) &
                    Convert.ToInt32(vsCMParameterKind.vsCMParameterKindOptional))
                    ==
                    Convert.ToInt32(vsCMParameterKind.vsCMParameterKindOptional))
                {
                    return true;
                }
                return false;
            }
        }

        public DeadCodeKind Kind
        {
            get 
            {
                return DeadCodeKind.Param;
            }
            set
            {
                // do nothing
            }
        }

        public EnvDTE.CodeElement CodElement
        {
            get { return this.m_method; }
        }

        public string Signature
        {
            get
            {
                if (m_sSignature == null)
                {
                    // This is the owning method's signature, not the parameter's, and it is
                    // computed once.
                    m_sSignature = Utils.GetSignature(m_method);
                }
                return m_sSignature;
            }
        }

        public string Name
        {
            get { return this.m_param.Name; }
        }

        /// <summary>
        /// Read from the code model on every access, unlike Col, which is cached.
        /// </summary>
        public int Line
        {
            get { return this.m_param.StartPoint.Line; }
        }

        public int Col
        {
            get
            {
                if (m_iCol == -1)
                {
                    try
                    {
                        // Any exception from the navigate point is swallowed, leaving -1 so the
                        // parameter's plain start column is used instead.
                        m_iCol = m_param.GetStartPoint(vsCMPart.vsCMPartNavigate).LineCharOffset;
                    }
                    catch
                    { }

                    if (m_iCol == -1)
                        m_iCol = this.m_param.StartPoint.LineCharOffset;
                }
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
