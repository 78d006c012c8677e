/*
 * Analyzes one field code element of a type. The shared Grammar parser first parses the element,
 * then the identifiers it refers to are collected and matching private members of the type are
 * marked as used. Problems are then recorded for accessible mutable fields and for static fields
 * typed as object, a code type or an array. Process_VB and Process_CSharp differ only in how
 * usages are gathered from the parse tree; both then run DeadCode, CheckForPublicVariables and
 * CheckForStaticObjectFields in that order. Problems accumulate in one list across calls until
 * Dispose.
 */
using System;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;
using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
  /// <summary>
  /// Contains all code that belong to the analysis of fields (DeadCode, ...)
  /// </summary>
  /// <remarks>The constructor allocates resources</remarks>
  class FieldEngine : IDisposable
  {
    /// <summary>
    /// Holds the usages from the latest Process call; each call replaces the list.
    /// </summary>
    private List<UsageInfo> m_usages;
    private List<Problem> m_problems;

    public FieldEngine()
    {
      m_usages = new List<UsageInfo>();
      m_problems = new List<Problem>();
    }

    public List<Problem> Problems
    {
      get { return m_problems; }
    }

    /// <summary>
    /// Selects members that are still dead-code candidates: private and not yet marked used.
    /// </summary>
    private bool NotUsedPredicate(MemberInfo element)
    {
      return element.IsPrivate && !element.IsUsed;
    }

    /// <summary>
    /// Like NotUsedPredicate, but limited to classes, enums, interfaces and structs, the kinds
    /// DeadCode matches against a field's declared type.
    /// </summary>
    private bool NotUsedOrType(MemberInfo element)
    {
      if (!(element.IsPrivate && !element.IsUsed))
        return false;

      if (element.Kind == DeadCodeKind.Class)
        return true;

      if (element.Kind == DeadCodeKind.Enum)
        return true;

      if (element.Kind == DeadCodeKind.Interface)
        return true;

      if (element.Kind == DeadCodeKind.Struct)
        return true;

      return false;
    }

    /// <summary>
    /// Analyzes fields
    /// </summary>
    /// <param name="typeinfo"></param>
    /// <param name="ceX"></param>
    public void Process_VB(TypeInfo typeinfo, CodeElement ceX)
    {
        // Parse must run first, because AddUsages_VB reads the tree that Grammar holds from this
        // call.
        Grammar.Parse(ceX);
        m_usages = AddUsages_VB(ceX);
        DeadCode(typeinfo, ceX, m_usages);
        CheckForPublicVariables(typeinfo, ceX);
        CheckForStaticObjectFields(typeinfo, ceX);
    }

    /// <summary>
    /// Searches for static objects within the specified type.
    /// </summary>
    /// <param name="typeinfo"></param>
    /// <param name="ceX"></param>
    private void CheckForStaticObjectFields(TypeInfo typeinfo, CodeElement ceX)
    {
        // A problem is reported only for shared, non-constant fields whose type is object, a code
        // type or an array; fields of other types return before reaching the report.
        if (Options.PotentialProblems.StaticObjectFields == false)
            return;

        MemberInfo mi = typeinfo.GetMemberInfo(ceX);
        if (mi == null)
            return;

        if (!mi.IsShared)
            return;

        if (mi.IsConstant)
            return;

        CodeVariable cv = (CodeVariable)ceX;
        if (cv.Type.TypeKind != vsCMTypeRef.vsCMTypeRefObject && cv.Type.TypeKind != vsCMTypeRef.vsCMTypeRefCodeType && cv.Type.TypeKind != vsCMTypeRef.vsCMTypeRefArray)
            return;

        // The problem holds a copy of the member, which starts with IsUsed false and its positions
        // not yet read.
        MemberInfo newmi = new MemberInfo(mi);
        Problem p = new Problem(newmi, CategoryKind.PotentialProblems, 8);
        m_problems.Add(p);

       
    }


    private List<UsageInfo> AddUsages_VB(CodeElement ceX)
    {
        List<UsageInfo> usages = new List<UsageInfo>();
        UsageInfo ui;
        int iParent;
        int id;

        // Every VB token becomes a usage except a variable name whose grandparent's grandparent is
        // a VariableDeclarator, which is a declared name rather than a reference. Tokens under
        // qualified reference terms also carry their qualified string.
        List<int> tokens = Grammar.FindAll("vbnet_token");
        foreach (int index in tokens)
        {
            ui = null;

            iParent = Grammar.GetGrandParent(index);

            id = Grammar.GetNodeSymbolID(iParent);
            if (id == VB_SymbolID.QualRefFirstTerm)
            {
                ui = new UsageInfo(ceX, index);
                ui.QualifiedString = Grammar.GetQualifiedString(index);
            }
            else if (id == VB_SymbolID.QualRefTerm)
            {
                ui = new UsageInfo(ceX, index);
                ui.QualifiedString = Grammar.GetQualifiedString(index);
            }
            else if (id == VB_SymbolID.VariableName)
            {
                if (Grammar.GetNodeSymbolID(Grammar.GetGrandParent(iParent)) != VB_SymbolID.VariableDeclarator)
                    ui = new UsageInfo(ceX, index);
            }
            else
            {
                ui = new UsageInfo(ceX, index);
            }

            if (ui != null)
                usages.Add(ui);
        }

        return usages;
    }

    /// <summary>
    /// Analyzes fields
    /// </summary>
    /// <param name="typeinfo"></param>
    /// <param name="ceX"></param>
    public void Process_CSharp(TypeInfo typeinfo, CodeElement ceX)
    {
        Grammar.Parse(ceX);
        m_usages = AddUsages_CSharp(ceX);
        DeadCode(typeinfo, ceX, m_usages);
        CheckForPublicVariables(typeinfo, ceX);
        CheckForStaticObjectFields(typeinfo, ceX);
    }

    private List<UsageInfo> AddUsages_CSharp(CodeElement ceX)
    {
        List<UsageInfo> usages = new List<UsageInfo>();
        UsageInfo ui;

        // Unlike the VB path, only identifiers inside a qualified reference expression are
        // collected, each with its qualified string.
        List<int> tokens = Grammar.FindAll("identifier");
        foreach (int index in tokens)
        {
            ui = null;

            if (Grammar.IsChildOf(index, CSharp_SymbolID.QualRefExpression))
            {
                ui = new UsageInfo(ceX, index);
                ui.QualifiedString = Grammar.GetQualifiedString(index);
            }

            if (ui != null)
                usages.Add(ui);
        }

        return usages;
    }

    private void DeadCode(TypeInfo typeinfo, CodeElement ceX, List<UsageInfo> usages)
    {
      if (!Options.DeadCode.Analyze)
        return;

      // Each usage marks at most one member, the first private unused member with the same
      // case-sensitive name. FindAll is re-run for every usage, so a member already marked is not
      // matched again. For example, two usages named Foo against two private members named Foo
      // mark both of them, in list order.
      foreach(UsageInfo ui in usages)
        foreach(MemberInfo mi in typeinfo.Members.FindAll(NotUsedPredicate))
          if (ui.Name.Equals(mi.Name))
          {
            mi.IsUsed = true;
            break;
          }

      // For a field, its declared type counts as a use of the private type member whose full name
      // matches it exactly.
      CodeVariable cv = ceX as CodeVariable;
      if (cv != null)
      {
        foreach (MemberInfo mi in typeinfo.Members.FindAll(NotUsedOrType))
        {
          if (cv.Type.AsFullName.Equals(mi.CodElement.FullName))
          {
            mi.IsUsed = true;
            break;
          }
        }
      }
    }

    /// <summary>
    /// Reports all public fields in a public type to the user (refactor to correct property)
    /// </summary>
    /// <param name="typeinfo"></param>
    /// <param name="ceX"></param>
    private void CheckForPublicVariables(TypeInfo typeinfo, CodeElement ceX)
    {
        if (Options.PotentialProblems.PublicFields == false)
            return;

        // Microsoft deployment tools don't need to get nagging around with this.
        try
        {
            // If the generated-by-tool check throws, the check continues as if the file were not
            // generated.
            if (Utils.IsGeneratedByATool(ceX.ProjectItem))
                return;
        }
        catch
        {
        }


        CodeVariable2 cv2 = ceX as CodeVariable2;
        if (cv2 == null)
            return;

        // Public, ProjectOrProtected and Protected access all count as visible outside the type.
        // Each flag is tested as a bit mask, so combined access values also match.
        bool isPublicInScope = false;
        isPublicInScope = (cv2.Access & vsCMAccess.vsCMAccessPublic) == vsCMAccess.vsCMAccessPublic;
        if (!isPublicInScope)
            isPublicInScope = (cv2.Access & vsCMAccess.vsCMAccessProjectOrProtected) == vsCMAccess.vsCMAccessProjectOrProtected;
        if (!isPublicInScope)
            isPublicInScope = (cv2.Access & vsCMAccess.vsCMAccessProtected) == vsCMAccess.vsCMAccessProtected;
        if (!isPublicInScope)
            return;

        // Constants and read-only fields are skipped because they cannot be reassigned after
        // initialization.
        if (cv2.IsConstant || cv2.ConstKind == vsCMConstKind.vsCMConstKindReadOnly)
            return;


        MemberInfo mi = typeinfo.GetMemberInfo(ceX);
        if (mi == null)
            return;

        // Shared fields are reported only when the option for statics is enabled.
        if (!Options.PotentialProblems.PublicFieldsReportStatics && mi.IsShared)
        {
            return;

        }
            
        // Only fields of classes are reported; fields of structs and other type kinds pass the
        // checks above but add no problem.
        if (typeinfo.CodType.Kind == vsCMElement.vsCMElementClass)
        {
            if (!mi.IsConstant)
            {
                MemberInfo newmi = new MemberInfo(mi);
                Problem p = new Problem(newmi, CategoryKind.PotentialProblems, 1);
                m_problems.Add(p);
            }
        }
    }


    #region IDisposable Members

    /// <summary>
    /// Releases resources
    /// </summary>
    public void Dispose()
    {
      // After this, Problems returns null, so the list must be read before disposing.
      m_usages = null;
      m_problems = null;
    }

    #endregion
  }
}
