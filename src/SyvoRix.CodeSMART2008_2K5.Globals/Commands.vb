' Holds the add-in's shared command-name strings, a stateless wrapper over DAO calls, and a holder
' for two DAO databases that reopens them on demand. The constants in CodeSMARTCommands carry no
' behaviour. Code that uses them sees only their values, so the value text is what any comparison
' matches. DAOWrapper forwards each call to the DAO object passed in, and its short overloads fill
' fixed defaults before calling the full ones. DbServer keeps a personal and a team database
' beside a CodeAutomation object. SetCaObject must run before any property read that finds a
' database closed, because every reopen goes through that object's InitCodeAutomation.
Option Explicit On  
Option Strict On

Imports EnvDTE
Imports System.Windows.Forms
Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Utility

''' <summary>
''' Each member is a Public Const String compiled into the code that uses it. Most values repeat the
''' constant's own name, so the few that do not are noted where they occur.
''' </summary>
Public Module CodeSMARTCommands

#Region " Codeletting Commands "


    ' GenerateComments_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const CodeExplorer As String = "CodeExplorer"
    ''' <summary>
    ''' The three synchronize constants differ only by suffix. Each is a separate string, so adding
    ''' another document kind needs its own constant.
    ''' </summary>
    Public Const SynchronizeInCodeExplorer As String = "SynchronizeInCodeExplorer"
    Public Const SynchronizeInCodeExplorerXAML As String = "SynchronizeInCodeExplorerXAML"
    Public Const SynchronizeInCodeExplorerJScript As String = "SynchronizeInCodeExplorerJScript"
    Public Const DesignerExplorer As String = "DesignerExplorer"
    ''' <summary>
    ''' The value carries a CodeExp_ prefix that the constant name lacks.
    ''' </summary>
    Public Const AddToWorkbenchCW As String = "CodeExp_AddToWorkbenchCW"
    ' CodeFlowExplorer_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const ShowCodeFlowWindow As String = "ShowCodeFlowWindow"
    Public Const ParseMethodInCodeFlowExplorer As String = "ParseMethodInCodeFlowExplorer"
    ' CodeViewAssistant_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const CodeViewAssistant As String = "CodeViewAssistant"
    ' CodeLineNumbers_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const InsertBookmark As String = "InsertBookmark"
    Public Const InsertCSBookmarks As String = "InsertCSBookmarks"
    Public Const RemoveCSBookmarks As String = "RemoveCSBookmarks"
    Public Const FindBookmarks As String = "FindBookmarks"
    Public Const FindBookmarksPane As String = "FindBookmarksPane"
    Public Const CollapseDefinitions As String = "CollapseDefinitions"
    Public Const CollapseRegions As String = "CollapseRegions"
    Public Const CollapseZones As String = "CollapseZones"
    Public Const CreateRegionFromSelection As String = "CreateRegionFromSelection"
    Public Const CreateZoneFromSelection As String = "CreateZoneFromSelection"
    ' FindReplace1_CodeletModule
    '========
    Public Const FindAndReplace As String = "FindAndReplace" ' deprecated replace with:
    ''' <summary>
    ''' FindAndReplace stays defined beside the numbered names, so code that still refers to it
    ''' keeps compiling.
    ''' </summary>
    Public Const FindAndReplace1 As String = "FindAndReplace1"
    Public Const FindAndReplace2 As String = "FindAndReplace2"
    Public Const FindLocally As String = "FindLocally"
    Public Const FindReplace1Pane As String = "FindReplace1Pane"
    Public Const FindReplace2Pane As String = "FindReplace2Pane"
    ' FindReference_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const FindReferences As String = "FindReferences"
    Public Const FindReferencesCW As String = "FindReferencesCW"
    Public Const FindReferencesPane As String = "FindReferencesPane"
    ' ShowDifferences_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const ShowDifferences As String = "ShowDifferences"
    ' AutoTextManager_CodeletModule 
    '========
    Public Const AutoTextManager As String = "AutoTextManager"
    ' AutoCompleteManager_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const SmartCompleteManager As String = "SmartCompleteManager"
    ' CodeLibraryManager_CodeletModule 
    '========
    Public Const CodeLibraryManager As String = "CodeLibraryManager"
    ' UIStdPropsManager_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const UIStdPropsManager As String = "UIStdPropsManager"
    ' NamingStandardsManager_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const NamingStandardsManager As String = "NamingStandardsManager"
    ' NewClassProps_CodeletModule
    '========
    Public Const InsertNewClass As String = "InsertNewClass"
    ' InsertNewMethodProp_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const AddNewProperty As String = "AddNewProperty"
    Public Const AddNewMethod As String = "AddNewMethod"
    ' AssignmentValueSwitcher_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const SwitchAssignmentValues As String = "SwitchAssignmentValues"
    ' InsertCustomClasses_CodeletModule
    '========
    Public Const InsertCustomAttributeClass As String = "InsertCustomAttributeClass"
    Public Const InsertCustomExceptionClass As String = "InsertCustomExceptionClass"
    Public Const InsertCustomFormatterClass As String = "InsertCustomFormatterClass"
    Public Const InsertStronglyTypedCollectionClass As String = "InsertStronglyTypedCollectionClass"
    ' CodeImplementer_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const ImplementInterface As String = "ImplementInterface"
    Public Const ImplementObjectConstructionAndDestruction As String = "ImplementObjectConstructionAndDestruction"
    Public Const ImplementCommonObjectOperations As String = "ImplementCommonObjectOperations"
    Public Const ImplementMemberOverride As String = "ImplementMemberOverride"
    Public Const ImplementObjectSerializationAndDeserialization As String = "ImplementObjectSerializationAndDeserialization"
    Public Const ImplementCSharpEventDefinitionCode As String = "ImplementCSharpEventDefinitionCode"
    ' IterativeCode_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const InsertIterativeCode As String = "InsertIterativeCode"
    Public Const RemoveIterativeCode As String = "RemoveIterativeCode"
    ' TryCatchBlock_CodeletModule EnvDTE.DTE.5.0
    '========
    '+ InsertTryCatchBlock_AddIn_Namespace
    '======================================
    Public Const EncloseSelectionInDefaultTryCatch As String = "EncloseSelectionInDefaultTryCatch"
    Public Const EncloseSelectionInSpecificTryCatch As String = "EncloseSelectionInSpecificTryCatch"
    Public Const EncloseEachLineInDefaultTryCatch As String = "EncloseEachLineInDefaultTryCatch"
    Public Const EncloseEachLineInSpecificTryCatch As String = "EncloseEachLineInSpecificTryCatch"
    '+ InsertMemberTryCatchBlock_AddIn_Namespace
    '===========================================
    Public Const InsertTryCatchMemberBlocks As String = "InsertTryCatchMemberBlocks"
    Public Const InsertTryCatchMemberBlocksCW As String = "InsertTryCatchMemberBlocksCW"
    Public Const RemoveTryCatchMemberBlocks As String = "RemoveTryCatchMemberBlocks"
    Public Const RemoveTryCatchMemberBlocksCW As String = "RemoveTryCatchMemberBlocksCW"
    ' CustomizeTryCatchTemplates_CodeletModule
    Public Const CustomizeTryCatchTemplates As String = "CustomizeTryCatchTemplates"
    ' CodeLineNumbers_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const InsertLineNumbers As String = "InsertLineNumbers"
    Public Const RemoveLineNumbers As String = "RemoveLineNumbers"
    ' CodeCommentHeaders_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const InsertDocumentHeader As String = "InsertDocumentHeader"
    Public Const InsertClassHeader As String = "InsertClassHeader"
    Public Const InsertMemberHeader As String = "InsertMemberHeader"
    ' CodeCommentHeaders_CodeletModule EnvDTE.DTE.5.0
    '========
    ' InsertEmbraceComments_AddIn_Namespace
    '========
    Public Const InsertEmbraceCommentAddedby As String = "InsertEmbraceCommentAddedby"
    Public Const InsertEmbraceCommentModifiedby As String = "InsertEmbraceCommentModifiedby"
    Public Const InsertEmbraceCommentRemovedby As String = "InsertEmbraceCommentRemovedby"
    Public Const InsertEmbraceCommentCustom As String = "InsertEmbraceCommentCustom"
    ' CodeComments_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const AddInlineComment As String = "AddInlineComment"
    Public Const CommentBlock As String = "CommentBlock"
    Public Const UncommentBlock As String = "UncommentBlock"
    Public Const CustomizeStandardCommentTemplates As String = "CustomizeStandardCommentTemplates"
    ' Buffers_CodeletModule
    '========
    '+ CopySelectionToBuffer_AddIn_Namespace
    '=======================================
    Public Const CopyBuffer0 As String = "CopyBuffer0"
    ''' <summary>
    ''' The ten copy commands are fixed constants, one per buffer index 0 through 9, not a name
    ''' built from a number. Adding a buffer therefore needs a new constant here and a matching one
    ''' in the paste list.
    ''' </summary>
    Public Const CopyBuffer1 As String = "CopyBuffer1"
    Public Const CopyBuffer2 As String = "CopyBuffer2"
    Public Const CopyBuffer3 As String = "CopyBuffer3"
    Public Const CopyBuffer4 As String = "CopyBuffer4"
    Public Const CopyBuffer5 As String = "CopyBuffer5"
    Public Const CopyBuffer6 As String = "CopyBuffer6"
    Public Const CopyBuffer7 As String = "CopyBuffer7"
    Public Const CopyBuffer8 As String = "CopyBuffer8"
    Public Const CopyBuffer9 As String = "CopyBuffer9"

    '+ PasteFromBuffer_AddIn_Namespace
    '=================================
    Public Const PasteBuffer0 As String = "PasteBuffer0"
    ''' <summary>
    ''' The paste list mirrors the copy list index for index, so PasteBuffer3 pairs with CopyBuffer3
    ''' by number.
    ''' </summary>
    Public Const PasteBuffer1 As String = "PasteBuffer1"
    Public Const PasteBuffer2 As String = "PasteBuffer2"
    Public Const PasteBuffer3 As String = "PasteBuffer3"
    Public Const PasteBuffer4 As String = "PasteBuffer4"
    Public Const PasteBuffer5 As String = "PasteBuffer5"
    Public Const PasteBuffer6 As String = "PasteBuffer6"
    Public Const PasteBuffer7 As String = "PasteBuffer7"
    Public Const PasteBuffer8 As String = "PasteBuffer8"
    Public Const PasteBuffer9 As String = "PasteBuffer9"

    '+ BuffersPane_AddIn_Namespace
    '=============================
    Public Const ViewMultipleCopyAndPasteBuffers As String = "ViewMultipleCopyAndPasteBuffers"

