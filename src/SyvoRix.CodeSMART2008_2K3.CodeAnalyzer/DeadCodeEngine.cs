/*
 * Matches the identifier usages found in one method body against that method's locals and
 * parameters and the members of its enclosing type, setting IsUsed on both sides of each match so
 * that members never marked can later be treated as dead. AnalyzeMethod_VB and
 * AnalyzeMethod_CSharp follow the same path. They snapshot candidate members through the
 * predicates, then resolve each usage against locals (VB only), then parameters, then private
 * members, then non-private methods, and finally call TestReturnTypes. Results live only in the
 * IsUsed and ImplementorKind flags of the objects passed in, so a member marked while analyzing
 * one method stays marked for any later call that receives the same TypeInfo.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K3.Globals;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer
{
   /// <summary>
   /// Keeps no fields; every result is written into the flags of the objects handed to its methods.
   /// </summary>
   internal class DeadCodeEngine
   {
      #region private Predicates

      /// <summary>
      /// True for a private member that is still unused, or for any private method whatever its
      /// IsUsed value; the private-member pass still skips entries already marked used.
      /// </summary>
      private bool NotUsedOrMethodPredicate(MemberInfo memberInfo)
      {
         return (memberInfo.IsPrivate && (!memberInfo.IsUsed || memberInfo.Kind == DeadCodeKind.Method));
      }

      /// <summary>
      /// True for every non-private method; non-private members of other kinds are never matched by
      /// usages in this engine.
      /// </summary>
      private bool NotPrivateMethodPredicate(MemberInfo memberInfo)
      {
         return (memberInfo.Kind == DeadCodeKind.Method && !memberInfo.IsPrivate);
      }

      /// <summary>
      /// True only for a private, unused class, enum, interface or struct; any other kind, or a
      /// used or non-private element, gives false. TestReturnTypes uses it to credit nested types
      /// named as a method's return type.
      /// </summary>
      private bool NotUsedOrType(MemberInfo element)
      {
         if (!(element.IsPrivate) || element.IsUsed)
         {
            return false;
         }
         else
         {
            if (element.Kind == DeadCodeKind.Class)
            {
               return true;
            }

            if (element.Kind == DeadCodeKind.Enum)
            {
               return true;
            }

            if (element.Kind == DeadCodeKind.Interface)
            {
               return true;
            }

            if (element.Kind == DeadCodeKind.Struct)
            {
               return true;
            }
         }
         return false;
      }
      #endregion

      /// <summary>
      /// Resolves each VB usage in order: an unqualified name is tried against locals in scope,
      /// then unused parameters, and anything left is tried against private members of typeinfo,
      /// then its non-private methods. With a null typeinfo only locals and parameters are matched
      /// and TestReturnTypes does nothing; a null usages returns at once without calling
      /// TestReturnTypes.
      /// </summary>
      public void AnalyzeMethod_VB(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages, ParamInfoCollection parameters, LocalInfoCollection locals)
      {
         if (usages == null)
         {
            return;
         }

         //Cria ICollection somente com os elementos que são privados e não foram utilizados
         MemberInfoCollection usagePrivateMembers = null;
         // Both lists are snapshots taken before any usage is processed; members marked used
         // during the loop stay in them and are skipped by their IsUsed checks.
         MemberInfoCollection publicMembers       = null;
         if (typeinfo != null)
         {
            usagePrivateMembers = new MemberInfoCollection();
            foreach (MemberInfo miX in typeinfo.Members)
            {
               if (NotUsedOrMethodPredicate(miX))
                  usagePrivateMembers.Add(miX);
            }

            publicMembers = new MemberInfoCollection();
            foreach (MemberInfo miX in typeinfo.Members)
            {
               if (NotPrivateMethodPredicate(miX))
                  publicMembers.Add(miX);
            }
         }

         //Faz a procura dos usos que batem com os membros da classe
         foreach (UsageInfo usage in usages)
         {
            // Only unqualified names can refer to locals or parameters; a usage such as obj.Name
            // goes straight to the member search.
            if (usage.QualifiedString.Length == 0)
            {
               //Se estiver sem qualify, testa com as variáveis locais
               if (locals != null)
               {
                  foreach (LocalInfo varX in locals)
                  {
                     if (!(varX.IsUsed))
                     {
                        // Each local is claimed by at most one usage: once marked it is skipped,
                        // so a second usage of the same name no longer matches it and falls
                        // through to parameters and members.
                        if (this.IsLocalDeclaration(usage, varX))
                        {
                           usage.IsUsed = true;
                           varX.IsUsed  = true;
                           break;
                        }
                     }
                  }
               }

               // A usage matched to a local stops here, so it cannot also mark a parameter or
               // member of the same name.
               if (usage.IsUsed) continue;

               //Se estiver sem qualify, testa com os parametros
               if (parameters != null)
               {
                  foreach (ParamInfo param in parameters)
                  {
                     if (!(param.IsUsed))
                     {
                        // Parameters match on name alone, with the same once-only claiming as
                        // locals.
                        if (usage.Name.Equals(param.Name))
                        {
                           usage.IsUsed = true;
                           param.IsUsed = true;
                           break;
                        }
                     }
                  }
               }

               if (usage.IsUsed) continue;
            }

            if (typeinfo != null)
            {
               //Procura Usos no escopo da classe
               foreach (MemberInfo memberinfo in usagePrivateMembers)
               {
                  if (!(memberinfo.IsUsed))
                  {
                     if (usage.Name.Equals(memberinfo.Name))
                     {
                        // The member must belong to the type being analyzed; same-named private
                        // members from another type go to the else branch below.
                        if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                        {
                           // Unqualified, Me-qualified, or qualified by the type's own short name
                           // all count as a reference to this type's member; for a class named
                           // Order, both Order.Count and Me.Count match a member Count.
                           if (usage.QualifiedString.Length == 0 || usage.QualifiedString.Equals("Me") || usage.QualifiedString.Equals(typeinfo.CodType.Name))
                           {
                              usage.IsUsed       = true;
                              memberinfo.IsUsed  = true;

                              if (memberinfo.Kind == DeadCodeKind.Method)
                              {
                                 if (usage.IsDelegate)
                                 {
                                    memberinfo.ImplementorKind |= ImplementorKind.Event;
                                 }

                                 // With the Overload flag set, the loop continues so every
                                 // not-yet-marked private method of the same name is also marked
                                 // by this one usage; otherwise the first match ends the search.
                                 if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                 {
                                    continue; //Tenta achar overloading
                                 }
                                 break;
                              }
                              else
                              {
                                 if (usage.IsEventRaised && memberinfo.Kind == DeadCodeKind.Event)
                                 {
                                    usage.IsUsed = true;
                                    memberinfo.IsUsed = true;
                                 }
                                 break;
                              }
                           }
                           else
                           {
                              // A usage qualified by something other than Me or the type name can
                              // still name an enum item, as in Colors.Red; other member kinds with
                              // such a qualifier are not matched by this usage.
                              if (memberinfo.Kind == DeadCodeKind.EnumItem)
                              {
                                 string strQualif = string.Empty;
                                 // The qualifier is read from the parse tree as the value of the
                                 // sibling preceding the usage node's grandparent, then compared
                                 // with the name of the enum that declares the item.
                                 strQualif = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(usage.NodeIndex)));

                                 if (strQualif.Length > 0)
                                 {
                                    //Verifica se a qualificação bate com o nome do Enum
                                    CodeVariable cVariable = memberinfo.CodElement as CodeVariable;
                                    // The member's code element is taken as a variable whose
                                    // parent should be the enum; if that parent is not a CodeEnum,
                                    // cEnum is null and nothing is marked.
                                    CodeEnum cEnum = cVariable.Parent as CodeEnum;

                                    if (cEnum != null && cEnum.Name.Equals(strQualif))
                                    {
                                       usage.IsUsed = true;
                                       memberinfo.IsUsed = true;
                                       break;
                                    }
                                 }
                                 // Whether or not the qualifier matched, the search stops at the
                                 // first enum item with this name.
                                 break;
                              }
                           }
                        }
                        else
                        {
                           //Se não for qualificado pela classe atual, mata o membro se ele for privado
                           if (!(usage.QualifiedString.Equals("Me")))
                           {
                              usage.IsUsed       = true;
                              memberinfo.IsUsed  = true;
                           }
                        }
                     }
                  }
               }

               // Non-private methods are searched only when the private pass left the usage
               // unmatched, with the same qualifier rules and overload continuation.
               if (!(usage.IsUsed))
               {
                  //Se ainda não estiver usado, procura membro público
                  foreach (MemberInfo memberinfo in publicMembers)
                  {
                     if (!(memberinfo.IsUsed))
                     {
                        if (usage.Name.Equals(memberinfo.Name))
                        {
                           if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                           {
                              if (usage.QualifiedString.Length == 0 || usage.QualifiedString.Equals("Me") || usage.QualifiedString.Equals(typeinfo.CodType.Name))
                              {
                                 usage.IsUsed       = true;
                                 memberinfo.IsUsed  = true;

                                 if (usage.IsDelegate)
                                 {
                                    memberinfo.ImplementorKind |= ImplementorKind.Event;
                                 }

                                 if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                 {
                                    continue; //Tenta achar overloading
                                 }

                                 break;
                              }
                           }
                        }
                     }
                  }

               }
            }
         }

         // Runs after all usages, so a method's declared return type can credit a nested type even
         // when no usage names it.
         this.TestReturnTypes(typeinfo, ceX);

      }

      /// <summary>
      /// If ceX is a function, marks the first private, unused nested class, enum, interface or
      /// struct whose full name equals the function's return type; for example, a function
      /// returning Outer.Result marks a private nested type whose full name is Outer.Result.
      /// Non-function elements and a null typeinfo change nothing.
      /// </summary>
      private void TestReturnTypes(TypeInfo typeinfo, CodeElement ceX)
      {
         if (typeinfo == null)
         {
            return;
         }

         if (ceX is CodeFunction)
         {
            CodeFunction codFunc = (CodeFunction)ceX;
            foreach (MemberInfo member in typeinfo.Members)
            {
               if (this.NotUsedOrType(member) && codFunc.Type.AsFullName.Equals(member.CodElement.FullName))
               {
                  member.IsUsed = true;
                  break;
               }
            }
         }
      }

      #region AnalyzeMethod_CSharp
      /// <summary>
      /// Follows the same resolution order as AnalyzeMethod_VB, without the local-variable step and
      /// with this in place of Me; enum items are never matched when unqualified here.
      /// </summary>
      public void AnalyzeMethod_CSharp(TypeInfo typeinfo, CodeElement ceX, UsageInfoCollection usages, ParamInfoCollection parameters, LocalInfoCollection locals)
      {
         if (usages == null)
         {
            return;
         }

         //Cria ICollection somente com os elementos que são privados e não foram utilizados
         MemberInfoCollection usagePrivateMembers = null;
         MemberInfoCollection publicMembers       = null;
         if (typeinfo != null)
         {
            usagePrivateMembers = new MemberInfoCollection();
            foreach (MemberInfo miX in typeinfo.Members)
            {
               if (NotUsedOrMethodPredicate(miX))
                  usagePrivateMembers.Add(miX);
            }

            publicMembers = new MemberInfoCollection();
            foreach (MemberInfo miX in typeinfo.Members)
            {
               if (NotPrivateMethodPredicate(miX))
                  publicMembers.Add(miX);
            }
         }

         //Faz a procura dos usos que batem com os membros da classe
         foreach (UsageInfo usage in usages)
         {
            if (usage.QualifiedString.Length == 0)
            {
               //Se estiver sem qualify, testa com os parametros
               if (parameters != null)
               {
                  foreach (ParamInfo parameter in parameters)
                  {
                     if (!(parameter.IsUsed))
                     {
                        if (usage.Name.Equals(parameter.Name))
                        {
                           usage.IsUsed     = true;
                           parameter.IsUsed = true;
                           break;
                        }
                     }
                  }
               }

               if (usage.IsUsed) continue;
            }

            if (typeinfo != null)
            {
               //Procura Usos no escopo da classe
               foreach (MemberInfo memberinfo in usagePrivateMembers)
               {
                  if (!(memberinfo.IsUsed))
                  {
                     if (usage.Name.Equals(memberinfo.Name))
                     {
                        if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                        {
                           if (usage.QualifiedString.Length == 0 || usage.QualifiedString.Equals("this") || usage.QualifiedString.Equals(typeinfo.CodType.Name))
                           {
                              if (memberinfo.Kind == DeadCodeKind.EnumItem)
                              {
                                 //Enumeradores tratados a partir da segunda passsagem para evitar conflito com propriedades
                                 continue;
                              }

                              usage.IsUsed      = true;
                              memberinfo.IsUsed = true;
                              if (memberinfo.Kind == DeadCodeKind.Method)
                              {
                                 if (usage.IsDelegate)
                                 {
                                    memberinfo.ImplementorKind |= ImplementorKind.Event;
                                 }

                                 if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                 {
                                    continue; //Tenta achar overloading
                                 }

                                 break;
                              }
                              else
                              {
                                 break;
                              }
                           }
                           else
                           {
                              // Enum items qualified by anything else are handled as in the VB
                              // method: they are matched only when the qualifier equals the
                              // declaring enum's name, and the search stops either way.
                              if (memberinfo.Kind == DeadCodeKind.EnumItem)
                              {
                                 string strQualif = string.Empty;
                                 strQualif = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(usage.NodeIndex)));

                                 if (strQualif.Length > 0)
                                 {
                                    //Verifica se a qualificação bate com o nome do Enum
                                    CodeVariable cVariable = memberinfo.CodElement as CodeVariable;
                                    CodeEnum cEnum = cVariable.Parent as CodeEnum;

                                    if (cEnum != null && cEnum.Name.Equals(strQualif))
                                    {
                                       usage.IsUsed = true;
                                       memberinfo.IsUsed = true;
                                       break; //break pq só deixa existir uma ocorrência
                                    }
                                 }
                                 break;
                              }
                           }
                        }
                        else
                        {
                           //Se não for qualificado pela classe atual, mata o membro se ele for privado
                           if (!(usage.QualifiedString.Equals("this")))
                           {
                              usage.IsUsed      = true;
                              memberinfo.IsUsed = true;
                           }
                        }
                     }
                  }
               }

               if (!(usage.IsUsed))
               {
                  //Se ainda não estiver usado, procura membro público
                  foreach (MemberInfo memberinfo in publicMembers)
                  {
                     // Unlike the private pass, no IsUsed check comes before the name match, so a
                     // non-private method already credited by an earlier usage is matched and
                     // marked again.
                     if (usage.Name.Equals(memberinfo.Name))
                     {
                        if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                        {
                           if (usage.QualifiedString.Length == 0 || usage.QualifiedString.Equals("this") || usage.QualifiedString.Equals(typeinfo.CodType.Name))
                           {
                              usage.IsUsed      = true;
                              memberinfo.IsUsed = true;
                              if (usage.IsDelegate)
                              {
                                 memberinfo.ImplementorKind |= ImplementorKind.Event;
                              }

                              if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                              {
                                 continue; //Tenta achar overloading
                              }

                              break;
                           }
                        }
                     }
                  }

               }
            }
         }

         this.TestReturnTypes(typeinfo, ceX);
      }
      #endregion

      private bool IsLocalDeclaration(UsageInfo usage, LocalInfo var)
      {
         if (!(usage.Name.Equals(var.Name)))
         {
            return false;
         }

         if (usage.Line == var.Line)
         {
            if (usage.Col == var.Col)
            {
               return false;
            }
         }

         if (var.BlockStartLine <= usage.Line && usage.Line <= var.BlockEndLine)
         {
            return true;
         }

         return false;
      }
   }
}
