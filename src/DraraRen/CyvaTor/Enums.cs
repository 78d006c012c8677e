namespace CyvaTor
{
    using System.Runtime.InteropServices;
    using EnvDTE;

    // The enumerations and the structure of this edition's support library that its files use,
    // with the members they name; the values are those DraraRen/Support.cs gives the same library
    // (eFrameBorderW, eFrameBorderH and eCaptionBarH its eSysMetric_FrameWidth, _FrameHeight and _CaptionHeight).

    public enum EFileOpenSaveFlags
    {
    }

    public enum EFileType
    {
        EFile_Basic = 1,
        EFile_CSharp = 2,
        EFile_CRelated = 4,
    }

    public enum EMsgResponse
    {
    }

    public enum ESettingsRoot
    {
        HKEY_CURRENT_USER = -2147483647,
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
        eFrameBorderW = 0x20,
        eFrameBorderH = 0x21,
        eCaptionBarH = 4,
    }

    public enum FontType
    {
    }

    // The members that 048's sort procedures names, at the values of DraraRen's ScopeCombo (Support.cs).
    public enum ScopeCombo
    {
        eCurrentElement = 0,
        eCurrentDoc = 1,
        eCurrentProject = 3,
        eWholeSolution = 4,
        eCurrentSolutionFolder = 6,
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
