/*
 * Decides whether a method is little more than a field accessor. It answers true only for a method
 * that is neither a constructor nor a property accessor, has exactly one statement, and either
 * returns a member or assigns one, where that member is a variable of the type. Grammar is queried
 * without a tree argument, so it must already hold the parse of this method's body. VB and C#
 * differ only in symbol names, the "Me."/"this." prefix, and which side of an assignment is read.
 */
using System;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class MethodSeemsPropertyEngine
    {
        public bool AnalyzeMethod_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            // The cast throws InvalidCastException when ceX is not a CodeFunction.
            EnvDTE.CodeFunction cfX = (EnvDTE.CodeFunction)ceX;
            if (cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionConstructor)
                return false;
            if (cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertyGet ||
                cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertySet)
                return false;

            // Only single-statement bodies qualify. The VB grammar's symbol is "Statement", while
            // the C# method counts "statement".
            if (Grammar.Count("Statement") != 1)
                return false;

            // The search is opened and closed around a single FindNext, which yields the first,
            // and here the only, statement node.
            int nSearchStatement = Grammar.StartSearch("Statement");
            int nNodeStatement = Grammar.FindNext(nSearchStatement);
            Grammar.EndSearch(nSearchStatement);

            int nNodeControl = Grammar.GetChild(nNodeStatement);
            // Return form: statement, then ControlFlowStatement, then ReturnStatement, then the
            // returned expression. "Return Me.m_Name" gives "m_Name" once "Me." is removed.
            if (Grammar.GetNodeSymbolID(nNodeControl) == VB_SymbolID.ControlFlowStatement)
            {
                nNodeControl = Grammar.GetChild(nNodeControl);
                if (Grammar.GetNodeSymbolID(nNodeControl) == VB_SymbolID.ReturnStatement)
                {
                    nNodeControl = Grammar.GetChild(nNodeControl);
                    string strProp = Grammar.GetValue(nNodeControl);
                    if (strProp.Length == 0)
                        return false;

                    strProp = strProp.Replace("Me.", "");

                    // Any member with that name counts, but only a variable element makes the
                    // method look like a property.
                    foreach (MemberInfo item in typeinfo.Members)
                    {
                        if (item.Name.Equals(strProp))
                        {
                            if (item.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
                                return true;
                        }
                    }
                }
            }
            else
            {
                string strText = Grammar.GetValue(nNodeStatement);
                // Assignment form: the "=" must appear after the first character.
                if (strText.IndexOf("=") < 1)
                    return false;

                // The substring ends one character before "=", so "x = y" yields "x" after Trim.
                // When that left side is the method's own name, as in "Foo = m_x" inside Foo, the
                // right side "m_x" is used instead.
                string strProp = strText.Substring(0, strText.IndexOf("=")-1).Trim();
                if (strProp.Equals(ceX.Name))
                    strProp = strText.Substring(strText.IndexOf("=")+1).Trim();

                strProp = strProp.Replace("Me.", "");
                foreach (MemberInfo item in typeinfo.Members)
                {
                    if (item.Name.Equals(strProp))
                    {
                        if (item.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
                            return true;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// The cast throws InvalidCastException when ceX is not a CodeFunction.
        /// </summary>
        public bool AnalyzeMethod_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            EnvDTE.CodeFunction cfX = (EnvDTE.CodeFunction)ceX;
            if (cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionConstructor)
                return false;
            if (cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertyGet ||
                cfX.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertySet)
                return false;

            if (Grammar.Count("statement") != 1)
                return false;

            int nSearchStatement = Grammar.StartSearch("statement");
            int nNodeStatement = Grammar.FindNext(nSearchStatement);
            Grammar.EndSearch(nSearchStatement);

            int nNodeControl = Grammar.GetChild(nNodeStatement);
            // Return form: statement, then JumpStatement, then ReturnStatement, then the
            // expression. "return this.count" gives "count".
            if (Grammar.GetNodeSymbolID(nNodeControl) == CSharp_SymbolID.JumpStatement)
            {
                nNodeControl = Grammar.GetChild(nNodeControl);
                if (Grammar.GetNodeSymbolID(nNodeControl) == CSharp_SymbolID.ReturnStatement)
                {
                    nNodeControl = Grammar.GetChild(nNodeControl);
                    string strProp = Grammar.GetValue(nNodeControl);
                    if (strProp.Length == 0)
                        return false;

                    strProp = strProp.Replace("this.", "");

                    foreach (MemberInfo item in typeinfo.Members)
                    {
                        if (item.Name.Equals(strProp))
                        {
                            if (item.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
                                return true;
                        }
                    }

                }
            }
            else
            {
                // Only the left side of the assignment is read here, so "this.count = value" gives
                // "count". Unlike VB, there is no switch to the right side.
                string strText = Grammar.GetValue(nNodeStatement);
                if (strText.IndexOf("=") < 1)
                    return false;

                string strProp = strText.Substring(0, strText.IndexOf("="));
                strProp = strProp.Replace("this.", "").Trim();
                foreach (MemberInfo item in typeinfo.Members)
                {
                    if (item.Name.Equals(strProp))
                    {
                        if (item.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
                            return true;
                    }
                }
            }

            return false;
        }
    }
}
