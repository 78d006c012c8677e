/*
 * Wraps a single parsing engine held in a static field behind static helpers that parse a code
 * element and then walk the resulting tree by integer node numbers, with 0 meaning no node
 * throughout. Callers run Init first, then SetGrammarFile to load a language grammar and fill the
 * matching symbol-ID table, then Parse, and only then the tree queries, because every query goes
 * to whatever the engine last parsed. The language kept by SetGrammarFile also selects how
 * GetQualifiedString reads qualifiers. VB_SymbolID and CSharp_SymbolID hold symbol numbers
 * resolved by name against the loaded grammar, so the other classes can test node types by
 * comparing integers.
 */
using System;
using MeldeZa;
using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    /// <summary>
    /// Every member is static and shares m_grammar and m_language, so only one grammar and one
    /// parse tree are active at a time.
    /// </summary>
    internal class Grammar
    {
        #region Global Init/Shutdown methods

        /// <summary>
        /// The engine is kept first and then initialised through its _CGrammar view; every later
        /// call reaches it through the same cast.
        /// </summary>
        public static void Init(CGrammar _grammar)
        {
            m_grammar = _grammar;
            (m_grammar as _CGrammar).Init();
        }
        
        /// <summary>
        /// Guarded on null, so a second call, or a call before Init, does nothing; after it, any
        /// query dereferences a null engine.
        /// </summary>
        public static void Shutdown()
        {
            if (m_grammar != null)
            {
                (m_grammar as _CGrammar).Shutdown();
                m_grammar = null;
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Loads the grammar for the given code-model language and then resolves that language's
        /// symbol numbers, which needs the grammar already set because InitData calls GetSymbolID.
        /// </summary>
        public static void SetGrammarFile(string _language)
        {
            m_language = _language;
            (m_grammar as _CGrammar).SetGrammar(m_language);
            // Only VB and C# have symbol tables; any other language loads the grammar but leaves
            // both tables unfilled, and GetQualifiedString later returns "" for it.
            switch (m_language)
            {
                case CodeModelLanguageConstants.vsCMLanguageVB:
                    VB_SymbolID.InitData(); 
                    break;
                case CodeModelLanguageConstants.vsCMLanguageCSharp:
                    CSharp_SymbolID.InitData(); 
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Returns the engine's result code unchanged; 0 is the only value treated as success here,
        /// and the switch below takes no action for 1, 2 or 3.
        /// </summary>
        public static int Parse(EnvDTE.CodeElement ceX)
        {
            int iRetValue = (m_grammar as _CGrammar).Parse(ceX);
            if (iRetValue != 0)
                switch (iRetValue)
                {
                    case 1: break;
                    case 2: break;
                    case 3: break;
                }
            return iRetValue;
        }

        /// <summary>
        /// Collects every node the engine's search finds for a symbol name, in the order FindNext
        /// returns them.
        /// </summary>
        public static Int32Collection FindAll(string symbolName)
        {
            Int32Collection symbolNodes = new Int32Collection();
            int iNode = StartSearch(symbolName);
            int iCurNode = 0;
            // FindNext is passed the value StartSearch returned and is called repeatedly until it
            // yields 0, which ends the search and is not added; a search with no hits gives an
            // empty collection.
            do
            {
                iCurNode = FindNext(iNode);
                if (iCurNode != 0)
                    symbolNodes.Add(iCurNode);
            } while (iCurNode != 0);
            return symbolNodes;
        }
      
        /// <summary>
        /// This and the wrappers below pass node numbers straight to the engine; none of them check
        /// for node 0 except GetNodeSymbolID.
        /// </summary>
        public static int GetParent(int iNode)
        {
            return (m_grammar as _CGrammar).GetParent(iNode);
        }

        public static int GetGrandParent(int iNode)
        {
            return (m_grammar as _CGrammar).GetGrandParent(iNode);
        }

        public static string GetValue(int iNode)
        {
            return (m_grammar as _CGrammar).GetValue(iNode);
        }

        /// <summary>
        /// Child indexes are 1-based: this takes the first child, and GetChild(n,
        /// GetNumChildren(n)) takes the last.
        /// </summary>
        public static int GetChild(int iNode)
        {
            return (m_grammar as _CGrammar).GetChild(iNode, 1);
        }

        public static int GetChild(int iNode, int iChildIndex)
        {
            return (m_grammar as _CGrammar).GetChild(iNode, iChildIndex);
        }

        /// <summary>
        /// Descends along first children only, never across siblings, stopping at the first node
        /// whose symbol matches. For example, if node 10's first child is 11 and 11's first child
        /// is 12 with the wanted symbol, the result is 12; it returns 0 when the chain ends first.
        /// </summary>
        public static int GetDirectChild(int iNode, int iChildSymbolID)
        {
            int iChild = Grammar.GetChild(iNode);
            while (Grammar.GetNodeSymbolID(iChild) != iChildSymbolID)
            {
                iChild = Grammar.GetChild(iChild);
                if (iChild == 0)
                    break;
            }
            return iChild;
        }

        /// <summary>
        /// Walks ancestors upward from the parent and returns the nearest one with the wanted
        /// symbol, or 0 if the root is passed; the node itself is never tested.
        /// </summary>
        public static int GetDirectParent(int iNode, int iParentSymbolID)
        {
            int iParent = Grammar.GetParent(iNode);
            while (Grammar.GetNodeSymbolID(iParent) != iParentSymbolID)
            {
                iParent = Grammar.GetParent(iParent);
                if (iParent == 0)
                    break;
            }
            return iParent;
        }

        public static int GetNumChildren(int iNode)
        {
            return (m_grammar as _CGrammar).GetNumChildren(iNode);
        }

        public static int GetSymbolID(string SymbolName)
        {
            return (m_grammar as _CGrammar).GetSymbolID(SymbolName);
        }

        public static int GetNodeSymbolID(int iNode)
        {
            // Node 0 maps to symbol 0 without asking the engine, which lets the ancestor walks
            // above compare a 0 parent without special handling.
            if (iNode == 0) return 0;
            return (m_grammar as _CGrammar).GetNodeSymbolID(iNode);
        }

        public static string GetSymbolName(int iNode)
        {
            return (m_grammar as _CGrammar).GetSymbolName(iNode);
        }

        /// <summary>
        /// Filters symbolNodes down to those lying inside iNode's subtree, using node numbers as
        /// positions: a descendant is taken to have a number above iNode and below the first node
        /// that follows the subtree. An empty symbolNodes returns at once, before any tree walk.
        /// </summary>
        public static Int32Collection FindAllChildren(int iNode, int iNextNode, Int32Collection symbolNodes)
        {
            Int32Collection listNodes = new Int32Collection();
            if (symbolNodes.Count==0)
                return listNodes;
            // A nonzero iNextNode is used as the upper bound as given; only 0 makes the method
            // find the bound itself.
            int iLimitNode = iNextNode;
            if (iLimitNode == 0)
            {
                iLimitNode = iNode;
                // Climbs until some node on the path has a next sibling, which becomes the bound.
                // For example, if node 40 has no next sibling but its parent 30 has sibling 55,
                // the bound is 55, and candidates {12, 45, 50, 60} give {45, 50}.
                do
                {
                    if (GetNextSibling(iLimitNode) != 0)
                    {
                        iLimitNode = GetNextSibling(iLimitNode);
                        break;
                    }
                    else
                        iLimitNode = Grammar.GetParent(iLimitNode);
                } while (iLimitNode != 0);
                // No ancestor had a next sibling, so the subtree runs to the end and every
                // candidate above iNode is kept.
                if (iLimitNode == 0)
                    iLimitNode = 10000000;  // End of file
            }
            // Both ends are exclusive, so iNode itself and the bounding node are never returned.
            foreach (int iX in symbolNodes)
                if (iNode < iX && iX < iLimitNode)
                    listNodes.Add(iX);
            return listNodes;
        }

        public static int GetLine(int iNode)
        {
            return (m_grammar as _CGrammar).GetLine(iNode);
        }

        public static int GetCol(int iNode)
        {
            return (m_grammar as _CGrammar).GetCol(iNode);
        }

        public static int GetEndLine(int iNode)
        {
            return (m_grammar as _CGrammar).GetEndLine(iNode);
        }

        public static int GetNextSibling(int iNode)
        {
            return (m_grammar as _CGrammar).GetNextSibling(iNode);
        }

        public static int GetPrevSibling(int iNode)
        {
            return (m_grammar as _CGrammar).GetPrevSibling(iNode);
        }

        public static int StartSearch(string ClauseName)
        {
            return (m_grammar as _CGrammar).StartSearch(ClauseName);
        }

        public static int FindNext(int iNode)
        {
            return (m_grammar as _CGrammar).FindNext(iNode);
        }

        /// <summary>
        /// Runs a full FindAll and returns only its size, so the cost is one complete search.
        /// </summary>
        public static int Count(string symbol)
        {
            int iCount = 0;

            Int32Collection symbolNodes = FindAll(symbol);
            iCount = symbolNodes.Count;
            symbolNodes = null;

            return iCount;
        }

        /// <summary>
        /// Chooses the qualifier reader by the language stored in SetGrammarFile; other languages,
        /// or a call before any grammar was set, give "".
        /// </summary>
        public static string GetQualifiedString(int NodeID)
        {
            switch (m_language)
            {
                case CodeModelLanguageConstants.vsCMLanguageVB: 
                    return GetQualifiedString_VB(NodeID);
                case CodeModelLanguageConstants.vsCMLanguageCSharp: 
                    return GetQualifiedString_CSharp(NodeID);
                default: break;
            }
            return "";
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Walks up from the node's parent; the first QualRefTerm ancestor means the node is the
        /// term after a qualifier, and the text of that term's previous sibling is returned as the
        /// qualifier.
        /// </summary>
        private static string GetQualifiedString_CSharp(int NodeID)
        {
            int iParent = GetParent(NodeID);
            while (iParent != 0)
            {
                int iParentNodeSymbolID = GetNodeSymbolID(iParent);
                // Reaching a QualRefExpression or Statement first means no qualifier applies, so
                // the walk stops and "" is returned.
                if (iParentNodeSymbolID == CSharp_SymbolID.QualRefTerm)		// Preceding qualifier
                    return GetValue(GetPrevSibling(iParent));
                else
                    if (iParentNodeSymbolID == CSharp_SymbolID.QualRefExpression
                        || iParentNodeSymbolID == CSharp_SymbolID.Statement)
                    break;
                iParent = GetParent(iParent);
            }
            return "";
        }

        /// <summary>
        /// Same ancestor walk as the C# form, but here a QualRefExpression ancestor decides the
        /// answer itself rather than just stopping the search.
        /// </summary>
        private static string GetQualifiedString_VB(int NodeID)
        {
            int iParent = GetParent(NodeID);
            while (iParent != 0)
            {
                int iParentNodeSymbolID = GetNodeSymbolID(iParent);
                if (iParentNodeSymbolID == VB_SymbolID.QualRefTerm)		// Preceding qualifier
                    return GetValue(GetPrevSibling(iParent));
                else
                    if (iParentNodeSymbolID == VB_SymbolID.QualRefExpression)
                        {// Either searching qualification char '.' or no qualification
                            // A leading '.' in the expression text yields "*" as the result; any
                            // other text yields "".
                            if (GetValue(iParent).StartsWith("."))
                                return "*";	// Some qualification, but we don't know which
                            else
                                return "";	// Not qualified node instance
                        }
                else
                    if (iParentNodeSymbolID == VB_SymbolID.Statement)
                        break;
                iParent = GetParent(iParent);
            }
            return "";
        }
    
        /// <summary>
        /// True when any ancestor, not the node itself, has the given symbol; the walk stops at
        /// node 0.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID)
        {
            int iParent = GetParent(NodeID);
            while (iParent != 0)
            {
                if (GetNodeSymbolID(iParent) == SearchedParentSymbolID)
                    break;
                iParent = GetParent(iParent);
            }
            return (iParent != 0);
        }

        /// <summary>
        /// Needs an ancestor with the first symbol and, somewhere above it, another with the
        /// second; neither has to be the immediate parent. For example, parent P, then Q, then G
        /// with G matching the grand symbol gives true, but a G found below P does not count.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID, int SearchedGrandSymbolID)
        {
            bool isFoundParent = false;
            bool isFoundGrand = false;
            int iParent = GetParent(NodeID);
            while (iParent != 0)
            {
                int iParentSymbol = GetNodeSymbolID(iParent);
                // A grand match is only tested after the parent symbol was found, so the order of
                // the two symbols in the chain matters.
                if (!isFoundParent)
                {
                    if (iParentSymbol == SearchedParentSymbolID)
                        isFoundParent = true;
                }
                else
                {
                    if (iParentSymbol == SearchedGrandSymbolID)
                        isFoundGrand = true;
                }

                if (isFoundGrand)
                    break; //found good parent
                iParent = GetParent(iParent);// continue look for good parent
            }
            return isFoundGrand;
        }

        #endregion

        /// <summary>
        /// Engine shared by every method; null before Init and after Shutdown.
        /// </summary>
        static CGrammar m_grammar=null;
        /// <summary>
        /// Set only by SetGrammarFile and read by GetQualifiedString.
        /// </summary>
        static string m_language = "";
    }

    /// <summary>
    /// Symbol numbers for the VB grammar, filled by InitData; each is 0 until then.
    /// </summary>
    internal class VB_SymbolID
    {
        public static int Statement;
        public static int QualRefExpression;
        public static int QualRefFirstTerm;
        public static int QualRefTerm;
        public static int VariableName;
        public static int EventMemberName;
        public static int LocalDeclarator;
        public static int LocalDeclarationStatement;
        public static int HandlesOrImplements;
        public static int TypeSpec;
        public static int TypeCharacter;
        public static int VariableDeclarator;
        public static int VariableIdentifier;
        public static int DelegateExpression;
        public static int PositionalArgumentList;
        // Flow control
        public static int ControlFlowStatement;
        public static int ReturnStatement;
        public static int IfThenStatement;
        public static int ElseIfStatement;
        public static int ElseStatement;
        public static int LineIfThenStatement;
        public static int DoWhileLoopStatement;
        public static int DoUntilLoopStatement;
        public static int DoLoopWhileUntilStatement;
        public static int WhileStatement;
        public static int ForStatement;
        public static int ForEachStatement;
        public static int SelectStatement;
        public static int CaseStatement;
        public static int CaseElseStatement;
        public static int WithStatement;
        public static int TryStatement;
        public static int CatchStatement;
        public static int FinallyStatement;
        public static int SyncLockStatement;
        public static int UsingStatement;
        public static int Block;
        // Assignment
        public static int VariableInitializer;
        public static int BooleanExpression;
        public static int NewTag;
        public static int NewExpression;
        public static int SimpleAssignment;
        public static int ConcatenationAssignment;
        public static int ComplexAssignment;
        // Special operators
        public static int SpecialOperator;
        public static int InclusiveOrOperator;
        public static int ExclusiveOrOperator;
        public static int ConditionalAndOperator;
        public static int LikeOperator;

        /// <summary>
        /// Resolves each symbol name once; the strings must match the loaded grammar's symbol names
        /// exactly.
        /// </summary>
        public static void InitData()
        {
            // Later calls return immediately, so the numbers stay those resolved against the
            // grammar loaded at the first call.
            if (m_initialized) return;
            m_initialized = true;
            Statement = Grammar.GetSymbolID("Statement");
            QualRefExpression = Grammar.GetSymbolID("QualRefExpression");
            QualRefFirstTerm = Grammar.GetSymbolID("QualRefFirstTerm");
            QualRefTerm = Grammar.GetSymbolID("QualRefTerm");
            EventMemberName = Grammar.GetSymbolID("EventMemberName");
            VariableName = Grammar.GetSymbolID("VariableName");
            LocalDeclarator = Grammar.GetSymbolID("LocalDeclarator");
            LocalDeclarationStatement = Grammar.GetSymbolID("LocalDeclarationStatement");
            HandlesOrImplements = Grammar.GetSymbolID("HandlesOrImplements");
            TypeSpec = Grammar.GetSymbolID("TypeSpec");
            TypeCharacter = Grammar.GetSymbolID("TypeCharacter");
            VariableDeclarator = Grammar.GetSymbolID("VariableDeclarator");
            VariableIdentifier = Grammar.GetSymbolID("VariableIdentifier");
            DelegateExpression = Grammar.GetSymbolID("DelegateExpression");
            PositionalArgumentList = Grammar.GetSymbolID("PositionalArgumentList");
            // Flow control
            ControlFlowStatement = Grammar.GetSymbolID("ControlFlowStatement");
            ReturnStatement = Grammar.GetSymbolID("ReturnStatement");
            IfThenStatement = Grammar.GetSymbolID("IfThenStatement");
            ElseIfStatement = Grammar.GetSymbolID("ElseIfStatement");
            ElseStatement = Grammar.GetSymbolID("ElseStatement");
            LineIfThenStatement = Grammar.GetSymbolID("LineIfThenStatement");
            DoWhileLoopStatement = Grammar.GetSymbolID("DoWhileLoopStatement");
            DoUntilLoopStatement = Grammar.GetSymbolID("DoUntilLoopStatement");
            DoLoopWhileUntilStatement = Grammar.GetSymbolID("DoLoopWhileUntilStatement");
            WhileStatement = Grammar.GetSymbolID("WhileStatement");
            ForStatement = Grammar.GetSymbolID("ForStatement");
            ForEachStatement = Grammar.GetSymbolID("ForEachStatement");
            SelectStatement = Grammar.GetSymbolID("SelectStatement");
            CaseStatement = Grammar.GetSymbolID("CaseStatement");
            CaseElseStatement = Grammar.GetSymbolID("CaseElseStatement");
            WithStatement = Grammar.GetSymbolID("WithStatement");
            TryStatement = Grammar.GetSymbolID("TryStatement");
            CatchStatement = Grammar.GetSymbolID("CatchStatement");
            FinallyStatement = Grammar.GetSymbolID("FinallyStatement");
            SyncLockStatement = Grammar.GetSymbolID("SyncLockStatement");
            UsingStatement = Grammar.GetSymbolID("UsingStatement");
            Block = Grammar.GetSymbolID("Block");
            // Assignment
            VariableInitializer = Grammar.GetSymbolID("VariableInitializer");
            SimpleAssignment = Grammar.GetSymbolID("SimpleAssignment");
            ConcatenationAssignment = Grammar.GetSymbolID("ConcatenationAssignment");
            ComplexAssignment = Grammar.GetSymbolID("ComplexAssignment");
            NewTag = Grammar.GetSymbolID("NewTag");
            NewExpression = Grammar.GetSymbolID("NewExpression");
            BooleanExpression = Grammar.GetSymbolID("BooleanExpression");
            // Operators
            SpecialOperator = Grammar.GetSymbolID("SpecialOperator");
            InclusiveOrOperator = Grammar.GetSymbolID("InclusiveOrOperator");
            ExclusiveOrOperator = Grammar.GetSymbolID("ExclusiveOrOperator");
            ConditionalAndOperator = Grammar.GetSymbolID("ConditionalAndOperator");
            LikeOperator = Grammar.GetSymbolID("LikeOperator");
        }
        static bool m_initialized = false;
    }

    /// <summary>
    /// Symbol numbers for the C# grammar, filled by InitData and compared with node symbols by
    /// LocalInfo and GetQualifiedString_CSharp.
    /// </summary>
    internal class CSharp_SymbolID
    {
        public static int Statement;
        public static int QualRefExpression;
        public static int QualRefFirstTerm;
        public static int QualRefTerm;
        public static int DeclarationStatement;
        public static int PrimaryExpression;
        public static int VariableDeclarator;
        public static int VariableDeclarators;
        public static int LocalVariableDeclaration;
        public static int LocalConstantDeclaration;
        public static int ArgumentList;
        public static int BooleanExpression;
        // Flow control
        public static int JumpStatement;
        public static int ReturnStatement;
        public static int Block;
        public static int IfStatement;
        public static int ElseIfStatement;
        public static int ElseStatement;
        public static int WhileStatement;
        public static int DoStatement;
        public static int ForStatement;
        public static int ForEachStatement;
        public static int TryStatement;
        public static int CatchStatement;
        public static int ConcatenationAssignment;
        public static int FinallyStatement;
        public static int CheckedStatement;
        public static int UncheckedStatement;
        public static int LockStatement;
        public static int UsingStatement;
        public static int UnsafeStatement;
        public static int FixedStatement;
        public static int SwitchStatement;
        // Special operators
        public static int SpecialOperator;
        public static int Literal;
        public static int VariableInitializer;
        public static int ForInitializer;
        public static int Type;
        public static int EmbeddedStatement;
        public static int Expression;
        public static int ExpressionStatement;
        public static int StatementExpression;
        public static int NewExpression;

        /// <summary>
        /// Same run-once rule as the VB table; most C# names are lower case with underscores, while
        /// the QualRef names keep the same spelling as in the VB table.
        /// </summary>
        public static void InitData()
        {
            if (m_initialized) return;
            m_initialized = true;
            Statement = Grammar.GetSymbolID("statement");
            QualRefExpression = Grammar.GetSymbolID("QualRefExpression");
            QualRefFirstTerm = Grammar.GetSymbolID("QualRefFirstTerm");
            QualRefTerm = Grammar.GetSymbolID("QualRefTerm");
            DeclarationStatement = Grammar.GetSymbolID("declaration_statement");
            PrimaryExpression = Grammar.GetSymbolID("primary_expression");
            VariableDeclarator = Grammar.GetSymbolID("variable_declarator");
            VariableDeclarators = Grammar.GetSymbolID("variable_declarators");
            LocalVariableDeclaration = Grammar.GetSymbolID("local_variable_declaration");
            LocalConstantDeclaration = Grammar.GetSymbolID("local_constant_declaration");
            ArgumentList = Grammar.GetSymbolID("argument_list");
            BooleanExpression = Grammar.GetSymbolID("boolean_expression");
            // Flow control
            JumpStatement = Grammar.GetSymbolID("jump_statement");
            ReturnStatement = Grammar.GetSymbolID("return_statement");
            Block = Grammar.GetSymbolID("block");
            IfStatement = Grammar.GetSymbolID("if_statement");
            ElseIfStatement = Grammar.GetSymbolID("else_if_statement");
            ElseStatement = Grammar.GetSymbolID("else_statement");
            WhileStatement = Grammar.GetSymbolID("while_statement");
            DoStatement = Grammar.GetSymbolID("do_statement");
            ForStatement = Grammar.GetSymbolID("for_statement");
            ForEachStatement = Grammar.GetSymbolID("foreach_statement");
            TryStatement = Grammar.GetSymbolID("try_statement");
            CatchStatement = Grammar.GetSymbolID("catch_statement");
            FinallyStatement = Grammar.GetSymbolID("finally_statement");
            CheckedStatement = Grammar.GetSymbolID("checked_statement");
            UncheckedStatement = Grammar.GetSymbolID("unchecked_statement");
            LockStatement = Grammar.GetSymbolID("lock_statement");
            UsingStatement = Grammar.GetSymbolID("using_statement");
            UnsafeStatement = Grammar.GetSymbolID("unsafe_statement");
            FixedStatement = Grammar.GetSymbolID("fixed_statement");
            SwitchStatement = Grammar.GetSymbolID("switch_statement");
            // Special operators
            SpecialOperator = Grammar.GetSymbolID("special_operator");
            Literal = Grammar.GetSymbolID("literal");
            VariableInitializer = Grammar.GetSymbolID("variable_initializer");
            ForInitializer = Grammar.GetSymbolID("for_initializer");
            Type = Grammar.GetSymbolID("type");
            ConcatenationAssignment = Grammar.GetSymbolID("concatenation_assignment");
            EmbeddedStatement = Grammar.GetSymbolID("embedded_statement");
            Expression = Grammar.GetSymbolID("expression");
            ExpressionStatement = Grammar.GetSymbolID("expression_statement");
            StatementExpression = Grammar.GetSymbolID("statement_expression");
            NewExpression = Grammar.GetSymbolID("new_expression");
        }
        static bool m_initialized = false;
    }
}
