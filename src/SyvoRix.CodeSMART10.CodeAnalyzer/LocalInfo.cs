using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
	/// <summary>
	/// This class is the opaque object representing an method local variable.
	/// </summary>
	internal class LocalInfo : IElement
	{
		/// <summary>
		/// Node Index
		/// </summary>
		int m_iNodeIndex;

		/// <summary>
		/// Code element for the parent
		/// </summary>
		EnvDTE.CodeElement m_ceMethod;

		/// <summary>
		/// Used flag.
		/// </summary>
		bool m_isUsed;

		/// <summary>
		/// Kind of element.
		/// </summary>
		DeadCodeKind m_kind;

		/// <summary>
		/// Name of this instance
		/// </summary>
		string m_sName;

		/// <summary>
		/// Unique signature.
		/// </summary>
		string m_sSignature;

		/// <summary>
		/// Line number
		/// </summary>
		int m_iLine;

		/// <summary>
		/// Column number
		/// </summary>
		int m_iCol;

		/// <summary>
		/// End Line number
		/// </summary>
		int m_iEndLine;

		/// <summary>
		/// End Column number
		/// </summary>
		int m_iEndCol;

		/// <summary>
		/// Initialization request flag.
		/// </summary>
		bool m_bInitRequested = false;

		/// <summary>
		/// Is this a string declaration (with initialization?)
		/// </summary>
		bool m_isStringDecl = false;

		/// <summary>
		/// Initialization expression.
		/// </summary>
		string m_sInitExpr = null;

		/// <summary>
		/// Block start line number.
		/// </summary>
		int m_blockStartLine;

		/// <summary>
		/// Block end line number.
		/// </summary>
		int m_blockEndLine;

		/// <summary>
		/// Initializes a new instance of the <see cref="LocalInfo"/> class.
		/// </summary>
		/// <param name="ceMethod">The Parent element. Method</param>
		/// <param name="NodeIndex">Index.</param>
		public LocalInfo(EnvDTE.CodeElement ceMethod, int NodeIndex)
		{
			// Initialize the members
			this.m_iNodeIndex = NodeIndex;
			m_ceMethod = ceMethod;
			m_sSignature = null;
			m_isUsed = false;
			m_sInitExpr = null;

			// get the data from the Grammar node
			GetGrammarNodeData();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="LocalInfo"/> class.
		/// </summary>
		/// <param name="ceMethod">The Parent element. Method</param>
		/// <param name="iNodeIndex">Node index.</param>
		/// <param name="kindNoVarNorConst">Kind of local.</param>
		public LocalInfo(EnvDTE.CodeElement ceMethod, int iNodeIndex, DeadCodeKind kindNoVarNorConst)
		{
			m_ceMethod = ceMethod;
			m_iNodeIndex = iNodeIndex;

			// This constructor sets the kind from the caller and never computes block lines, so
			// BlockStartLine and BlockEndLine stay 0.
			m_sName = Grammar.GetValue(m_iNodeIndex);

			m_kind = kindNoVarNorConst;

			// get the position values
			m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
			m_iCol = Grammar.GetCol(m_iNodeIndex);

			int iTmpNode = m_iNodeIndex;

			// children exist, so use the last child
			if (Grammar.GetNumChildren(iTmpNode) > 0)
			{
				// GetChild is passed the child count as the index, so children are indexed from 1
				// and this takes the last child, whose end closes the span.
				iTmpNode = Grammar.GetChild(m_iNodeIndex, Grammar.GetNumChildren(m_iNodeIndex));
			}

			// get the position values
			m_iEndLine = m_ceMethod.StartPoint.Line + Grammar.GetEndLine(iTmpNode) - 1;
			m_iEndCol = Grammar.GetEndCol(iTmpNode);
		}


		/// <summary>
		/// Initializes a new instance of the <see cref="LocalInfo"/> class.
		/// </summary>
		/// <param name="ceX">The param.</param>
		public LocalInfo(EnvDTE.CodeElement ceX)
		{
			m_ceMethod = ceX;
			m_sName = ceX.Name;

			// get start point for parameters
			EnvDTE.TextPoint point = null;

			try
			{
				// C# enums and structs use the navigate point and other elements the name point;
				// if either call throws, the element's start point is used.
				if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp &&
					(ceX.Kind == EnvDTE.vsCMElement.vsCMElementEnum ||
					ceX.Kind == EnvDTE.vsCMElement.vsCMElementStruct))
				{
					point = m_ceMethod.GetStartPoint(EnvDTE.vsCMPart.vsCMPartNavigate);
				}
				else
				{
					point = m_ceMethod.GetStartPoint(EnvDTE.vsCMPart.vsCMPartName);
				}
			}
			catch
			{
				point = m_ceMethod.StartPoint;
			}

			// This constructor never sets the end position, so EndLine and EndCol stay 0 unless a
			// caller sets them.
			m_iLine = point.Line;
			m_iCol = point.LineCharOffset;
		}

		/// <summary>
		/// Gets the grammar node data.
		/// </summary>
		private void GetGrammarNodeData()
		{
			m_sName = Grammar.GetValue(m_iNodeIndex);

			// get the position values
			m_iLine = m_ceMethod.StartPoint.Line + Grammar.GetLine(m_iNodeIndex) - 1;
			m_iCol = Grammar.GetCol(m_iNodeIndex);

			int iTmpNode = m_iNodeIndex;

			// children exist, so use the last child
			if (Grammar.GetNumChildren(iTmpNode) > 0)
			{
				iTmpNode = Grammar.GetChild(m_iNodeIndex, Grammar.GetNumChildren(m_iNodeIndex));
			}

			// get the position values
			m_iEndLine = m_ceMethod.StartPoint.Line + Grammar.GetEndLine(iTmpNode) - 1;
			m_iEndCol = Grammar.GetEndCol(iTmpNode);

			// get the top and bottom block lines
			GetBlockLines();

			// find and set element kind
			m_kind = GetElementKind();
		}

		/// <summary>
		/// Gets the block lines.
		/// </summary>
		private void GetBlockLines()
		{
			// parent is the: example: 
			//		IfThenStatement
			int iParent = Grammar.GetParent(m_iNodeIndex);

			// test to see if there is parent with a code block of this variable
			// such as an if statement. The declaration can be in a block like the
			// if statement, so anywhere outside of that block is out of scope.
			//
			// variable block scopes
			// 
			int iEditNestingParent = 0;
			// The loop climbs from the parent until it reaches node 0, the root sentinel, or the
			// first enclosing VB block statement.
			while (iParent != 0)
			{
				int iSymbolID = Grammar.GetNodeSymbolID(iParent);

				if (iSymbolID == VB_SymbolID.IfThenStatement ||
					iSymbolID == VB_SymbolID.ElseIfStatement ||
					iSymbolID == VB_SymbolID.ElseStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				if (iSymbolID == VB_SymbolID.DoWhileLoopStatement ||
					iSymbolID == VB_SymbolID.DoUntilLoopStatement ||
					iSymbolID == VB_SymbolID.DoLoopWhileUntilStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				if (iSymbolID == VB_SymbolID.ForStatement ||
					iSymbolID == VB_SymbolID.ForEachStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				if (iSymbolID == VB_SymbolID.CaseStatement ||
					iSymbolID == VB_SymbolID.CaseElseStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				if (iSymbolID == VB_SymbolID.TryStatement ||
					iSymbolID == VB_SymbolID.CatchStatement ||
					iSymbolID == VB_SymbolID.FinallyStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				if (iSymbolID == VB_SymbolID.WithStatement ||
					iSymbolID == VB_SymbolID.SyncLockStatement ||
					iSymbolID == VB_SymbolID.WhileStatement ||
					iSymbolID == VB_SymbolID.UsingStatement)
				{
					iEditNestingParent = iParent;
					break;
				}

				// Every match above breaks out of the loop, so this test is never true inside the
				// loop.
				if (iEditNestingParent != 0)
					break;

				iParent = Grammar.GetParent(iParent);
			}

			// without an enclosing block, the whole method is the scope
			if (iParent == 0 || iEditNestingParent == 0)
			{
				// Without an enclosing block the scope spans the whole method. The 100000 upper
				// bound stands for no limit and becomes method start + 99999 below.
				m_blockStartLine = 1;
				m_blockEndLine = 100000;
			}
			else
			{
				m_blockStartLine = Grammar.GetLine(iEditNestingParent);
				m_blockEndLine = Grammar.GetEndLine(iEditNestingParent);
			}

			// These convert grammar lines to document lines in the same way as the node position.
			m_blockStartLine = m_ceMethod.StartPoint.Line + m_blockStartLine - 1;
			m_blockEndLine = m_ceMethod.StartPoint.Line + m_blockEndLine - 1;
		}

		/// <summary>
		/// Gets the element kind.
		/// </summary>
		/// <returns></returns>
		private DeadCodeKind GetElementKind()
		{
			// GetDirectParent returns 0 when no LocalDeclarator parent exists, and the node then
			// has kind None.
			int iParent = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.LocalDeclarator);
			if (iParent == 0)
			{
				return DeadCodeKind.None;
			}

			// A case-insensitive 'const' just before the declarator marks a local constant;
			// anything else is a variable.
			if (string.Compare(Grammar.GetValue(Grammar.GetPrevSibling(iParent)), "const", true) == 0)
			{
				return DeadCodeKind.LocalConst;
			}
			
			return DeadCodeKind.LocalVar;
		}

		/// <summary>
		/// Gets the node index.
		/// </summary>
		/// <value></value>
		public int NodeIndex
		{
			get { return m_iNodeIndex; }
		}

		/// <summary>
		/// Gets the block start line.
		/// </summary>
		/// <value></value>
		public int BlockStartLine
		{
			get { return m_blockStartLine; }
		}

		/// <summary>
		/// Gets the block end line.
		/// </summary>
		/// <value></value>
		public int BlockEndLine
		{
			get { return m_blockEndLine; }
		}

		/// <summary>
		/// Gets an initial value expression, if any. Null if no initial value. This
		/// is a string expression, so could be anything that evalutes to a string.
		/// The string representation as it appears in the parse tree.
		/// as opposed to what is shown in the visible text.
		/// </summary>
		/// <value>Initialization expression.</value>
		public string InitExpr
		{
			get
			{
				// The initializer is computed once, on the first read of InitExpr or IsStringDecl,
				// and both results are cached together.
				if (!m_bInitRequested)
				{
					GetInitExprData();
					m_bInitRequested = true;
				}
				return m_sInitExpr;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this instance is string decl. Initz string decl?
		/// </summary>
		/// <value>
		///     <c>true</c> if this instance is string decl; otherwise, <c>false</c>.
		/// </value>
		public bool IsStringDecl
		{
			get
			{
				if (!m_bInitRequested)
				{
					GetInitExprData();
					m_bInitRequested = true;
				}

				return m_isStringDecl;
			}
		}

		/// <summary>
		/// Gets the init expr data.
		/// </summary>
		private void GetInitExprData()
		{
			if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
			{
				m_sInitExpr = GetInitExpr_VB();
			}
			else if (Utils.Language == EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
			{
				m_sInitExpr = GetInitExpr_CSharp();
			}
			else
			{
				// unknown language
				m_sInitExpr = null;
			}
		}

		/// <summary>
		/// Gets the init expr value using CSharp logic.
		/// </summary>
		/// <returns></returns>
		private string GetInitExpr_CSharp()
		{
			int iDeclParent;

			// Any kind other than LocalVar, None included, is looked up as a constant declaration.
			if (m_kind == DeadCodeKind.LocalVar)
			{
				iDeclParent = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalVariableDeclaration);
			}
			else
			{
				iDeclParent = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.LocalConstantDeclaration);
			}
			if (iDeclParent == 0)
			{
				// shouldn't happen.
				return null;
			}

			// The first child of the declaration holds the type name, compared in lower case, so
			// 'String' and 'System.String' both match.
			string s = Grammar.GetValue(Grammar.GetChild(iDeclParent)).ToLower();
			if (s != "string" && s != "system.string")
			{
				// not a string
				return null;
			}

			// IsStringDecl is set before the initializer check, so a string local with no
			// initializer gives true and a null InitExpr.
			m_isStringDecl = true;

			int iDeclarator = Grammar.GetDirectParent(m_iNodeIndex, CSharp_SymbolID.VariableDeclarator);
			// The last child of the declarator is the initializer when there is one.
			iDeclarator = Grammar.GetChild(iDeclarator, Grammar.GetNumChildren(iDeclarator));

			if (Grammar.GetNodeSymbolID(iDeclarator) != CSharp_SymbolID.VariableInitializer)
			{
				return null;
			}

			return Grammar.GetValue(iDeclarator);
		}

		/// <summary>
		/// Gets the init expr value using VB logic.
		/// </summary>
		/// <returns></returns>
		private string GetInitExpr_VB()
		{
			int iDeclParent = Grammar.GetDirectParent(m_iNodeIndex, VB_SymbolID.VariableDeclarator);
			if (iDeclParent == 0)
			{
				// shouldn't happen.
				return null;
			}

			// In a VB declarator the second child holds the type name; the first holds the name,
			// which may carry array parentheses.
			string s = Grammar.GetValue(Grammar.GetChild(iDeclParent, 2)).ToLower();
			if (s != "string" && s != "system.string")
			{
				// not a string
				return null;
			}

			// if it has a parens, it is an array declaration
			if (Grammar.GetValue(Grammar.GetChild(iDeclParent)).IndexOf("(") > 0)
			{
				// not a string
				return null;
			}

			m_isStringDecl = true;

			// As in C#, the initializer is the declarator's last child when it exists.
			int iDeclInit = Grammar.GetChild( iDeclParent, Grammar.GetNumChildren(iDeclParent));

			if (Grammar.GetNodeSymbolID(iDeclInit) != VB_SymbolID.VariableInitializer)
			{
				return null;
			}

			return Grammar.GetValue(iDeclInit);
		}

		#region IElement Members

		/// <summary>
		/// Gets or sets the kind of element.
		/// </summary>
		/// <value>The kind.</value>
		public DeadCodeKind Kind
		{
			get { return m_kind; }
			set { m_kind = value; }
		}

		/// <summary>
		/// Gets the cod element.
		/// </summary>
		/// <value></value>
		public EnvDTE.CodeElement CodElement
		{
			get { return m_ceMethod; }
		}

		/// <summary>
		/// Gets the signature of the unique form of this element.
		/// </summary>
		/// <value>The signature.</value>
		public string Signature
		{
			get
			{
				// The signature is computed on first read and then cached.
				if (m_sSignature == null)
					m_sSignature = Utils.GetSignature(m_ceMethod);
				return m_sSignature;
			}
		}

		/// <summary>
		/// Name of the element.
		/// </summary>
		/// <value>The name.</value>
		public string Name
		{
			get { return m_sName; }
		}

		/// <summary>
		/// Gets the line.
		/// </summary>
		/// <value>The line.</value>
		public int Line
		{
			get { return m_iLine; }
		}

		/// <summary>
		/// Gets the col.
		/// </summary>
		/// <value>The col.</value>
		public int Col
		{
			get { return m_iCol; }
		}

		/// <summary>
		/// Gets or sets the end line.
		/// </summary>
		/// <value>The end line.</value>
		public int EndLine
		{
			get { return m_iEndLine; }
			set { m_iEndLine = value;}
		}

		/// <summary>
		/// Gets or sets the end column.
		/// </summary>
		/// <value>The end col.</value>
		public int EndCol
		{
			get { return m_iEndCol; }
			set { m_iEndCol = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether this instance is used.
		/// </summary>
		/// <value>
		///     <c>true</c> if this instance is used; otherwise, <c>false</c>.
		/// </value>
		public bool IsUsed
		{
			get { return m_isUsed; }
			set { m_isUsed = value; }
		}
		#endregion
	}
}
