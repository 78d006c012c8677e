using System;
using System.Windows.Forms;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
    /// <summary>
    /// Flags ordinary methods whose body is a single statement that returns or assigns a field of
    /// the type, so they act like a property.
    /// </summary>
    internal class MethodSeemsPropertyEngine
    {
        #region AnalyzeMethod_VB
        /// <summary>
        /// Método que determina se um método VB parece propriedade
        /// </summary>
        public bool AnalyzeMethod_VB(TypeInfo typeinfo, CodeElement ceX)
        {
            // ceX must be a CodeFunction; any other element throws InvalidCastException here.
            CodeFunction cFunction = (CodeFunction)ceX;

            //Verifica assinatura
            if (cFunction.FunctionKind == vsCMFunction.vsCMFunctionConstructor) return false;
            // Constructors and property accessors are left alone because they are meant to touch
            // fields directly.
            if (cFunction.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cFunction.FunctionKind == vsCMFunction.vsCMFunctionPropertySet) return false;

            //Verifica quantidade de statements: só passa com 1 statement
            if (Grammar.Count("Statement") != 1) return false;

            //Prepara busca da regra de Statement
            int nCodeBlock = Grammar.StartSearch("Statement");
            int nFindNext = Grammar.FindNext(nCodeBlock);

            //Só passa se a regra for do tipo Return
            int nChild = Grammar.GetChild(nFindNext);
            // The Return test runs only when the single statement is a ControlFlowStatement whose
            // first child is a ReturnStatement.
            if (Grammar.GetNodeSymbolID(nChild) == VB_SymbolID.ControlFlowStatement)
            {
                nChild = Grammar.GetChild(nChild);
                if (Grammar.GetNodeSymbolID(nChild) == VB_SymbolID.ReturnStatement)
                {
                    //Pega o nome do membro da classe referenciado
                    nChild = Grammar.GetChild(nChild);
                    // The return expression must be a bare field name, optionally written as
                    // Me.field; an expression such as a + b matches no member.
                    string strquaVar = Grammar.GetValue(nChild);
                    // Empty text means there is no expression, as in a bare Return.
                    if (strquaVar.Length == 0) return false;

                    //tira o prefixo do "me" caso exista
                    strquaVar = strquaVar.Replace("Me.", "");

                    //Tenta encontrar o membro
                    foreach (MemberInfo miX in typeinfo.Members)
                    {
                        // Only fields (vsCMElementVariable) count; returning a property or calling
                        // a method does not.
                        if (miX.Name.Equals(strquaVar) && miX.CodElement.Kind == vsCMElement.vsCMElementVariable)
                        {
                            return true;
                        }
                    }

                }
            }
            else
            {
                //Testa o caso de ser uma atribuição
                string strStatement = Grammar.GetValue(nFindNext);
                //exige pelo menos uma atribuição
                if (strStatement.IndexOf("=") < 1) return false;
                // Takes the text before "=" and drops the character just before it, expected to be
                // the space in "x = y". For "m_a = 5", this gives "m_a".
                string strAssign = strStatement.Substring(0, strStatement.IndexOf("=") - 1).Trim();

                //Se for igual ao nome do método, tenta pegar do outro lado
                if (strAssign.Equals(ceX.Name))
                {
                    // In VB a function can return a value by assigning to its own name, as in Foo
                    // = m_x, so the field is then taken from the right side.
                    strAssign = strStatement.Substring(strStatement.IndexOf("=") + 1).Trim();
                }

                //Tira o me
                strAssign = strAssign.Replace("Me.", "");

                //Tenta encontrar uma variável
                foreach (MemberInfo miX in typeinfo.Members)
                {
                    if (miX.Name.Equals(strAssign) && miX.CodElement.Kind == vsCMElement.vsCMElementVariable)
                    {
                        return true;
                    }
                }
            }

            return false;
        }
        #endregion

        #region AnalyzeMethod_CSharp
        /// <summary>
        /// Verifica se um método C# é parecido com propriedade
        /// </summary>
        public bool AnalyzeMethod_CSharp(TypeInfo typeinfo, CodeElement ceX)
        {
            // ceX must be a CodeFunction; any other element throws InvalidCastException here.
            CodeFunction cFunction = (CodeFunction)ceX;

            //Verifica assinatura
            if (cFunction.FunctionKind == vsCMFunction.vsCMFunctionConstructor) return false;
            if (cFunction.FunctionKind == vsCMFunction.vsCMFunctionPropertyGet || cFunction.FunctionKind == vsCMFunction.vsCMFunctionPropertySet) return false;

            //Verifica quantidade de statements: só passa com 1 statement
            if (Grammar.Count("statement") != 1) return false;

            //Prepara busca da regra de Statement
            int nCodeBlock = Grammar.StartSearch("statement");
            int nFindNext = Grammar.FindNext(nCodeBlock);

            //Só passa se a regra for do tipo Return
            int nChild = Grammar.GetChild(nFindNext);
            // Same check as the VB version, using the C# JumpStatement and ReturnStatement nodes
            // and the lower-case "statement" rule name.
            if (Grammar.GetNodeSymbolID(nChild) == CSharp_SymbolID.JumpStatement)
            {
                nChild = Grammar.GetChild(nChild);
                if (Grammar.GetNodeSymbolID(nChild) == CSharp_SymbolID.ReturnStatement)
                {
                    //Pega o nome do membro da classe referenciado
                    nChild = Grammar.GetChild(nChild);
                    // Only a bare field or this.field counts as a return value here.
                    string strquaVar = Grammar.GetValue(nChild);
                    if (strquaVar.Length == 0) return false;
                    //tira o prefixo do "this" caso exista
                    strquaVar = strquaVar.Replace("this.", "");

                    //Tenta encontrar o membro
                    foreach (MemberInfo miX in typeinfo.Members)
                    {
                        if (miX.Name.Equals(strquaVar) && miX.CodElement.Kind == vsCMElement.vsCMElementVariable)
                        {
                            return true;
                        }
                    }
                }
            }
            else
            {
                //Testa o caso de ser uma atribuição
                string strAssign = Grammar.GetValue(nFindNext);
                //exige pelo menos uma atribuição
                if (strAssign.IndexOf("=") < 1) return false;
                // Only the left side of "=" is checked, so only methods that set a field qualify,
                // e.g. "this.m_a = value;" gives "m_a". The character right before "=" is dropped.
                strAssign = strAssign.Substring(0, strAssign.IndexOf("=") - 1);
                //Tira o this
                strAssign = strAssign.Replace("this.", "").Trim();

                //Tenta encontrar uma variável
                foreach (MemberInfo miX in typeinfo.Members)
                {
                    if (miX.Name.Equals(strAssign) && miX.CodElement.Kind == vsCMElement.vsCMElementVariable)
                    {
                        return true;
                    }
                }
            }

            return false;
        }
        #endregion
    }
}
