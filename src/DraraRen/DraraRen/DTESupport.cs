/*
 * Declares a depth enum and a COM interop class of helpers that work on EnvDTE objects. The
 * helpers check project and document languages, return a line-comment prefix and a file type, and
 * build member or class information. That information comes either from a TextDocument with an
 * EditPoint or from a DTE2 alone. Every method is extern and is carried out by the registered COM
 * component.
 */
using EnvDTE;
using EnvDTE80;
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DraraRen {
#region Enums
    /// <summary>
    /// The values are not consecutive and rise from namespaces to fields (110, 115, 120, 130, 140),
    /// so ordered comparisons keep that sequence.
    /// </summary>
    [Guid("FB85AE4F-B4C5-4C7B-9B2E-6D2F146690E8")]
    public enum CEFP_MaxDepth : int {
        depthNamespaces = 110,
        depthClasses    = 115,
        depthTypes      = 120,
        depthMethods    = 130,
        depthFields     = 140
    }
#endregion

#region The CDTESupport class.
    /// <summary>
    /// FAppObject and FPreDeclId mark this as an application object with a predeclared instance, so
    /// COM clients can call its members without creating an instance first.
    /// </summary>
    [Guid("EC3287D9-CFEC-4E43-AB86-370004902214"),
     ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
    [ComImport]
    public class CDTESupportClass : _CDTESupport, CDTESupport {
        /// <summary>
        /// Omitting the optional arguments checks against dlVBOrCsharpOrCpp with ShowMsgBox passed
        /// as true. Both optional arguments are by ref, so the component can change them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern bool IsProjLangOK(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref Project oProject,
            [In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowMsgBox);

        /// <summary>
        /// Takes the same optional language and ShowMsgBox defaults as IsProjLangOK, applied to a
        /// Document.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern bool IsDocLangOK(
            [MarshalAs(UnmanagedType.Interface)] ref Document oDocument,
            [In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowMsgBox);

        /// <summary>
        /// Returns a BSTR string and takes the same optional pair of arguments as the two language
        /// checks above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DocumentLanguage(
            [In, MarshalAs(UnmanagedType.Interface)] Document docX,
            [In, Out, Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowMsgBox);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LangLineCommentPrefix(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref Document oDocument);

        /// <summary>
        /// The answer comes back as an EFileType value rather than a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern EFileType FileType(
            [In, MarshalAs(UnmanagedType.Interface)] Document doc);

        /// <summary>
        /// Works from a TextDocument and an EditPoint, both by ref. GetCurrentMemberInfo below
        /// needs only a DTE2.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern MemberInfo GetMemberInfo(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern MemberInfo GetCurrentMemberInfo(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 dteX);

        /// <summary>
        /// GetCurrentClassInfo takes only the DTE2. GetClassInfo below works from an explicit
        /// TextDocument and EditPoint instead.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809351)]
        public virtual extern ClassInfo GetCurrentClassInfo(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 dteX);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        public virtual extern ClassInfo GetClassInfo(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref TextDocument tdX,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX);

        /// <summary>
        /// Scope is an int passed In only, while the DTE2 is passed by ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        public virtual extern int MemberCount(
            [In] int Scope,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 dteX);
    }
#endregion
}
