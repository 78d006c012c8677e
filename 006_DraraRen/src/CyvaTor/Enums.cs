namespace CyvaTor
{
    using System.Runtime.InteropServices;
    using EnvDTE;

    // The enumerations and the structure of this edition's support library that its files use;
    // the values are those DraraRen/Support.cs gives the same library.

    public enum EFileOpenSaveFlags
    {
        eFileOpenSaveFlag_AllowMultiselect = 0x200,
        eFileOpenSaveFlag_CreatePrompt = 0x2000,
        eFileOpenSaveFlag_Explorer = 0x80000,
        eFileOpenSaveFlag_ExtensionDifferent = 0x400,
        eFileOpenSaveFlag_EnableHook = 0x20,
        eFileOpenSaveFlag_EnableTemplate = 0x40,
        eFileOpenSaveFlag_EnableTemplateHandle = 0x80,
        eFileOpenSaveFlag_FileMustExist = 0x1000,
        eFileOpenSaveFlag_HelpButton = 0x10,
        eFileOpenSaveFlag_HideReadOnly = 4,
        eFileOpenSaveFlag_LongNames = 0x200000,
        eFileOpenSaveFlag_NoChangeDir = 8,
        eFileOpenSaveFlag_NoDereferenceLinks = 0x100000,
        eFileOpenSaveFlag_NoLongNames = 0x40000,
        eFileOpenSaveFlag_NoNetworkButton = 0x20000,
        eFileOpenSaveFlag_NoReadOnlyReturn = -32768,
        eFileOpenSaveFlag_NoTestFileCreate = 0x10000,
        eFileOpenSaveFlag_NoValidate = 0x100,
        eFileOpenSaveFlag_OverwritePrompt = 2,
        eFileOpenSaveFlag_PathMustExist = 0x800,
        eFileOpenSaveFlag_ReadOnly = 1,
        eFileOpenSaveFlag_ShareAware = 0x4000,
    }

    public enum EFileType
    {
        EFile_Basic = 1,
        EFile_CRelated = 4,
        EFile_CSharp = 2,
        EFile_DefStyle = 8,
        EFile_HTML = 3,
        EFile_Java = 5,
        EFile_ODL = 6,
        EFile_Resource = 7,
        EFile_Unknown = 0,
    }

    public enum EMsgResponse
    {
        eMsgResponse_Consume = 0,
        eMsgResponse_Postprocess = 1,
        eMsgResponse_Preprocess = 2,
    }

    public enum ESettingsRoot
    {
        eSettingsRoot_HKeyCurrentUser = -2147483647,
        eSettingsRoot_HKeyLocalMachine = -2147483646,
    }

    public enum ESysMetric
    {
        eSysMetric_Arrange = 0x38,
        eSysMetric_BorderHeight = 6,
        eSysMetric_BorderPadding = 0x5c,
        eSysMetric_BorderWidth = 5,
        eSysMetric_CaptionHeight = 4,
        eSysMetric_CleanBoot = 0x43,
        eSysMetric_CursorHeight = 14,
        eSysMetric_CursorWidth = 13,
        eSysMetric_Debug = 0x16,
        eSysMetric_DBCSEnabled = 0x2a,
        eSysMetric_DlgFrameHeight = 8,
        eSysMetric_DlgFrameWidth = 7,
        eSysMetric_DoubleClkHeight = 0x25,
        eSysMetric_DoubleClkWidth = 0x24,
        eSysMetric_DragHeight = 0x45,
        eSysMetric_DragWidth = 0x44,
        eSysMetric_EdgeHeight = 0x2e,
        eSysMetric_EdgeWidth = 0x2d,
        eSysMetric_FrameHeight = 0x21,
        eSysMetric_FrameWidth = 0x20,
        eSysMetric_FullScreenHeight = 0x11,
        eSysMetric_FullScreenWidth = 0x10,
        eSysMetric_HScrollHeight = 3,
        eSysMetric_HScrollWidth = 0x15,
        eSysMetric_HThumbWidth = 10,
        eSysMetric_IconHeight = 12,
        eSysMetric_IconSpacingHoriz = 0x26,
        eSysMetric_IconSpacingVert = 0x27,
        eSysMetric_IconWidth = 11,
        eSysMetric_KanjiWindowHeight = 0x12,
        eSysMetric_MaximizedWindowHeight = 0x3e,
        eSysMetric_MaximizedWindowWidth = 0x3d,
        eSysMetric_MaxTrackHoriz = 0x3b,
        eSysMetric_MaxTrackVert = 60,
        eSysMetric_MenuDropAlignment = 40,
        eSysMetric_MenuHeight = 15,
        eSysMetric_MinimizedWindowHeight = 0x3a,
        eSysMetric_MinimizedWindowWidth = 0x39,
        eSysMetric_MinSpacingHoriz = 0x2f,
        eSysMetric_MinSpacingVert = 0x30,
        eSysMetric_MinTrackHeight = 0x23,
        eSysMetric_MinTrackWidth = 0x22,
        eSysMetric_MinWindowHeight = 0x1d,
        eSysMetric_MinWindowWidth = 0x1c,
        eSysMetric_Monitors = 80,
        eSysMetric_MouseButtons = 0x2b,
        eSysMetric_MousePresent = 0x13,
        eSysMetric_Network = 0x3f,
        eSysMetric_PenWindows = 0x29,
        eSysMetric_ScreenHeight = 1,
        eSysMetric_ScreenWidth = 0,
        eSysMetric_Secure = 0x2c,
        eSysMetric_SizeHeight = 0x1f,
        eSysMetric_SizeWidth = 30,
        eSysMetric_SmallCaptionButtonsHeight = 0x35,
        eSysMetric_SmallCaptionButtonsWidth = 0x34,
        eSysMetric_SmallCaptionHeight = 0x33,
        eSysMetric_SmallIconHeight = 50,
        eSysMetric_SmallIconWidth = 0x31,
        eSysMetric_SwapButton = 0x17,
        eSysMetric_VirtualScreenHeight = 0x4f,
        eSysMetric_VirtualScreenLeft = 0x4c,
        eSysMetric_VirtualScreenTop = 0x4d,
        eSysMetric_VirtualScreenWidth = 0x4e,
        eSysMetric_VScrollHeight = 20,
        eSysMetric_VScrollWidth = 2,
        eSysMetric_VThumbHeight = 9,
    }

    public enum FontType
    {
        FontCaption = 1,
        FontIcon = 5,
        FontMenu = 2,
        FontMessage = 0,
        FontSmallCaption = 3,
        FontStatus = 4,
    }

    public enum ScopeCombo
    {
        Scope0_CurrentMember = 0,
        Scope1_CurrentDocument = 1,
        Scope2_AllOpenDocuments = 2,
        Scope3_CurrentProject = 3,
        Scope4_EntireSolution = 4,
        Scope5_CurrentClass = 5,
        Scope6_CurrentSolFolder = 6,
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