#End Region

#Region " Formatting Commands "

    ' CodeFormatter_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const CodeFormatter As String = "CodeFormatter"
    Public Const CodeFormatterCW As String = "CodeFormatterCW"
    ' SortProcs_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const SortProcedures As String = "SortProcedures"

#End Region

#Region " Analysis Commands "

    ' CodeAnalyzer_CodeletModule EnvDTE.DTE.5.0
    '================
    Public Const CodeAnalyzer As String = "CodeAnalyzer"
    Public Const DesignerAnalyzer As String = "DesignerAnalyzer"
    Public Const SpellingChecker As String = "SpellingChecker"
    Public Const ReviewStrings As String = "ReviewStrings"
    ''' <summary>
    ''' The value is CodeCommentingAnalyzer, longer than the constant name. The matching pane
    ''' constant further down uses the same longer spelling with a Pane suffix.
    ''' </summary>
    Public Const CodeCommAnalyzer As String = "CodeCommentingAnalyzer"
    ' XMLPreview_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const XMLPreview As String = "XMLPreview"
    ' Statistics_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const Statistics As String = "Statistics"

#End Region

#Region " Design Commands "

    ' TabOrderDesigner_ModuleCode EnvDTE.DTE.5.0
    '========
    Public Const TabOrderDesigner As String = "TabOrderDesigner"
    ' HotKeyDesigner_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const HotKeyDesigner As String = "HotKeyDesigner"
    ' BulkControlsRenamer_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const BulkControlsRenamer As String = "BulkControlsRenamer"
    Public Const ChangeNameAndTextProperties As String = "ChangeNameAndTextProperties"

