/*
 * Marks the identifier usages found in one method as matched against that method's locals, its
 * parameters and the members of the enclosing type. It sets IsUsed on both the usage and whatever
 * it matched, so anything left unset can be reported as dead. The VB and C# entry points share one
 * shape: they filter the type's members once with the predicates, then try each usage against
 * locals (VB only), parameters, private members and non-private methods, in that order. A member
 * matches on its exact name plus a qualifier, which may be empty, the self keyword or the type's
 * simple name. Both entry points finish with TestReturnTypes. IsUsed flags live on the MemberInfo
 * objects of typeinfo, so matches made in one call carry into later calls on the same TypeInfo.
 */
using System;
using System.Collections.Generic;

using EnvDTE80;
using EnvDTE;
using VSLangProj;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
	internal class DeadCodeEngine
	{
		/// <summary>
		/// Keeps private members not yet marked used, and private methods whether used or not; the
		/// matching loops still test IsUsed on each entry.
		/// </summary>
		private bool NotUsedOrMethodPredicate(MemberInfo memberInfo)
		{
			return (memberInfo.IsPrivate && (!memberInfo.IsUsed || memberInfo.Kind == DeadCodeKind.Method));
		}

		/// <summary>
		/// Selects methods that are not private, used or not; these are tried only when no private
		/// member has claimed the usage.
		/// </summary>
		private bool NotPrivateMethodPredicate(MemberInfo memberInfo)
		{
			return (memberInfo.Kind == DeadCodeKind.Method && !memberInfo.IsPrivate);
		}

		/// <summary>
		/// FindAll runs with this filter once per usage. A local or parameter that is already
		/// marked used is therefore skipped, and a later usage of the same name falls through to
		/// the member lists.
		/// </summary>
		private bool NotUsedPredicate(IElement element)
		{
			return !element.IsUsed;
		}

		/// <summary>
		/// True only for a private, unused class, enum, interface or struct; TestReturnTypes uses
		/// it to collect the types that a function's return type can mark as used.
		/// </summary>
		private bool NotUsedOrType(MemberInfo element)
		{
			bool flagResult;

			if (element.IsPrivate && !element.IsUsed)
			{
				if (element.Kind == DeadCodeKind.Class)
				{
					flagResult = true;
				}
				else
					if (element.Kind == DeadCodeKind.Enum)
				{
					flagResult = true;
				}
				else
						if (element.Kind == DeadCodeKind.Interface)
				{
					flagResult = true;
				}
				else
							if (element.Kind == DeadCodeKind.Struct)
				{
					flagResult = true;
				}
				else
				{
					flagResult = false;
				}
			}
			else
			{
				flagResult = false;
			}

			return flagResult;
		}

		/// <summary>
		/// Resolves every usage of one VB method. A null usages list returns at once, without
		/// calling TestReturnTypes. A null typeinfo skips all member matching, but locals and
		/// parameters are still resolved.
		/// </summary>
		public void AnalyzeMethod_VB(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
		{
			System.Collections.Generic.List<MemberInfo> listPrivateMembers = null;
			System.Collections.Generic.List<MemberInfo> listNonPrivateMethods = null;

			if (usages == null)
			{
				return;
			}

			if (typeinfo != null)
			{
				listPrivateMembers = typeinfo.Members.FindAll(NotUsedOrMethodPredicate);
				listNonPrivateMethods = typeinfo.Members.FindAll(NotPrivateMethodPredicate);
			}

			foreach (UsageInfo usage in usages)
			{
				// Only a bare name can be a local or a parameter; a usage such as obj.Name has a
				// non-empty QualifiedString and goes straight to the member lists.
				if (usage.QualifiedString.Length == 0)
				{
					if (locals != null)
					{
						foreach (LocalInfo local in locals.FindAll(NotUsedPredicate))
						{
							// IsLocalDeclaration rejects the declaration itself, so a local counts
							// as used only when it is referenced elsewhere in its block.
							if (IsLocalDeclaration(usage, local))
							{
								usage.IsUsed = true;
								local.IsUsed = true;
								break;
							}
						}
					}

					if (usage.IsUsed)
					{
						continue;
					}

					if (parameters != null)
					{
						foreach (ParamInfo param in parameters.FindAll(NotUsedPredicate))
						{
							if (usage.Name.Equals(param.Name))
							{
								usage.IsUsed = true;
								param.IsUsed = true;
								break;
							}
						}
					}

					if (usage.IsUsed)
					{
						continue;
					}
				}

				// When typeinfo is null both member lists stay null, so this guard also keeps the
				// loops below off null lists.
				if (typeinfo != null)
				{
					foreach (MemberInfo memberinfo in listPrivateMembers)
					{
						if (!memberinfo.IsUsed && usage.Name.Equals(memberinfo.Name))
						{
							// For a member of this same type, only an unqualified usage, a Me.
							// usage or a TypeName. usage counts. For type Widget with member
							// Count, the usages Count, Me.Count and Widget.Count match, but
							// other.Count does not.
							if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
							{
								if (usage.QualifiedString.Length == 0 ||
									usage.QualifiedString.Equals("Me") ||
									usage.QualifiedString.Equals(typeinfo.CodType.Name))
								{
									// An enum item is never matched by a bare name here, so the
									// search moves on to the next candidate.
									if (memberinfo.Kind == DeadCodeKind.EnumItem)
									{
										continue;
									}

									usage.IsUsed = true;
									memberinfo.IsUsed = true;

									//
									// Delegate Usage Support
									//
									if (memberinfo.Kind == DeadCodeKind.Method)
									{
										if (usage.IsDelegate)
										{
											// A method used as a delegate is flagged as an event
											// implementor in addition to being marked used.
											memberinfo.ImplementorKind |= ImplementorKind.Event;
										}
										if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
										{
											continue;
										}

										break;
									}
									else if (usage.IsEventRaised && memberinfo.Kind == DeadCodeKind.Event)
									{
										usage.IsUsed = true;
										memberinfo.IsUsed = true;
										break;
									}
									break;
								}
								else
								{
									// For a qualified enum item, the text of the node just before
									// the usage's grandparent is compared with the name of the
									// item's parent CodeEnum. For Color.Red, the item Red of enum
									// Color is marked. Either way the search stops at the first
									// enum item whose name matches.
									if (memberinfo.Kind == DeadCodeKind.EnumItem) //MD_API_927
									{
										string enumName = string.Empty;
										enumName = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(usage.NodeIndex)));
										if (enumName.Length > 0)
										{
											CodeVariable cv = memberinfo.CodElement as CodeVariable;
											EnvDTE.CodeEnum enc = cv.Parent as CodeEnum;
											if (enc != null && enc.Name.Equals(enumName))
											{
												usage.IsUsed = true;
												memberinfo.IsUsed = true;
												break;
											}
										}
										break;
									}
								}

							}
							else
							{
								//
								// when Me.XXX is used outside the type
								// consider it used.
								//
								if (!usage.QualifiedString.Equals("Me"))
								{
									// No break follows, so one usage can mark several same-named
									// members declared in other types.
									usage.IsUsed = true;
									memberinfo.IsUsed = true;
								}
							}

						}
					}

					// Non-private methods are tried only when no private member claimed the usage.
					if (!usage.IsUsed)
					{
						foreach (MemberInfo memberinfo in listNonPrivateMethods)
						{
							if (!memberinfo.IsUsed && usage.Name.Equals(memberinfo.Name) && memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
							{
								if (usage.QualifiedString.Length == 0 ||
									usage.QualifiedString.Equals("Me") ||
									usage.QualifiedString.Equals(typeinfo.CodType.Name))
								{
									usage.IsUsed = true;
									memberinfo.IsUsed = true;

									//
									// Delegate Usage Support
									//
									if (usage.IsDelegate)
									{
										memberinfo.ImplementorKind |= ImplementorKind.Event;
									}
									if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
									{
										continue;
									}

									break;
								}
							}
						}
					}
				}
			}

			// Runs whether or not any usage matched; it returns at once when typeinfo is null.
			TestReturnTypes(typeinfo, ceX);
		}

		/// <summary>
		/// When ceX is a function, marks as used the first private unused nested type whose full
		/// name equals the function's return type. A private Result type returned by some function
		/// is therefore not reported as dead.
		/// </summary>
		private void TestReturnTypes(TypeInfo typeinfo, CodeElement ceX)
		{
			System.Collections.Generic.List<MemberInfo> listNoPrivateTypes = null;

			if (typeinfo == null)
			{
				return;
			}

			if (ceX is CodeFunction)
			{
				CodeFunction cf = ceX as CodeFunction;
				listNoPrivateTypes = typeinfo.Members.FindAll(NotUsedOrType);
				foreach (MemberInfo member in listNoPrivateTypes)
				{
					if (cf.Type.AsFullName.Equals(member.CodElement.FullName))
					{
						member.IsUsed = true;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Mirrors AnalyzeMethod_VB with 'this' in place of Me; an unqualified usage is matched
		/// against parameters by name before any member list.
		/// </summary>
		public void AnalyzeMethod_CSharp(
			TypeInfo typeinfo,
			CodeElement ceX,
			List<UsageInfo> usages,
			List<ParamInfo> parameters,
			List<LocalInfo> locals
			)
		{
			System.Collections.Generic.List<MemberInfo> listPrivateMembers = null;
			System.Collections.Generic.List<MemberInfo> listNonPrivateMethods = null;

			if (usages == null)
			{
				return;
			}

			if (typeinfo != null)
			{
				listPrivateMembers = typeinfo.Members.FindAll(NotUsedOrMethodPredicate);
				listNonPrivateMethods = typeinfo.Members.FindAll(NotPrivateMethodPredicate);
			}

			foreach (UsageInfo usage in usages)
			{
				if (usage.QualifiedString.Length == 0 && parameters != null)
				{
					foreach (ParamInfo param in parameters.FindAll(NotUsedPredicate))
					{
						if (usage.Name.Equals(param.Name))
						{
							usage.IsUsed = true;
							param.IsUsed = true;
							break;
						}
					}
				}

				if (usage.IsUsed)
				{
					continue;
				}

				if (typeinfo != null)
				{
					foreach (MemberInfo memberinfo in listPrivateMembers)
					{
						if (!memberinfo.IsUsed && usage.Name.Equals(memberinfo.Name))
						{
							if (memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
							{
								if (usage.QualifiedString.Length == 0 ||
									usage.QualifiedString.Equals("this") ||
									usage.QualifiedString.Equals(typeinfo.CodType.Name))
								{
									if (memberinfo.Kind == DeadCodeKind.EnumItem)
									{
										continue;
									}

									usage.IsUsed = true;
									memberinfo.IsUsed = true;

									//
									// Delegate Usage Support
									//
									if (memberinfo.Kind == DeadCodeKind.Method)
									{
										if (usage.IsDelegate)
										{
											memberinfo.ImplementorKind |= ImplementorKind.Event;
										}
										if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
										{
											continue;
										}

										break;
									}
									break;
								}
								else
								{
									if (memberinfo.Kind == DeadCodeKind.EnumItem) //MD_API_927
									{
										string enumName = string.Empty;
										enumName = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(usage.NodeIndex)));
										if (enumName.Length > 0)
										{
											CodeVariable cv = memberinfo.CodElement as CodeVariable;
											EnvDTE.CodeEnum enc = cv.Parent as CodeEnum;
											if (enc != null && enc.Name.Equals(enumName))
											{
												usage.IsUsed = true;
												memberinfo.IsUsed = true;
												break;
											}
										}
										break;
									}
								}
							}
							else
							{
								//
								// when 'this'.XXX is used outside the type
								// consider it used.
								//

								if (!usage.QualifiedString.Equals("this"))
								{
									usage.IsUsed = true;
									memberinfo.IsUsed = true;
								}
							}

						}
					}

					if (!usage.IsUsed)
					{
						foreach (MemberInfo memberinfo in listNonPrivateMethods)
						{
							// This loop does not require the method to be unused, so a non-private
							// method that is already marked still claims the usage and stops the
							// search.
							if (usage.Name.Equals(memberinfo.Name)
								&& memberinfo.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
							{
								if (usage.QualifiedString.Length == 0 ||
									usage.QualifiedString.Equals("this") ||
									usage.QualifiedString.Equals(typeinfo.CodType.Name))
								{
									usage.IsUsed = true;
									memberinfo.IsUsed = true;

									//
									// Delegate Usage Support
									//
									if (usage.IsDelegate)
									{
										memberinfo.ImplementorKind |= ImplementorKind.Event;
									}
									if ((memberinfo.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
									{
										continue;
									}

									break;
								}
							}
						}
					}
				}
			}

			TestReturnTypes(typeinfo, ceX);
		}

		private bool IsLocalDeclaration(UsageInfo usage, LocalInfo var)
		{
			bool result = false;

			if (usage.Name.Equals(var.Name))
			{
				if (usage.Line == var.Line && usage.Col == var.Col)
				{
					result = false;
				}
				else
				{
					if (var.BlockStartLine <= usage.Line && usage.Line <= var.BlockEndLine)
					{
						result = true;
					}
				}
			}

			return result;
		}
	}
}
