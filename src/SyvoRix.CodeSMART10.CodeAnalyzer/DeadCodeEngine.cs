/*
 * Marks usages, locals, parameters and members of a type as used by matching each name referenced
 * in one method body against them. Whatever still has IsUsed false after every method has been
 * analyzed is left as dead code. The VB and C# entry points share one flow: filter the type's
 * members with the private predicates, then try each usage against locals (VB only), then
 * parameters, then unused private members, and last non-private methods. The IsUsed flags and
 * ImplementorKind bits are set in place on the passed-in objects, so calls for successive methods
 * of the same type build on each other. Each entry point ends with TestReturnTypes.
 */
using System;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART10.CodeAnalyzer
{
    internal class DeadCodeEngine
    {
        /// <summary>
        /// Keeps private members that are still unused, plus every private method whatever its
        /// flag. A private field already marked used is dropped, but a used private method stays in
        /// the list and is skipped later by the item.IsUsed check.
        /// </summary>
        private bool NotUsedOrMethodPredicate(MemberInfo memberInfo)
        {
            return ((memberInfo.IsPrivate) && ((!memberInfo.IsUsed) || (memberInfo.Kind == DeadCodeKind.Method)));
        }

        /// <summary>
        /// Keeps non-private methods, used or not. They are matched only when no local, parameter
        /// or private member has claimed the usage.
        /// </summary>
        private bool NotPrivateMethodPredicate(MemberInfo memberInfo)
        {
            return ((memberInfo.Kind == DeadCodeKind.Method) && (!memberInfo.IsPrivate));
        }

        /// <summary>
        /// Locals and parameters both pass through IElement, so one predicate trims either list to
        /// the elements no earlier usage has matched.
        /// </summary>
        private bool NotUsedPredicate(IElement element)
        {
            return (!element.IsUsed);
        }

        /// <summary>
        /// True only for private, unused classes, enums, interfaces or structs. These are the
        /// candidates TestReturnTypes can mark through a method's return type.
        /// </summary>
        private bool NotUsedOrType(MemberInfo element)
        {
            if (element.IsPrivate && !element.IsUsed)
            {
                if (element.Kind == DeadCodeKind.Class)
                    return true;
                if (element.Kind == DeadCodeKind.Enum)
                    return true;
                if (element.Kind == DeadCodeKind.Interface)
                    return true;
                if (element.Kind == DeadCodeKind.Struct)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// VB entry point. A null usages list ends the call before the return-type test runs. A
        /// null typeinfo limits matching to locals and parameters.
        /// </summary>
        public void AnalyzeMethod_VB(TypeInfo typeinfo, EnvDTE.CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (usages == null)
                return;

            // These stay null when typeinfo is null. The typeinfo check before the member loops
            // keeps them from being enumerated.
            List<MemberInfo> unusedPrivates = null;
            List<MemberInfo> methods = null;

            if (typeinfo != null)
            {
                unusedPrivates = typeinfo.Members.FindAll(this.NotUsedOrMethodPredicate);
                methods = typeinfo.Members.FindAll(this.NotPrivateMethodPredicate);
            }

            foreach (UsageInfo use in usages)
            {
                // An unqualified name may be a local or a parameter. A qualified one, such as
                // "Me.x", goes straight to member matching.
                if (use.QualifiedString.Length == 0)
                {
                    if (locals != null)
                    {
                        // The list is rebuilt for each usage, so a local claimed by an earlier
                        // usage is no longer a candidate.
                        List<LocalInfo> unusedLocals = locals.FindAll(this.NotUsedPredicate);
                        foreach (LocalInfo local in unusedLocals)
                        {
                            if (IsLocalDeclaration(use, local))
                            {
                                use.IsUsed = true;
                                local.IsUsed = true;
                                break;
                            }
                        }
                    }

                    // Locals are tried before parameters, so when a local and a parameter share a
                    // name, the local claims the usage.
                    if (use.IsUsed)
                        continue;

                    if (parameters != null)
                    {
                        List<ParamInfo> unusedParams = parameters.FindAll(this.NotUsedPredicate);
                        foreach (ParamInfo param in unusedParams)
                        {
                            if (use.Name.Equals(param.Name))
                            {
                                use.IsUsed = true;
                                param.IsUsed = true;
                                break;
                            }
                        }
                    }

                    if (use.IsUsed)
                        continue;
                }


                if (typeinfo == null)
                    continue;

                foreach (MemberInfo item in unusedPrivates)
                {
                    if (item.IsUsed)
                        continue;

                    if (!use.Name.Equals(item.Name))
                        continue;

                    // For a member declared on the analyzed type, a match needs the usage to be
                    // unqualified, qualified by "Me", or qualified by the type's own name.
                    if (item.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                    {
                        if (use.QualifiedString.Length == 0 || 
                            use.QualifiedString.Equals("Me") ||
                            use.QualifiedString.Equals(typeinfo.CodType.Name))
                        {
                            // An enum item is never matched by its bare name here. It stays
                            // unmarked until a usage qualified by its enum's name reaches the enum
                            // check below.
                            if (item.Kind == DeadCodeKind.EnumItem)
                                continue;

                            use.IsUsed = true;
                            item.IsUsed = true;
                            if (item.Kind == DeadCodeKind.Method)
                            {
                                if (use.IsDelegate)
                                    item.ImplementorKind |= ImplementorKind.Event;

                                // For an overloaded method, continue replaces break, so the loop
                                // keeps going. One usage then marks every unused private overload
                                // of that name, because the name alone cannot tell which overload
                                // is meant.
                                if ((item.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                {
                                    continue;
                                }
                            }
                            else
                            {
                                if (use.IsEventRaised)
                                {
                                    if (item.Kind == DeadCodeKind.Event)
                                    {
                                        use.IsUsed = true;
                                        item.IsUsed = true;
                                    }
                                }
                            }
                            break;
                        }

                        // Reached when the qualifier is neither empty, "Me" nor the type name.
                        // Only enum items are examined further; other members move on to the next
                        // candidate.
                        if (item.Kind != DeadCodeKind.EnumItem)
                            continue;

                        string strUsedEnum = String.Empty;

                        // Reads the node just before the usage's grandparent in the parse tree and
                        // compares its text with the name of the enum that owns the item. For
                        // example, "Color" would match an item of enum Color. An empty value
                        // leaves the item unmarked.
                        strUsedEnum = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(use.NodeIndex)));
                        if (strUsedEnum.Length > 0)
                        {
                            EnvDTE.CodeEnum enumUsed = ((item.CodElement as EnvDTE.CodeVariable).Parent as EnvDTE.CodeEnum);
                            if (enumUsed != null && enumUsed.Name.Equals(strUsedEnum))
                            {
                                use.IsUsed = true;
                                item.IsUsed = true;
                            }
                        }
                        // The loop stops here whether or not the enum names matched, so same-named
                        // items in other enums are not tried for this usage.
                        break;
                    }
                    else
                    {
                        // se per caso viene assegnato un override dalla costruzione della information lo marco come used
                        if (!use.QualifiedString.Equals("Me"))
                        {
                            // This handles a member whose AnalyzedType differs from the analyzed
                            // type. Any usage not qualified by "Me" marks it, and the loop does
                            // not break, so one usage can mark several such members.
                            use.IsUsed = true;
                            item.IsUsed = true;
                        }
                    }
                }
                // Non-private methods are tried only when nothing earlier claimed the usage.
                if (!use.IsUsed)
                {
                    foreach (MemberInfo item in methods)
                    {
                        if (item.IsUsed)
                            continue;

                        if (!use.Name.Equals(item.Name))
                            continue;

                        if (item.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                        {
                            if (use.QualifiedString.Length == 0 || 
                                use.QualifiedString.Equals("Me") ||
                                use.QualifiedString.Equals(typeinfo.CodType.Name))
                            {
                                use.IsUsed = true;
                                item.IsUsed = true;
                                if (use.IsDelegate)
                                    item.ImplementorKind |= ImplementorKind.Event;

                                // As in the private loop, an overloaded method keeps the loop
                                // running so that every same-named overload gets marked.
                                if ((item.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                {
                                    continue;
                                }
                                break;
                            }
                        }
                    }
                }
            }

            // prima di concludere testo il tipo di ritorno
            TestReturnTypes(typeinfo, ceX);
        }

        /// <summary>
        /// Marks at most one unused private type: the first whose full name equals the full name of
        /// the method's return type. It does nothing when typeinfo is null or ceX is not a
        /// CodeFunction.
        /// </summary>
        private void TestReturnTypes(TypeInfo typeinfo, EnvDTE.CodeElement ceX)
        {
            if (typeinfo == null)
                return;

            EnvDTE.CodeFunction cfX = ceX as EnvDTE.CodeFunction;
            if (cfX != null)
            {
                List<MemberInfo> members = typeinfo.Members.FindAll(this.NotUsedOrType);
                foreach (MemberInfo item in members)
                {
                    if (cfX.Type.AsFullName.Equals(item.CodElement.FullName))
                    {
                        item.IsUsed = true;
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// C# counterpart of AnalyzeMethod_VB, with "this" in place of "Me". The locals argument is
        /// never read, so locals are not matched. There is no event-raise branch.
        /// </summary>
        public void AnalyzeMethod_CSharp(TypeInfo typeinfo, EnvDTE.CodeElement ceX, List<UsageInfo> usages, List<ParamInfo> parameters, List<LocalInfo> locals)
        {
            if (usages == null)
                return;

            List<MemberInfo> unusedPrivates = null;
            List<MemberInfo> methods = null;

            if (typeinfo != null)
            {
                unusedPrivates = typeinfo.Members.FindAll(this.NotUsedOrMethodPredicate);
                methods = typeinfo.Members.FindAll(this.NotPrivateMethodPredicate);
            }

            foreach (UsageInfo use in usages)
            {
                // Parameters are tried only for unqualified usages and only if a parameter list
                // was supplied.
                if (use.QualifiedString.Length == 0 && parameters != null)
                {
                    List<ParamInfo> unusedParams = parameters.FindAll(this.NotUsedPredicate);
                    foreach (ParamInfo param in unusedParams)
                    {
                        if (use.Name.Equals(param.Name))
                        {
                            use.IsUsed = true;
                            param.IsUsed = true;
                            break;
                        }
                    }
                }

                if (use.IsUsed)
                    continue;

                if (typeinfo == null)
                    continue;

                foreach (MemberInfo item in unusedPrivates)
                {
                    if (item.IsUsed)
                        continue;
                    
                    if (!use.Name.Equals(item.Name))
                        continue;

                    if (item.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                    {
                        if (use.QualifiedString.Length == 0 || 
                            use.QualifiedString.Equals("this") ||
                            use.QualifiedString.Equals(typeinfo.CodType.Name))
                        {
                            if (item.Kind == DeadCodeKind.EnumItem)
                                continue;

                            use.IsUsed = true;
                            item.IsUsed = true;
                            if (item.Kind == DeadCodeKind.Method)
                            {
                                if (use.IsDelegate)
                                    item.ImplementorKind |= ImplementorKind.Event;

                                if ((item.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                {
                                    continue;
                                }
                            }
                            break;
                        }

                        if (item.Kind != DeadCodeKind.EnumItem)
                            continue;

                        string strUsedEnum = String.Empty;

                        strUsedEnum = Grammar.GetValue(Grammar.GetPrevSibling(Grammar.GetGrandParent(use.NodeIndex)));
                        if (strUsedEnum.Length > 0)
                        {
                            EnvDTE.CodeEnum enumUsed = ((item.CodElement as EnvDTE.CodeVariable).Parent as EnvDTE.CodeEnum);
                            if (enumUsed != null && enumUsed.Name.Equals(strUsedEnum))
                            {
                                use.IsUsed = true;
                                item.IsUsed = true;
                            }
                        }
                        break;
                    }
                    else
                    {
                        // se per caso viene assegnato un override dalla costruzione della information lo marco come used
                        if (!use.QualifiedString.Equals("this"))
                        {
                            use.IsUsed = true;
                            item.IsUsed = true;
                        }
                    }
                }

                if (!use.IsUsed)
                {
                    // Unlike the VB loop, this one does not skip items already marked used. A
                    // method matched by an earlier usage can therefore claim a later usage again.
                    foreach (MemberInfo item in methods)
                    {
                        if (!use.Name.Equals(item.Name))
                            continue;

                        if (item.AnalyzedType.FullName.Equals(typeinfo.CodType.FullName))
                        {
                            if (use.QualifiedString.Length == 0 || 
                                use.QualifiedString.Equals("this") ||
                                use.QualifiedString.Equals(typeinfo.CodType.Name))
                            {
                                use.IsUsed = true;
                                item.IsUsed = true;
                                if (use.IsDelegate)
                                    item.ImplementorKind |= ImplementorKind.Event;

                                if ((item.ImplementorKind & ImplementorKind.Overload) == ImplementorKind.Overload)
                                {
                                    continue;
                                }
                                break;
                            }
                        }
                    }
                }
            }

            TestReturnTypes(typeinfo, ceX);
        }

        private bool IsLocalDeclaration(UsageInfo usage, LocalInfo var)
        {
            if (!usage.Name.Equals(var.Name))
                return false;

            if ((usage.Line == var.Line) && (usage.Col == var.Col))
                return false;

            if ((var.BlockStartLine <= usage.Line) && (usage.Line <= var.BlockEndLine))
                return true;

            return false;
        }
    }
}
