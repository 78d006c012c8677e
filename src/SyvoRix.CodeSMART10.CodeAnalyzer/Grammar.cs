/*
 * Wraps one shared COM grammar object in static helpers so analysis code can parse a code element
 * and walk the result. Tree nodes are integer IDs, and 0 means "no node": every upward or downward
 * walk here stops on 0. The required order is Init, then SetGrammarFile to pick the language and
 * fill its symbol-ID table, then Parse, and only then the tree queries. Higher helpers are built
 * from the basic accessors: FindAll drives StartSearch, FindNext and EndSearch, and the qualifier
 * and IsChildOf helpers climb through GetParent. VB_SymbolID turns grammar symbol names into
 * integers once, so node symbols can be compared as numbers.
 */
using System;
using System.Collections.Generic;
using QuadaRo;
using EnvDTE;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal static class Grammar
    {
        /// <summary>
        /// The single grammar used by every static member; it is null before Init and after
        /// Shutdown.
        /// </summary>
        private static CGrammar m_grammar = null;
        /// <summary>
        /// Language constant from the last SetGrammarFile call; GetQualifiedString branches on it
        /// and returns "" while it is still empty or names another language.
        /// </summary>
        private static string m_language = "";

        public static void Init(CGrammar _grammar)
        {
            m_grammar = _grammar;
            m_grammar.Init();
        }


        public static void Shutdown()
        {
            if (m_grammar != null)
            {
                m_grammar.Shutdown();
                m_grammar = null;
            }
        }

        /// <summary>
        /// Loads the grammar for the language and then fills that language's symbol-ID table, which
        /// needs the grammar already set because it looks IDs up by name. Languages other than VB
        /// and C# load the grammar but fill no table.
        /// </summary>
        public static void SetGrammarFile(string _language)
        {
            m_language = _language;
            m_grammar.SetGrammar(m_language);

            // we must set the correct language here, because we use several symbol constants in our code
            switch (m_language)
            {
                case CodeModelLanguageConstants.vsCMLanguageVB:
                    VB_SymbolID.InitData();
                    break;

                case CodeModelLanguageConstants.vsCMLanguageCSharp:
                    CSharp_SymbolID.InitData();
                    break;
            }
        }

        /// <summary>
        /// Returns the grammar's parse result code unchanged; the switch below takes no action for
        /// any code.
        /// </summary>
        public static int Parse(CodeElement ceX)
        {
            int nRet = m_grammar.Parse(ceX);

            switch (nRet)
            {
                case 0:
                    break;

                case 1:
                    break;
                case 2:
                    break;

                case 3:
                    break;
            }

            return nRet;
        }

        /// <summary>
        /// find all nodes 
        /// </summary>
        /// <param name="symbolName">Name of the Grammar symbol</param>
        /// <returns>A list of nodes which has the symbol as grammar element</returns>
        public static List<int> FindAll(string symbolName)
        {
            // Collects matches in the order FindNext returns them until it yields 0, then ends the
            // search so its ID is released. If no node has the symbol, the list is empty.
            List<int> nodes = new List<int>();

            int iSearchID = StartSearch(symbolName);
            int iNode = 0;

            // find each statement
            do
            {
                iNode = FindNext(iSearchID);

                if (iNode != 0)
                {
                    nodes.Add(iNode);
                }
            }
            while (iNode != 0);

            EndSearch(iSearchID);

            return nodes;
        }

        public static int GetParent(int iNode)
        {
            return m_grammar.GetParent(iNode);
        }
        public static int GetGrandParent(int iNode)
        {
            return m_grammar.GetGrandParent(iNode);
        }

        /// <summary>
        /// gets the values of a given node
        /// </summary>
        /// <param name="iNode">NodeID</param>
        /// <returns>Value of the node as string</returns>
        public static string GetValue(int iNode)
        {
            return m_grammar.GetValue(iNode);
        } 
        /// <summary>
        /// Shorthand for child index 1, which GetDirectChild uses to step down the tree.
        /// </summary>
        public static int GetChild(int iNode)
        {
            return m_grammar.GetChild(iNode, 1);
        }

        public static int GetChild(int iNode, int iChildIndex)
        {
            return m_grammar.GetChild(iNode, iChildIndex);
        }

        /// <summary>
        /// Follows only the chain of index-1 children, returning the first one whose symbol
        /// matches, or 0 when the chain ends. For example, if A's child 1 is B (symbol 5) and B's
        /// child 1 is C (symbol 7), a search from A for 7 checks B and then returns C. A match
        /// under any later child is not found.
        /// </summary>
        public static int GetDirectChild(int iNode, int iChildSymbolID)
        {
            int nChild = Grammar.GetChild(iNode);

            while (GetNodeSymbolID(nChild) != iChildSymbolID)
            {
                nChild = Grammar.GetChild(nChild);

                if (nChild == 0)
                {
                    break;
                }
            }

            return nChild;
        }

        /// <summary>
        /// Climbs ancestors from the parent upward and returns the first with the wanted symbol, or
        /// 0 if the root is passed.
        /// </summary>
        public static int GetDirectParent(int iNode, int iParentSymbolID)
        {
            int nParent = Grammar.GetParent(iNode);

            while (GetNodeSymbolID(nParent) != iParentSymbolID)
            {
                nParent = Grammar.GetParent(nParent);

                if (nParent == 0)
                {
                    break;
                }
            }

            return nParent;
        }

        public static int GetNumChildren(int iNode)
        {
            return m_grammar.GetNumChildren(iNode);
        }

        public static int GetSymbolID(string SymbolName)
        {
            return m_grammar.GetSymbolID(SymbolName);
        }

        /// <summary>
        /// Node 0 maps to symbol 0 without a COM call, which lets the child and parent walks test
        /// the 0 they reach at the end of a chain.
        /// </summary>
        public static int GetNodeSymbolID(int iNode)
        {
            if (iNode == 0)
            {
                return 0;
            }

            return m_grammar.GetNodeSymbolID(iNode);
        }

        public static string GetSymbolName(int iNode)
        {
            return m_grammar.GetSymbolName(iNode);
        }

        /// <summary>
        /// Keeps the symbolNodes whose IDs lie strictly between iNode and a limit, relying on a
        /// subtree's descendants having IDs between the node and the next node after it. If the
        /// caller gives no next node, the limit is the next sibling of iNode or of its nearest
        /// ancestor that has one. For example, with iNode 40 having no sibling and parent 30 having
        /// sibling 55, the limit is 55 and nodes 41 to 54 are kept.
        /// </summary>
        public static List<int> FindAllChildren(int iNode, int iNextNode, List<int> symbolNodes)
        {
            List<int> nodes = new List<int>();

            if (symbolNodes.Count == 0)
            {
                return nodes;
            }

            int checkLimit = iNextNode;
            if (checkLimit == 0)
            {
                // -> no next node was found
                checkLimit = iNode;

                do
                {
                    if (Grammar.GetNextSibling(checkLimit) != 0)
                    {
                        checkLimit = Grammar.GetNextSibling(checkLimit);
                        break;
                    }
                    else
                    {
                        checkLimit = Grammar.GetParent(checkLimit);
                    }
                }
                while (checkLimit != 0);

                // No following node exists anywhere up to the root, so a very large limit is used
                // and every node above iNode passes.
                if (checkLimit == 0)
                {
                    checkLimit = 10000000;
                }
            }

            foreach (int node in symbolNodes)
            {
                if ((iNode < node) && (node < checkLimit))
                {
                    nodes.Add(node);
                }
            }

            return nodes;
        }

        public static int GetLine(int iNode)
        {
            return m_grammar.GetLine(iNode);
        }

        public static int GetCol(int iNode)
        {
            return m_grammar.GetCol(iNode);
        }

        public static int GetEndCol(int iNode)
        {
            return m_grammar.GetEndCol(iNode);
        }

        public static int GetEndLine(int iNode)
        {
            return m_grammar.GetEndLine(iNode);
        }

        public static int GetNextSibling(int iNode)
        {
            return m_grammar.GetNextSibling(iNode);
        }

        public static int GetPrevSibling(int iNode)
        {
            return m_grammar.GetPrevSibling(iNode);
        }

        public static int StartSearch(string ClauseName)
        {
            return m_grammar.StartSearch(ClauseName);
        }

        public static int FindNext(int iSearchID)
        {
            return m_grammar.FindNext(iSearchID);
        }

        /// <summary>
        /// The ref argument is the local copy, so the caller's search ID variable is not changed.
        /// </summary>
        public static void EndSearch(int iSearchID)
        {
            m_grammar.EndSearch(ref iSearchID);
        }

        /// <summary>
        /// Runs a full FindAll just to count, so each call repeats the whole search.
        /// </summary>
        public static int Count(string symbol)
        {
            List<int> nodes = FindAll(symbol);
            return nodes.Count;
        }

        public static string GetQualifiedString(int NodeID)
        {
            switch (m_language)
            {
                case CodeModelLanguageConstants.vsCMLanguageVB:
                    return GetQualifiedString_VB(NodeID);

                case CodeModelLanguageConstants.vsCMLanguageCSharp:
                    return GetQualifiedString_CSharp(NodeID);
            }

            return "";
        }

        /// <summary>
        /// Climbs ancestors from the node. At the first QualRefTerm it returns the text of that
        /// term's previous sibling as the qualifier. Reaching a QualRefExpression or a Statement
        /// first, or the root, gives "".
        /// </summary>
        private static string GetQualifiedString_CSharp(int NodeID)
        {
            int ParentID = Grammar.GetParent(NodeID);

            while (ParentID != 0)
            {
                int SymbolID = Grammar.GetNodeSymbolID(ParentID);

                if (SymbolID == CSharp_SymbolID.QualRefTerm) 
                {
                    return Grammar.GetValue(Grammar.GetPrevSibling(ParentID));
                }
                else if (SymbolID == CSharp_SymbolID.QualRefExpression)
                {
                    // => VariableRef has no qualifier
                    return "";
                }
                else if (SymbolID == CSharp_SymbolID.Statement)
                {
                    // => VariableRef has no qualifier
                    return "";
                }

                ParentID = Grammar.GetParent(ParentID);
            }

            return "";

        }

        /// <summary>
        /// Same climb as the C# version, except that a QualRefExpression whose text starts with "."
        /// returns "*" instead of "".
        /// </summary>
        private static string GetQualifiedString_VB(int NodeID)
        {
            int ParentID = Grammar.GetParent(NodeID);

            while (ParentID != 0)
            {
                int SymbolID = Grammar.GetNodeSymbolID(ParentID);

                if (SymbolID == VB_SymbolID.QualRefTerm)
                {
                    return Grammar.GetValue(Grammar.GetPrevSibling(ParentID));
                }
                else if (SymbolID == VB_SymbolID.QualRefExpression)
                {
                    if (Grammar.GetValue(ParentID).StartsWith("."))
                    {
                        // => qualifier with implicit type(With-Statement)
                        return "*";
                    }
                    else
                    {
                        // => VariableRef has no qualifier
                        return "";
                    }
                }
                else if (SymbolID == VB_SymbolID.Statement)
                {
                    // => VariableRef has no qualifier
                    return "";
                }
                ParentID = Grammar.GetParent(ParentID);
            }

            return "";
        }

        /// <summary>
        /// Tests ancestors only, never the node itself; it returns true as soon as one has the
        /// searched symbol, and false if the root is passed.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID)
        {
            int ParentID = Grammar.GetParent(NodeID);

            while (ParentID != 0) 
            {
                int ParentSymbolID = Grammar.GetNodeSymbolID(ParentID);

                if (ParentSymbolID == SearchedParentSymbolID)
                {
                    break;
                }

                ParentID = Grammar.GetParent(ParentID);
            }

            return (ParentID != 0);
        }

        /// <summary>
        /// First finds an ancestor with the parent symbol, and only above that one looks for the
        /// grand symbol. So for X inside Block inside Method, (X, Block, Method) is true but (X,
        /// Method, Block) is false. An ancestor is never matched as both on the same step.
        /// </summary>
        public static bool IsChildOf(int NodeID, int SearchedParentSymbolID, int SearchedGrandSymbolID)
        {
            bool ParentFound = false;
            bool GrandFound = false;

            int ParentID = Grammar.GetParent(NodeID);

            while (ParentID != 0)
            {
                int ParentSymbolID = Grammar.GetNodeSymbolID(ParentID);

                if (! ParentFound)
                {
                    if (ParentSymbolID == SearchedParentSymbolID)
                    {
                        ParentFound = true;
                    }
                }
                else
                {
                    if (ParentSymbolID == SearchedGrandSymbolID)
                    {
                        GrandFound = true;
                    }
                }

                if (GrandFound)
                {
                    break;
                }

                ParentID = Grammar.GetParent(ParentID);
            }

            return GrandFound;
        }
    }

    /// <summary>
    /// Grammar symbol IDs for VB, looked up by name. Every field is 0 until InitData runs, and 0 is
    /// also what GetNodeSymbolID returns for the missing node 0.
    /// </summary>
    internal static class VB_SymbolID
    {
        private static bool m_initialized = false;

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
        public static int ControlFlowStatement;
        public static int ReturnStatement;
        public static int IfThenStatement;
        public static int ElseIfStatement;
        public static int ElseStatement;
        public static int SelectStatement;
        public static int LineIfThenStatement;

        public static int DoWhileLoopStatement;
        public static int DoUntilLoopStatement;
        public static int DoLoopWhileUntilStatement;
        public static int WhileStatement;
        public static int ForStatement;
        public static int ForEachStatement;

        public static int CaseStatement;
        public static int CaseElseStatement;

        public static int WithStatement;
        public static int TryStatement;
        public static int CatchStatement;
        public static int FinallyStatement;
        public static int SyncLockStatement;
        public static int UsingStatement;

        public static int Block;
        public static int VariableInitializer;

        public static int BooleanExpression;
        public static int NewTag;
        public static int NewExpression;

        public static int SimpleAssignment;
        public static int ConcatenationAssignment;
        public static int ComplexAssignment;
        public static int SpecialOperator;
        public static int InclusiveOrOperator;
        public static int ExclusiveOrOperator;
        public static int ConditionalAndOperator;
        public static int LikeOperator;

        /// <summary>
        /// Only the first call in the process does the lookups; later calls return at once even if
        /// a different grammar has been loaded since. SetGrammarFile calls it right after
        /// SetGrammar, so the names are resolved against the VB grammar.
        /// </summary>
        public static void InitData()
        {
            if (m_initialized)
            {
                return;
            }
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
            VariableInitializer = Grammar.GetSymbolID("VariableInitializer");

            SimpleAssignment = Grammar.GetSymbolID("SimpleAssignment");
            ConcatenationAssignment = Grammar.GetSymbolID("ConcatenationAssignment");
            ComplexAssignment = Grammar.GetSymbolID("ComplexAssignment");
            NewTag = Grammar.GetSymbolID("NewTag");
            NewExpression = Grammar.GetSymbolID("NewExpression");
            BooleanExpression = Grammar.GetSymbolID("BooleanExpression");

            SpecialOperator = Grammar.GetSymbolID("SpecialOperator");
            InclusiveOrOperator = Grammar.GetSymbolID("InclusiveOrOperator");
            ExclusiveOrOperator = Grammar.GetSymbolID("ExclusiveOrOperator");
            ConditionalAndOperator = Grammar.GetSymbolID("ConditionalAndOperator");
            LikeOperator = Grammar.GetSymbolID("LikeOperator");
        }

    }
}
