namespace SolvaRen
{
    using System.Runtime.InteropServices;
    using EnvDTE;

    // The enumerations and the structure of this edition's support library that its files use,
    // with the members they name; the values are those DraraRen/Support.cs gives the same library
    // (ofnExplorer and ofnLongNames are its eFileOpenSaveFlag_Explorer and _LongNames; SideBorder,
    // BottomBorder and TitleBarHeight its eSysMetric_FrameWidth, _FrameHeight and _CaptionHeight).

    public enum EFileAttributes
    {
    }

    public enum EFileOpenSaveFlags
    {
        ofnExplorer = 0x80000,
        ofnLongNames = 0x200000,
    }

    public enum EFileType
    {
        EFile_Unknown = 0,
        EFile_Basic = 1,
        EFile_CSharp = 2,
    }

    public enum EMsgResponse
    {
    }

    public enum ESettingsRoot
    {
        HKEY_CURRENT_USER = -2147483647,
        HKEY_LOCAL_MACHINE = -2147483646,
    }

    public enum ESysMetric
    {
        SM_CYMAXIMIZED = 0x3e,
        SM_CXMAXIMIZED = 0x3d,
        SM_CMONITORS = 80,
        SM_CYSCREEN = 1,
        SM_CXSCREEN = 0,
        SM_CYVIRTUALSCREEN = 0x4f,
        SM_XVIRTUALSCREEN = 0x4c,
        SM_YVIRTUALSCREEN = 0x4d,
        SM_CXVIRTUALSCREEN = 0x4e,
        SideBorder = 0x20,
        BottomBorder = 0x21,
        TitleBarHeight = 4,
    }

    public enum FontType
    {
    }

    // The members that 090's sort procedures names, at the values of DraraRen's ScopeCombo (Support.cs).
    public enum ScopeCombo
    {
        enmScope_activeDocument = 1,
        enmScope_activeProject = 3,
        enmScope_activeSolution = 4,
        enmScope_classAtCursor = 5,
    }

    // The scopes that 090's try/catch inserter hands CDTESupport.MemberCount; no file gives their values.
    public enum ECodeLocationScope
    {
        clsCodeLocationScope_CurrentMember = 0,
        clsCodeLocationScope_CurrentClass = 1,
        clsCodeLocationScope_CurrentComponent = 2,
    }

    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MemberInfo
    {
        [MarshalAs(UnmanagedType.Interface)]
        public CodeElement CodeElementObject;
        public short IsPropertyAccessor;
        public short IsValid;
    }
}