#End Region

#Region " Documenting Commands "

    ' InsertXMLComment_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const InsertXMLComment As String = "InsertXMLComment"
    ' BuildWebPages_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const BuildWebCommentPages As String = "BuildWebCommentPages"
    Public Const CustomizeXMLCommentTemplates As String = "CustomizeXMLCommentTemplates"

#End Region

#Region " General Commands "

    ' WindowsRelated_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const CloseAllCodeWindows As String = "CloseAllCodeWindows"
    Public Const CloseAllDesignerWindows As String = "CloseAllDesignerWindows"
    Public Const CloseAllDocumentWindowsExceptActive As String = "CloseAllDocumentWindowsExceptActive"
    Public Const WindowLayoutsManager As String = "WindowLayoutsManager"
    ' ControlPanel_CodeletModule
    '========
    Public Const ControlPanel As String = "ControlPanel"
    ' OnlineDocumentation_CodeletModule EnvDTE.DTE.5.0
    '========
    Public Const OnlineDocumentation As String = "OnlineDocumentation"

#End Region

#Region " Result Panes Commands "

    ' ResultPane Procedures
    Public Const CodeAnalyzerPane As String = "CodeAnalyzerPane"
    Public Const DesignerAnalyzerPane As String = "DesignerAnalyzerPane"
    Public Const SpellingCheckerPane As String = "SpellingCheckerPane"
    Public Const ReviewStringsPane As String = "ReviewStringsPane"
    ''' <summary>
    ''' As with CodeCommAnalyzer, the value spells out Commenting while the constant name shortens
    ''' it.
    ''' </summary>
    Public Const CodeCommAnalyzerPane As String = "CodeCommentingAnalyzerPane"
    ' ResultPane Video Procedures
    Public Const ResultPane_BrowseInCode As String = "ResultPane_BrowseInCode"
    Public Const ResultPane_LoadFile As String = "ResultPane_LoadFile"
    Public Const ResultPane_SaveFile As String = "ResultPane_SaveFile"
    Public Const ResultPane_Refresh As String = "ResultPane_Refresh"
    Public Const ResultPane_Clear As String = "ResultPane_Clear"
    Public Const ResultPane_Print As String = "ResultPane_Print"
    Public Const ResultPane_GroupByField As String = "ResultPane_GroupByField"
    ''' <summary>
    ''' The value reads ResultPane_GrouByBox, which is not the same text as the constant name.
    ''' Anything comparing strings must match the value exactly.
    ''' </summary>
    Public Const ResultPane_GroupByBox As String = "ResultPane_GrouByBox"
    Public Const ResultPane_ShowFields As String = "ResultPane_ShowFields"
    Public Const ResultPane_GroupBy As String = "ResultPane_GroupBy"
    Public Const ResultPane_SortBy As String = "ResultPane_SortBy"
    Public Const ResultPane_Hide As String = "ResultPane_Hide"
    Public Const ResultPane_OpenAll As String = "ResultPane_OpenAll"

