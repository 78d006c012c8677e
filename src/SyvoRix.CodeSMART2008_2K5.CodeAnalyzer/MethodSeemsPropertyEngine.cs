/*
 * Decides whether a method only reads a variable member of its type, which would make it a
 * candidate for a property. Constructors and property accessors are rejected first. The method's
 * tree in Grammar must then hold exactly one statement. Depending on that statement, either a
 * return expression or one side of its first '=' is stripped of the self prefix and compared with
 * the names of the type's variable members. A match gives true.
 */
using System;

using EnvDTE;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
	class MethodSeemsPropertyEngine
	{

		public bool AnalyzeMethod_VB(TypeInfo typeinfo, CodeElement ceX)
		{
			var codeFunction = (EnvDTE.CodeFunction)ceX;
			if (codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionConstructor) // ignore constructors
				return false;
			if ((codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertyGet) // ignore getters...
				|| (codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertySet)) // and setters
				return false;

			if (Grammar.Count("Statement") != 1) // method must have only single statement
				return false;

			int iTop = Grammar.StartSearch("Statement");
			int iStatement = Grammar.FindNext(iTop);
			int iChildIdx = Grammar.GetChild(iStatement);

			// The return path is Statement, then ControlFlowStatement, then ReturnStatement, then
			// its expression. Return Me.count becomes count and matches a field named count.
			if (Grammar.GetNodeSymbolID(iChildIdx) == VB_SymbolID.ControlFlowStatement)
			{
				iChildIdx = Grammar.GetChild(iChildIdx);
				if (Grammar.GetNodeSymbolID(iChildIdx) == VB_SymbolID.ReturnStatement)
				{
					iChildIdx = Grammar.GetChild(iChildIdx);
					string sReturn = Grammar.GetValue(iChildIdx);
					if (sReturn.Length == 0)
						return false;
					sReturn = sReturn.Replace("Me.", ""); // sometimes member reference contains "Me." prefix...
					foreach (MemberInfo m in typeinfo.Members)
						if (m.Name.Equals(sReturn) && m.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
							return true;
				}
			}
			else // classical getter: return expression in statement
			{
				// The statement is split at its first '='. The left part ends one character before
				// the '=', which drops the space in "Name = x". For "GetX = Me.x", where GetX is
				// the method's name, the right side x is compared; otherwise the left side is.
				string sStatement = Grammar.GetValue(iStatement);
				// A result below 1 rejects both a missing '=' (-1) and an '=' at the very start.
				if (sStatement.IndexOf("=") < 1)
					return false;
				string sTempStmnt = sStatement.Substring(0, sStatement.IndexOf("=") - 1).Trim();
				if (sTempStmnt.Equals(ceX.Name))
				{
					sTempStmnt = sStatement.Substring(sStatement.IndexOf("=") + 1).Trim();
				}
				sTempStmnt = sTempStmnt.Replace("Me.", ""); // sometimes member reference contains "Me." prefix...
				foreach (MemberInfo m in typeinfo.Members)
					if (m.Name.Equals(sTempStmnt) && (m.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable))
						return true;
			}

			return false;
		}

		public bool AnalyzeMethod_CSharp(TypeInfo typeinfo, CodeElement ceX)
		{
			var codeFunction = (EnvDTE.CodeFunction)ceX;
			if (codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionConstructor) // ignore constructors
				return false;
			if ((codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertyGet) // ignore getters...
				|| (codeFunction.FunctionKind == EnvDTE.vsCMFunction.vsCMFunctionPropertySet)) // and setters
				return false;

			if (Grammar.Count("statement") != 1) // method must have only single statement
				return false;
			int iTop = Grammar.StartSearch("statement");
			int iStatement = Grammar.FindNext(iTop);
			int iChildIdx = Grammar.GetChild(iStatement);

			if (Grammar.GetNodeSymbolID(iChildIdx) == CSharp_SymbolID.JumpStatement)
			{
				iChildIdx = Grammar.GetChild(iChildIdx);
				if (Grammar.GetNodeSymbolID(iChildIdx) == CSharp_SymbolID.ReturnStatement)
				{
					iChildIdx = Grammar.GetChild(iChildIdx);
					string sReturn = Grammar.GetValue(iChildIdx);
					if (sReturn.Length == 0)
						return false;
					sReturn = sReturn.Replace("this.", ""); // sometimes member reference contains "this." prefix...
					foreach (MemberInfo m in typeinfo.Members)
						if (m.Name.Equals(sReturn) && m.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable)
							return true;
				}
			}
			else // classical getter: return expression in statement
			{
				// Only the left side of the first '=' is compared, after "this." is removed: for
				// "this.total = x" the name total is looked up.
				string sStatement = Grammar.GetValue(iStatement);
				if (sStatement.IndexOf("=") < 1)
					return false;
				sStatement = sStatement.Substring(0, sStatement.IndexOf("=") - 1);
				sStatement = sStatement.Replace("this.", "").Trim(); // sometimes member reference contains "this." prefix...
				foreach (MemberInfo m in typeinfo.Members)
					if (m.Name.Equals(sStatement) && (m.CodElement.Kind == EnvDTE.vsCMElement.vsCMElementVariable))
						return true;
			}

			return false;
		}
	}
}
