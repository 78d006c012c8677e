Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MyResources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyvoRix.CodeSMART10.Globals.MyResources", GetType(MyResources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property AddMethod() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddMethod", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property AddProperty() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddProperty", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property AutoText() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AutoText", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property AutoTextNewItem() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AutoTextNewItem", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property BringToFront() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BringToFront", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeNameText() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ChangeNameText", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CloseAllCode() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CloseAllCode", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CloseAllDesigner() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CloseAllDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CodeAnalyzer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CodeAnalyzer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CodeExplorer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CodeExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CodeFlow() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CodeFlow", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CodeFormatter() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CodeFormatter", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CommentBlock() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CommentBlock", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property CommentsReview() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CommentsReview", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Copy() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Delete() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property DesignerAnalyzer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignerAnalyzer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property DesignerExplorer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignerExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Find() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Find", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindBookmarks() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindBookmarks", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindLocally() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindLocally", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindLocally2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindLocally2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindLocallySol() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindLocallySol", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindRefs() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindRefs", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindResults1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindResults1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property FindResults2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("FindResults2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property GroupByBox() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("GroupByBox", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property GroupByField() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("GroupByField", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Help() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property HotKeyManager() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HotKeyManager", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property InsertBookmark() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InsertBookmark", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property InsertIterativeCode() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("InsertIterativeCode", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property LibraryExplorer() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LibraryExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property LoadCodeSMART() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LoadCodeSMART", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property MCP() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MCP", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property NamingStandardsManager() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NamingStandardsManager", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property NewCodeLibFolder() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NewCodeLibFolder", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property NewCodeLibItem() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("NewCodeLibItem", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Options() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Options", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Print() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Print", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property PropertiesWindow() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PropertiesWindow", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Refresh() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SendToBack() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SendToBack", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SortProcedures() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SortProcedures", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property SpellingChecker() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SpellingChecker", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Statistics() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Statistics", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property StringsReview() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("StringsReview", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property TabOrderDesigner() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TabOrderDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property UnCommentBlock() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("UnCommentBlock", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property ViewDesigner() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ViewDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_AddMethod() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_AddMethod", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_AddProperty() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_AddProperty", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_AutoText() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_AutoText", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_AutoTextNewItem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_AutoTextNewItem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_BringToFront() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_BringToFront", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_ChangeNameText() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_ChangeNameText", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CloseAllCode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CloseAllCode", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CloseAllDesigner() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CloseAllDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CodeAnalyzer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CodeAnalyzer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CodeExplorer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CodeExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CodeFlow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CodeFlow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CodeFormatter() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CodeFormatter", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CommentBlock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CommentBlock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_CommentsReview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_CommentsReview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Copy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Copy", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Delete", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_DesignerAnalyzer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_DesignerAnalyzer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_DesignerExplorer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_DesignerExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Find() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Find", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindBookmarks() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindBookmarks", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindLocally() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindLocally", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindLocally2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindLocally2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindLocallySol() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindLocallySol", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindRefs() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindRefs", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindResults1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindResults1", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_FindResults2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_FindResults2", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_GroupByBox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_GroupByBox", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_GroupByField() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_GroupByField", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Help", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_HotKeyManager() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_HotKeyManager", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_InsertBookmark() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_InsertBookmark", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_InsertIterativeCode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_InsertIterativeCode", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_LibraryExplorer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_LibraryExplorer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_LoadCodeSMART() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_LoadCodeSMART", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_MCP() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_MCP", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_NamingStandardsManager() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_NamingStandardsManager", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_NewCodeLibFolder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_NewCodeLibFolder", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_NewCodeLibItem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_NewCodeLibItem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Options() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Options", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Print() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Print", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_PropertiesWindow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_PropertiesWindow", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Refresh", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_SendToBack() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_SendToBack", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_SortProcedures() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_SortProcedures", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_SpellingChecker() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_SpellingChecker", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Statistics() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Statistics", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_StringsReview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_StringsReview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_TabOrderDesigner() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_TabOrderDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_UnCommentBlock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_UnCommentBlock", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_ViewDesigner() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_ViewDesigner", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_Workbench() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_Workbench", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property VS10_XMLPreview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("VS10_XMLPreview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        Friend ReadOnly Property XmlPreview() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("XmlPreview", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