#End Region

End Module

''' <summary>
''' Every method is Shared and keeps no state. Each forwards to the DAO object it is given and lets
''' DAO errors propagate unchanged.
''' </summary>
Public Class DAOWrapper

    ''' <summary>
    ''' Returns whatever the database's OpenRecordset yields for the given text and recordset type.
    ''' </summary>
    Public Shared Function OpenRecordset(ByVal dbX As DAO.Database, ByVal OpenString As String, ByVal RecordsetType As DAO.RecordsetTypeEnum) As DAO.Recordset
        Return dbX.OpenRecordset(OpenString, RecordsetType)
    End Function

    ''' <summary>
    ''' Forwards the table name and recordset type to the database's OpenTable.
    ''' </summary>
    Public Shared Function OpenTable(ByVal dbX As DAO.Database, ByVal Name As String, ByVal RecordsetType As DAO.RecordsetTypeEnum) As DAO.Recordset
        Return dbX.OpenTable(Name, RecordsetType)
    End Function

    Public Shared Sub UpdateRecordset(ByVal rsX As DAO.Recordset)
        ' Need to do .Update by code (not by enumeration near dbUpdateCriteria) because this code is not the same on VB6 and VB .Net !!!
        ' cf. Enum dbUpdateCriteria in MSDao vs Enum UpdateCriteria in Interop.DAO.VB.Net
        rsX.Update(1, False)
    End Sub

    ''' <summary>
    ''' Calls the full overload with empty strings for DefaultValue, ValidationRule and
    ''' ValidationText.
    ''' </summary>
    Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean)
        CreateField(tableX, Name, DataType, Size, Attributes, Required, "", "", "")
    End Sub

    Public Shared Sub CreateField(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Required As Boolean, ByVal DefaultValue As String, ByVal ValidationRule As String, ByVal ValidationText As String)
        ' The field is created from the table but does not belong to it until the Append at the
        ' end of this method.
        Dim fldX As DAO.Field = tableX.CreateField(Name, DataType, Size)
        With fldX
            .Attributes = Attributes
            ' The current field count becomes the new field's ordinal, so each new field follows
            ' the ones already appended. For example, a table holding 3 fields gives the new one
            ' ordinal 3. CShort throws OverflowException once the count passes 32767.
            .OrdinalPosition = CShort(tableX.Fields.Count)
            .Required = Required
            .DefaultValue = DefaultValue
            .ValidationRule = ValidationRule
            .ValidationText = ValidationText
        End With
        ' Appending last means every property above is set before the field joins the table's
        ' collection.
        tableX.Fields.Append(fldX)
    End Sub

    ''' <summary>
    ''' Calls the full overload with Attributes 0, Clustered False, Required True and IgnoreNulls
    ''' False.
    ''' </summary>
    Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean)
        CreateIndex(tableX, Name, DataType, Size, 0, Primary, Unique, False, True, False)
    End Sub

    ''' <summary>
    ''' Builds an index of exactly one field, and that field takes the same Name as the index.
    ''' Callers get a single-column index named after that column.
    ''' </summary>
    Public Shared Sub CreateIndex(ByVal tableX As DAO.TableDef, ByVal Name As String, ByVal DataType As DAO.DataTypeEnum, ByVal Size As Integer, ByVal Attributes As Integer, ByVal Primary As Boolean, ByVal Unique As Boolean, ByVal Clustered As Boolean, ByVal Required As Boolean, ByVal IgnoreNulls As Boolean)
        Dim fldIndex As DAO.Field
        Dim idxX As DAO.Index = tableX.CreateIndex(Name)
        Dim fieldsX As DAO.IndexFields
        With idxX
            .Primary = Primary
            .Unique = Unique
            .Clustered = Clustered
            .Required = Required
            .IgnoreNulls = IgnoreNulls
            ' The index field is created with the same name, type and size passed in, and only its
            ' Attributes are set afterwards.
            fldIndex = .CreateField(Name, DataType, Size)
            fldIndex.Attributes = Attributes
            ' CType turns Fields into IndexFields so that Append can be called with Option Strict
            ' On in force.
            fieldsX = CType(.Fields, DAO.IndexFields)
            fieldsX.Append(fldIndex)
        End With
        ' The index is added to the table only after its one field is in place.
        tableX.Indexes.Append(idxX)
    End Sub

    Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String, ByVal Attributes As Integer, ByVal Source As String, ByVal Connect As String) As DAO.TableDef
        Return dbX.CreateTableDef(Name, Attributes, Source, Connect)
    End Function

    ''' <summary>
    ''' Calls the full overload with Attributes 0 and empty Source and Connect strings.
    ''' </summary>
    Public Shared Function CreateTableDef(ByVal dbX As DAO.Database, ByVal Name As String) As DAO.TableDef
        Return CreateTableDef(dbX, Name, 0, "", "")
    End Function

End Class

''' <summary>
''' Each property read checks that the chosen database is still usable and reinitialises through the
''' CodeAutomation object when it is not. Property writes store the value with no check.
''' </summary>
Public Class DbServer
    ' internal DAO objects
    Private m_oDatabasePers As DAO.Database = Nothing
    Private m_oDatabaseTeam As DAO.Database = Nothing
    ''' <summary>
    ''' Set only through SetCaObject. InsureDbOpened, InsureDbTeamOpened and RefreshDatabases call
    ''' it with no null check, so it must be set before those paths run.
    ''' </summary>
    Private m_oCA As CodeAutomation
    Public Sub SetCaObject(ByVal CodeAutomationObject As CodeAutomation)
        m_oCA = CodeAutomationObject
    End Sub
    ''' <summary>
    ''' Reading calls InsureDbOpened with Force False and returns Nothing when that reports failure.
    ''' Otherwise it returns whatever m_oDatabasePers holds after the check.
    ''' </summary>
    Public Property gDbCode() As DAO.Database
        ' NOTE: depending on your needs regarding the database, you could customize the InsureDbOpened method
        '           in order to open a Local, Work, Network Recordset object (instead of the private default in the Codesmart package)
        Get
            If Me.InsureDbOpened Then
                Return Me.m_oDatabasePers
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As DAO.Database)
            Me.m_oDatabasePers = Value
        End Set
    End Property
    ''' <summary>
    ''' Works like gDbCode but checks the team database through InsureDbTeamOpened.
    ''' </summary>
    Public Property gDbTeam() As DAO.Database
        ' NOTE: depending on your needs regarding the database, you could customize the InsureDbTeamOpened method
        '           in order to open a Local, Work, Network Recordset object (instead of the private default in the Codesmart package)
        Get
            If Me.InsureDbTeamOpened Then
                Return Me.m_oDatabaseTeam
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As DAO.Database)
            Me.m_oDatabaseTeam = Value
        End Set
    End Property
    ''' <summary>
    ''' Treats a database as closed when its Name is empty or cannot be read. The empty Try/Catch
    ''' turns a Nothing field, or an error from a closed object, into that empty name.
    ''' </summary>
    Public Function InsureDbOpened(Optional ByVal Force As Boolean = False) As Boolean
        Dim sDatabaseName As String = ""
        Try
            sDatabaseName = Me.m_oDatabasePers.Name
        Catch
        End Try
        ' Clears both fields, not just the personal one, so the next read of either property also
        ' goes through InitCodeAutomation. The Boolean from that call is returned as it is.
        If sDatabaseName.Length = 0 Then
            ' if here, the local database was closed or not properly opened
            Me.m_oDatabasePers = Nothing
            Me.m_oDatabaseTeam = Nothing
            Return m_oCA.InitCodeAutomation(Force)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Runs the same check against the team database. A failure here also drops the personal
    ''' database, so both are reinitialised together.
    ''' </summary>
    Public Function InsureDbTeamOpened(Optional ByVal Force As Boolean = False) As Boolean
        Dim sDatabaseName As String = ""
        Try
            sDatabaseName = Me.m_oDatabaseTeam.Name
        Catch
        End Try
        If sDatabaseName.Length = 0 Then
            ' if here, the team database was closed or not properly opened
            Me.m_oDatabasePers = Nothing
            Me.m_oDatabaseTeam = Nothing
            Return m_oCA.InitCodeAutomation(Force)
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Closes whichever databases are set, then forces reinitialisation with True whatever state
    ''' they were in. Returns InitCodeAutomation's result.
    ''' </summary>
    Public Function RefreshDatabases() As Boolean
        If Not Me.m_oDatabasePers Is Nothing Then
            Me.m_oDatabasePers.Close()
            Me.m_oDatabasePers = Nothing
        End If
        If Not Me.m_oDatabaseTeam Is Nothing Then
            Me.m_oDatabaseTeam.Close()
            Me.m_oDatabaseTeam = Nothing
        End If
        Return m_oCA.InitCodeAutomation(True)
    End Function
    ''' <summary>
    ''' Closes and drops both databases without reopening them. On Error Resume Next lets the method
    ''' carry on past a failing Close, and it stays in force for the rest of the method, so the
    ''' second block is covered as well.
    ''' </summary>
    Public Sub Release()
        If Not Me.m_oDatabasePers Is Nothing Then
            On Error Resume Next
            Me.m_oDatabasePers.Close()
            Me.m_oDatabasePers = Nothing
        End If
        If Not Me.m_oDatabaseTeam Is Nothing Then
            On Error Resume Next
            Me.m_oDatabaseTeam.Close()
            Me.m_oDatabaseTeam = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Hands the update to the CodeAutomation object when one is set, and does nothing otherwise.
    ''' </summary>
    Public Sub UpdateOfflineDatabases(ByVal AppSettingsObject As CAppSettings)
        ' modify here the update instructions for the database or internal APPVARS :
        '   e.g : APPVARS(gxlUser) = "MyName"
        ' WARNING : do not update the Recordset objects manually but use the CAppSettings.UpdateRecorset method
        If Not m_oCA Is Nothing Then
            Me.m_oCA.UpdateOfflineDatabases()
        End If
    End Sub
End Class
