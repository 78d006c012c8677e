' Presents a modal dialog where the user picks a public, non-generic interface from the first
' project's referenced assemblies, then writes a stub implementation of it into the class at the
' caret, in VB or C#. Init checks the insertion point and keeps the target code type. GenerateCode
' then opens the dialog through GenerateCode_GetSelectedType, which restores the saved checkbox
' states, fills the combo through LoadInterfaces and blocks in ShowDialog. cmdOK_Click resolves
' the chosen item to a System.Type in m_Type and sets m_bOK, and GenerateCode reads both after the
' dialog closes. The language-specific generator then builds member text with the nested
' CVBMembersReflection or CCSMembersReflection helper, inserts it, and recurses into the
' interface's base interfaces, all inside one undo context.
Imports System.Reflection

Imports CyvaTor
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports EnvDTE

Partial Friend Class ImplementInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status bar prefix. Each generator writes it, followed by the member name, before building
    ''' that member's code, and clears the status bar when it ends.
    ''' </summary>
    Const S_ADDING_IMPLEMENTOR As String = "Adding implementor member: "
    Const S_PLEASE_REPLACE_THIS_CODE As String = "Make sure you replace the following initialization with the appropriate code"
    ''' <summary>
    ''' Subkey under which the three checkbox states are read in GenerateCode_GetSelectedType and
    ''' written back as 1 or 0 in OnClosing. The PrependInterfaceName setting is read from a
    ''' different key, "CodeBuilders\ImplementInterface".
    ''' </summary>
    Const S_REG_KEY As String = "AdvancedCodeBuilders\ImplementInterface"

    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    ''' <summary>
    ''' Context objects stored by Init. Besides driving code generation, they are handed on
    ''' unchanged to FormRestore in the Load handler and to the StandardsManager opened by
    ''' btnStandards_Click.
    ''' </summary>
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDBServer As DbServer
    Private m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Created only when Init accepts the insertion point, and released in OnClosing.
    ''' </summary>
    Private m_oSmartCombo As SmartComboBox
    ''' <summary>
    ''' Progress display for interface loading. LoadInterfaces creates it only after the counting
    ''' pass, so its total is known. The per-reference loaders advance it once per type, so it must
    ''' exist before they run.
    ''' </summary>
    Private oIdeSbr As SyvoRix.CodeSMART2008_2K5.Utility.IdeStatusBar
    ''' <summary>
    ''' The interface chosen in the dialog. It is reset before the dialog opens and set only in
    ''' cmdOK_Click, and GenerateCode stops when it is still Nothing afterwards.
    ''' </summary>
    Private m_Type As System.Type
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' The class or structure at the caret that receives the generated members. Its ProjectItem
    ''' document is checked for modifiability before any text is inserted.
    ''' </summary>
    Private m_CodeType As EnvDTE.CodeType
    ''' <summary>
    ''' True only after cmdOK_Click has resolved an assembly and called GetType. GenerateCode and
    ''' cmdCancel_Click both reset it, so closing the window any other way counts as a cancel.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' When above zero, cmdOK_Click shows a warning before processing the selection.
    ''' </summary>
    Private m_iTimes As Integer

    ''' <summary>
    ''' Set from GenerateCode's argument. It picks which generator runs, and any value other than VB
    ''' or C# ends in the "not supported" message.
    ''' </summary>
    Private m_eLanguageType As SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType
    Private m_oSupp As CyvaTor.CSuppGlobal = New CyvaTor.CSuppGlobalClass()

    ''' <summary>
    ''' Guard raised while the saved ShowParentNamespace value is assigned in code. Without it,
    ''' chkShowParentNamespace_CheckedChanged would reload every assembly, and
    ''' GenerateCode_GetSelectedType then calls LoadInterfaces itself right afterwards.
    ''' </summary>
    Private m_bCheckboxEventFlag_DontLoadInterfaces As Boolean

    ''' <summary>
    ''' Last hint handed to the timer. SetDelayedHint compares against it so the same text does not
    ''' restart the delay, and the Elapsed handler copies it into lblHint.
    ''' </summary>
    Private sDelayedHint As String

    ' This dialog's GUI strings and langauge.
    Private sHintcmbInterfaces As String
    ''' <summary>
    ''' Hint texts are filled by SetHintVariables during OnLoad. Enter handlers show them at once;
    ''' MouseMove handlers show them through the delayed timer.
    ''' </summary>
    Private sHintchkShowParentNamespace As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdCancel As String
    Private sHintcmdHelp As String
    Private sHintcmdOK As String
    Private sHintbtnStandards As String

    '
    '    This method gets called right after the constructor by this add-in's loader class.
    Public Function Init(ByVal DteObject As EnvDTE.DTE, _
                         ByVal AddinObject As EnvDTE.AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As DbServer, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer _
                         ) As Boolean

        ' oCodeType receives the type that encloses the caret from CheckInsertionPoint, and stays
        ' Nothing until that call succeeds.
        Dim oCodeType As CodeType = Nothing
        Dim ns As CodeNamespace = Nothing

        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        ' Prepares m_oSupp's help object, which cmdHelp_Click later uses through
        ' htmlhelp.ShowTopic.
        m_oSupp.InitHtmlHelp()

        ' A False result here ends the function without a Return, so Init yields False and the
        ' caller gets no dialog. On success, oCodeType is the type at the caret.
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, ns, True, True, False) Then
            ' Enums and VB modules cannot implement interfaces, so the user is warned and the
            ' caller gets False.
            Select Case oCodeType.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                           MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
                Case Else
                    m_CodeType = oCodeType
                    m_bCheckboxEventFlag_DontLoadInterfaces = False
                    ' m_oSmartCombo is wrapped around cmbInterfaces only after the type is
                    ' accepted. The flag is cleared so later checkbox changes reload the list.
                    m_oSmartCombo = New SmartComboBox(Me.cmbInterfaces, False, True, Nothing, "SmartComboBox", 10)
                    Return True
            End Select
        End If
    End Function

    '
    '   This method gets called by the .Connect class when this add-in is executed via menu item
    Overloads Sub GenerateCode(ByVal eeLanguageType As CodeSMART2008_2K5.Globals.ELanguageType)

        ' The stored language drives the generator switch below. This Select only relabels the
        ' region checkbox so it shows the directive spelling of the target language.
        m_eLanguageType = eeLanguageType

        Select Case eeLanguageType
            Case Is = SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case Is = SyvoRix.CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        ' Cleared before the dialog opens, so only an explicit OK click, which sets it in
        ' cmdOK_Click, lets generation continue.
        m_bOK = False

        ' Blocks in ShowDialog until the form closes. The returned Type is ignored because the
        ' same value sits in m_Type.
        GenerateCode_GetSelectedType()

        If Not m_bOK Then Exit Sub
        If (Not SyvoRix.CodeSMART2008_2K5.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_CodeType.ProjectItem.Document)) Then Exit Sub
        ' m_Type can be Nothing even when m_bOK is True, because Assembly.GetType returns Nothing
        ' when no type has the stored full name.
        If m_Type Is Nothing Then Exit Sub

        Try
            ' A single undo context wraps every insertion, including those for base interfaces
            ' made by the recursive calls, so one Undo removes the whole implementation. The
            ' Finally below closes it on every path, including exceptions.
            m_dteMain.UndoContext.Open("Implement interface: " & m_Type.Name, False)
            Dim bAddSuffix As Boolean
            Dim sInterfaceName As String = ""

            ' Defaults to True when the setting is missing. The VB generator writes the resulting
            ' prefix in front of each member name. For example, IDisposable gives "IDisposable_",
            ' so Dispose is declared as IDisposable_Dispose with "Implements
            ' System.IDisposable.Dispose".
            bAddSuffix = CBool(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True))
            ' Member name prefix with a trailing separator, e.g. "IDisposable_", or "".
            sInterfaceName = IIf(bAddSuffix, m_Type.Name + "_", "")

            ' Each generator call has its own Try, so a failure is reported and still reaches the
            ' Finally that closes the undo context. Passing True as bFirstCall enables the
            ' duplicate-interface message and the final document formatting, which only the top
            ' call performs.
            Select Case m_eLanguageType
                Case CodeSMART2008_2K5.Globals.ELanguageType.eltVBasic
                    Try
                        GenerateCode_ImplIntfVB(m_Type, m_CodeType, sInterfaceName, chkEncloseTheInsertedTextInARegion.Checked, True)
                    Catch ex As Exception
                        CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while implementing interface.", ex)
                    End Try
                Case CodeSMART2008_2K5.Globals.ELanguageType.eltCSharp
                    Try
                        GenerateCode_ImplIntfCS(m_Type, m_CodeType, sInterfaceName, chkEncloseTheInsertedTextInARegion.Checked, True)
                    Catch ex As Exception
                        CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while implementing interface.", ex)
                    End Try
                Case Else
                    MsgBox("This language is not supported.", MsgBoxStyle.Exclamation, "CodeSMART")
            End Select
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while implementing interface.", ex)
        Finally
            m_dteMain.UndoContext.Close()
        End Try

    End Sub

    ' This method reads the necessary parameters for code generation
    Private Function GenerateCode_GetSelectedType() As System.Type

        ' Reset so a type chosen in an earlier run is not reused when this dialog is cancelled.
        m_Type = Nothing

        ' Get last saved settings
        With m_oAppSettings_HKCU
            ' The guard covers only the ShowParentNamespace assignment, because that checkbox's
            ' CheckedChanged handler reloads the list. A default of 1 means each box starts
            ' checked when no setting was saved yet.
            m_bCheckboxEventFlag_DontLoadInterfaces = True
            chkShowParentNamespace.Checked = CBool(.GetSetting(S_REG_KEY, "ShowParentNamespace", 1))
            m_bCheckboxEventFlag_DontLoadInterfaces = False
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With

        ' The list is filled before the form is shown. cmbInterfaces_Enter then selects the combo
        ' text and shows its hint.
        LoadInterfaces()
        cmbInterfaces_Enter(Nothing, New EventArgs())

        ' Returns once cmdOK_Click or cmdCancel_Click calls Close, or the user closes the window.
        ' DoEvents then processes pending window messages before the caller starts generating.
        Me.ShowDialog()
        System.Windows.Forms.Application.DoEvents()

        Return m_Type

    End Function

    ''' <summary>
    ''' Rebuilds the combo from the first project in two passes. The first pass counts every type so
    ''' the status-bar progress has a total; the second adds the matching interfaces. Regular
    ''' projects are read by reference file path through LoadFrom, with the running core library
    ''' added first. Web sites, whose project object is a VSWebSite, are read by strong name through
    ''' Assembly.Load. If neither cast succeeds, the list stays empty.
    ''' </summary>
    Private Sub LoadInterfaces()

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim oProject As EnvDTE.Project
        Dim oRef As VSLangProj.Reference
        Dim MSCorLibAssembly As System.Reflection.Assembly
        Dim iItemCount As Integer = 0

        Dim oVsProj As VSLangProj.VSProject = Nothing
        iItemCount = 0

        cmbInterfaces.Items.Clear()
        cmbInterfaces.Text = ""

        oProject = CodeSMART2008_2K5.Utility.IdeSupport.FirstProject(m_dteMain)
        If Not oProject Is Nothing Then

            Try
                ' CType throws when the project object is not a VSProject. The empty Catch leaves
                ' oVsProj as Nothing, which sends execution to the web site branch.
                oVsProj = CType(oProject.Object, VSLangProj.VSProject)
            Catch
            End Try

            If Not oVsProj Is Nothing Then

                ' The core library is taken from the assembly that holds Integer in the running
                ' process, and it is counted and loaded before the project references.
                MSCorLibAssembly = LoadInterfaces_MscorlibAssembly()
                ' Counts all types, not only interfaces, because the loading pass advances
                ' progress once per type. Both passes must use the same assemblies and the same
                ' reference-type filter for the totals to match.
                iItemCount += LoadInterfaces_TypeCount(MSCorLibAssembly.Location)

                For Each oRef In oVsProj.References
                    ' Only assembly references are scanned; other reference types, such as COM
                    ' references, are skipped in both passes.
                    If oRef.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly Then
                        iItemCount += LoadInterfaces_TypeCount(oRef.Path)
                    End If
                Next

                oIdeSbr = New CodeSMART2008_2K5.Utility.IdeStatusBar
                oIdeSbr.Init(m_dteMain, iItemCount, "Loading interfaces...")

                LoadInterfaces_ForThisReference(MSCorLibAssembly.Location)
                For Each oRef In oVsProj.References
                    If oRef.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly Then
                        LoadInterfaces_ForThisReference(oRef.Path)
                    End If
                Next

            Else

                Dim oWebSite As VsWebSite.VSWebSite = Nothing

                Try
                    oWebSite = CType(oProject.Object, VsWebSite.VSWebSite)
                Catch
                End Try

                If Not oWebSite Is Nothing Then

                    Dim oRefAssembly As VsWebSite.AssemblyReference

                    ' Each count runs in its own Try because the web site counter rethrows, so one
                    ' unloadable reference drops only its own share of the total.
                    For Each oRefAssembly In oWebSite.References
                        Try
                            iItemCount += LoadInterfaces_TypeCount_WebSite(oRefAssembly.StrongName)
                        Catch ex As Exception
                        End Try
                    Next

                    oIdeSbr = New CodeSMART2008_2K5.Utility.IdeStatusBar
                    oIdeSbr.Init(m_dteMain, iItemCount, "Loading interfaces...")

                    For Each oRefAssembly In oWebSite.References
                        Try
                            LoadInterfaces_ForThisReference_WebSite(oRefAssembly.StrongName)
                        Catch
                        End Try
                    Next

                End If
            End If

            ' oIdeSbr may still be Nothing when neither project branch ran during the first load.
            If Not oIdeSbr Is Nothing Then oIdeSbr.Clear()

        End If

        ' Selecting the first entry raises SelectedIndexChanged, which enables OK through
        ' UpdateInsertButton.
        If cmbInterfaces.Items.Count > 0 Then
            cmbInterfaces.SelectedIndex = 0
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' An Integer's runtime type is System.Int32, which lives in the core library, so GetAssembly
    ''' returns that assembly. The local's value plays no part.
    ''' </summary>
    Private Function LoadInterfaces_MscorlibAssembly() As System.Reflection.Assembly
        Dim oType As Integer
        LoadInterfaces_MscorlibAssembly = System.Reflection.Assembly.GetAssembly(oType.GetType)
    End Function

    ''' <summary>
    ''' Returns 0 for an empty name. Otherwise it loads the assembly by display name and returns the
    ''' number of all its types. Any exception is rethrown to LoadInterfaces, which discards it for
    ''' that reference.
    ''' </summary>
    Private Function LoadInterfaces_TypeCount_WebSite(ByVal sRefName As String) As Integer

        Dim oAssembly As System.Reflection.Assembly
        Dim oType() As System.Type = Nothing
        Dim ex As Exception

        Try
            If sRefName.Length = 0 Then Return 0

            oAssembly = System.Reflection.Assembly.Load(sRefName)
            oType = oAssembly.GetTypes()
            Return oType.GetLength(0)
        Catch ex
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Web site variant of LoadInterfaces_ForThisReference. It stores the strong name in each
    ''' MyComboItem as sAsm, so cmdOK_Click's LoadFrom on that text fails and its fallback to
    ''' Assembly.Load finds the assembly again.
    ''' </summary>
    Private Sub LoadInterfaces_ForThisReference_WebSite(ByVal sRefName As String)

        Dim oAssembly As System.Reflection.Assembly
        Dim oType() As System.Type = Nothing
        Dim t As System.Type
        Dim sAsmLoc As String = ""
        Dim sFullName As String = ""
        Dim mci As MyComboItem

        Try
            If sRefName.Length = 0 Then Exit Sub

            oAssembly = System.Reflection.Assembly.Load(sRefName)

            Try
                ' When GetTypes fails, oType stays Nothing and the assembly contributes neither
                ' items nor progress steps.
                oType = oAssembly.GetTypes()
            Catch
            End Try
            If oType Is Nothing Then Exit Sub

            For Each t In oType

                ' Type.IsPublic is False for nested types, so only top-level public interfaces are
                ' listed, and generic interfaces are left out as well.
                If (t.IsInterface AndAlso t.IsPublic AndAlso Not t.IsGenericType) Then

                    mci = New MyComboItem(sRefName, t.Name, t.FullName, chkShowParentNamespace.Checked)
                    cmbInterfaces.Items.Add(mci)

                End If

                ' Progress advances for every type, not just listed interfaces, matching what the
                ' counting pass added.
                oIdeSbr.IncrementOnly(1)

            Next

        Catch ex As System.BadImageFormatException
            ' A file that is not a valid managed assembly gets its own message naming the file.
            ' Any other failure goes to the shared exception reporter.
            MsgBox("The '" & ex.FileName & "' assembly file has an invalid format.", MsgBoxStyle.Exclamation, "CodeSMART")
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while loading interfaces.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 for an empty path, a missing file, or any load or GetTypes failure, so a bad
    ''' reference only shortens the progress total.
    ''' </summary>
    Private Function LoadInterfaces_TypeCount(ByVal sFileName As String) As Integer
        Try
            Dim oAssembly As System.Reflection.Assembly
            Dim oType() As System.Type

            If sFileName.Length = 0 Then Return 0
            If Not System.IO.File.Exists(sFileName) Then Return 0

            oAssembly = System.Reflection.Assembly.LoadFrom(sFileName)
            oType = oAssembly.GetTypes()
            LoadInterfaces_TypeCount = oType.GetLength(0)
        Catch
            LoadInterfaces_TypeCount = 0
        End Try
    End Function

    ''' <summary>
    ''' Loads the referenced file by path and adds each top-level public non-generic interface. The
    ''' file path is stored in the item so cmdOK_Click can load the same file again. Missing files
    ''' are skipped silently.
    ''' </summary>
    Private Sub LoadInterfaces_ForThisReference(ByVal sFileName As String)

        Dim oAssembly As System.Reflection.Assembly
        Dim oType() As System.Type = Nothing
        Dim t As System.Type
        Dim sAsmLoc As String = ""
        Dim sFullName As String = ""
        Dim mci As MyComboItem

        Try
            If sFileName.Length = 0 Then Exit Sub

            Try
                If Not System.IO.File.Exists(sFileName) Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            oAssembly = System.Reflection.Assembly.LoadFrom(sFileName)

            Try
                oType = oAssembly.GetTypes()
            Catch
            End Try
            If oType Is Nothing Then Exit Sub

            For Each t In oType

                If (t.IsInterface AndAlso t.IsPublic AndAlso Not t.IsGenericType) Then

                    mci = New MyComboItem(sFileName, t.Name, t.FullName, chkShowParentNamespace.Checked)
                    cmbInterfaces.Items.Add(mci)

                End If

                oIdeSbr.IncrementOnly(1)

            Next

        Catch ex As System.BadImageFormatException
            MsgBox("The '" & ex.FileName & "' assembly file has an invalid format.", MsgBoxStyle.Exclamation, "CodeSMART")
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while loading interfaces.", ex)
        End Try

    End Sub

    '
    Private m_bActivateOnce As Boolean
    ''' <summary>
    ''' Activated fires every time the form regains focus, so m_bActivateOnce limits the refresh,
    ''' first-item selection and combo text selection to the first activation. On Error Resume Next
    ''' lets the form open even if one of those steps fails.
    ''' </summary>
    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        '   This is being reentered all the time =o(.
        On Error Resume Next
        If Not m_bActivateOnce Then
            Me.Refresh()
            If cmbInterfaces.Items.Count > 0 Then cmbInterfaces.SelectedIndex = 0
            m_bActivateOnce = True

            cmbInterfaces_Enter(Nothing, New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Resolves the combo text to an item, loads its assembly again, and stores the interface in
    ''' m_Type. When the text matches no item, m_bOK stays False and the form just closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim oFrm As CSuppGlobal = New CSuppGlobalClass()
        If m_iTimes > 0 Then oFrm.ShowWarning("This feature is available two times per session in the evaluation version.")

        Try

            Dim oAsm As System.Reflection.Assembly
            Dim mciFromCmb As MyComboItem
            Dim iItemNeeded As Integer

            oAsm = Nothing
            mciFromCmb = Nothing
            ' FindString returns the first item whose display text starts with the trimmed combo
            ' text, ignoring case. With namespaces shown, an item reads, for example, "IDisposable
            ' (System)".
            iItemNeeded = cmbInterfaces.FindString(cmbInterfaces.Text.Trim())
            If iItemNeeded > -1 Then
                mciFromCmb = CType(cmbInterfaces.Items.Item(iItemNeeded), MyComboItem)
            End If

            If Not (mciFromCmb Is Nothing) Then
                Try
                    '  Do not cache any DLL's just in case ID
                    Try
                        ' LoadFrom succeeds for items that hold a file path. For web site items
                        ' sAsm is a strong name, LoadFrom throws, and Assembly.Load is tried next.
                        oAsm = System.Reflection.Assembly.LoadFrom(mciFromCmb.sAsm)
                    Catch
                    End Try
                    If oAsm Is Nothing Then
                        oAsm = System.Reflection.Assembly.Load(mciFromCmb.sAsm)
                    End If
                    m_Type = oAsm.GetType(mciFromCmb.sFullName)
                    ' Set even when GetType returns Nothing. GenerateCode then stops at its m_Type
                    ' check.
                    m_bOK = True
                Catch ex As Exception
                    CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while loading assembly or loading type from assembly.", ex)
                End Try
            End If
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while implementing the chosen interface.", ex)
        Finally
            ' Close runs on every path, ending the ShowDialog in GenerateCode_GetSelectedType.
            ' DoEvents lets the closing messages be processed before control returns.
            Me.Close()
            System.Windows.Forms.Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Both selection and typed-text changes re-run UpdateInsertButton, so OK tracks whatever the
    ''' combo currently shows.
    ''' </summary>
    Private Sub cmbInterfaces_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterfaces.SelectedIndexChanged
        UpdateInsertButton()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' The topic path is resolved by the help object prepared through InitHtmlHelp in Init.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_Interface.htm")
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an "Implements" statement at the first body line and builds the member text from
    ''' tpX.GetMembers, which for an interface lists only its own members. It inserts that text
    ''' before the type's closing line, then recurses into tpX.GetInterfaces to add base interfaces.
    ''' For example, IList adds ICollection, whose call adds IEnumerable. Back in the IList loop,
    ''' IEnumerable is then already present and is skipped silently, because only the top call shows
    ''' the duplicate message.
    ''' </summary>
    Private Sub GenerateCode_ImplIntfVB( _
        ByVal tpX As System.Type, _
        ByVal clsX As EnvDTE.CodeType, _
        ByVal sInterfaceName As String, _
        ByVal bEncloseInRegion As Boolean, _
        Optional ByVal bFirstCall As Boolean = False _
    )
        Dim bError As Boolean = False
        Dim ep As EnvDTE.EditPoint
        Dim i As Integer
        Dim mbd As MemberData
        Dim mi As System.Reflection.MemberInfo
        Dim mti As System.Reflection.MethodInfo
        Dim ei As System.Reflection.EventInfo
        Dim pi As System.Reflection.PropertyInfo
        Dim sMemberCode As String
        Dim sImplements As String
        Dim sImplementsClause As String
        Dim bRegionAdded As Boolean
        Dim obm As CVBMembersReflection

        sMemberCode = ""
        ep = Nothing
        bRegionAdded = False
        sImplements = ""

        ' Non-interface types return without any message or insertion.
        If Not tpX.IsInterface Then Exit Sub

        ' Only the short Name of the interface is passed to the presence check, together with the
        ' class to search.
        If Not Globals_Local.TypeHasInterface(clsX, tpX.Name, True, True) Then

            ' The Implements line goes to the start of the first body line, while the member text
            ' is added later at the end of the body.
            ep = Globals_Local.VBGetFirstBodyLine(clsX)
            ep.StartOfLine()
            ep.Insert("Implements " & tpX.FullName & vbCrLf)

            sImplementsClause = ""

            ' Each member appends its own name to this clause, for example "Implements
            ' System.IDisposable." followed by "Dispose".
            sImplementsClause = "Implements " & tpX.FullName & "."

            If bEncloseInRegion Then
                ' With the option on, the region looks like #Region "IDisposable Interface
                ' Implementation" and is closed after the last member.
                sImplements = sImplements & vbCrLf & "#Region """ & tpX.Name & " Interface Implementation" & Chr(34) & vbCrLf
                bRegionAdded = True
            End If

            Dim pr As System.Reflection.PropertyInfo()
            Dim ee As System.Reflection.EventInfo()
            Dim mm As System.Reflection.MemberInfo()

            ' pr and ee let the Method case recognise property and event accessor methods, which
            ' GetMembers also lists as methods. Each property and event is then emitted once,
            ' through its own case.
            pr = tpX.GetProperties()
            ee = tpX.GetEvents()
            mm = tpX.GetMembers()

            obm = New CVBMembersReflection

            For i = 0 To mm.Length - 1

                sMemberCode = ""

                mi = mm(i)
                m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & mi.Name

                Select Case mi.MemberType

                    Case MemberTypes.Event
                        ei = CType(mi, System.Reflection.EventInfo)
                        ' The event body takes its parameter list from the handler delegate's
                        ' Invoke method.
                        mbd = obm.GetEventBody(ei, sImplementsClause & ei.Name, sInterfaceName)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", True), "")) & _
                            mbd.FullBody

                    Case MemberTypes.Method
                        mti = CType(mi, System.Reflection.MethodInfo)
                        ' Accessors such as get_Count or add_Changed are skipped here so they do
                        ' not also appear as separate Function or Sub stubs.
                        If MethodIsProperty(mti, pr) Or MethodIsEvent(mti, ee) Then Continue For
                        mbd = obm.GetMethodBody(mti, sImplementsClause & mti.Name, sInterfaceName)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", True), "")) & _
                            mbd.FullBody

                    Case MemberTypes.Property
                        pi = CType(mi, System.Reflection.PropertyInfo)
                        mbd = obm.GetPropertyBody(pi, sImplementsClause & pi.Name, sInterfaceName)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", True), "")) & _
                            mbd.FullBody

                End Select

                ' Member kinds other than event, method and property leave sMemberCode empty and
                ' add nothing.
                If sMemberCode.Length > 0 Then sImplements += sMemberCode

            Next

            If bRegionAdded Then sImplements = sImplements & vbCrLf & "#End Region" & vbCrLf

            sImplements += vbCrLf

            ' Text is inserted at the start of the line that holds the body end point, so it lands
            ' before the closing End Class or End Structure line.
            ep = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ep.StartOfLine()
            ep.Insert(sImplements)

        Else
            If bFirstCall Then
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation, "CodeSMART")
                bError = True
            End If
        End If

        ' Recursion happens only when no duplicate was reported. Nested calls get bFirstCall False
        ' and recompute the name prefix from the setting with the base interface's own name.
        If Not bError Then
            Dim implementedInterfaces() As System.Type = tpX.GetInterfaces()

            If Not implementedInterfaces Is Nothing Then
                If implementedInterfaces.Length > 0 Then
                    For i = 0 To implementedInterfaces.Length - 1
                        GenerateCode_ImplIntfVB(implementedInterfaces(i), clsX, _
                                       CStr(IIf(CBool(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True)), implementedInterfaces(i).Name & "_", "")), bEncloseInRegion)
                    Next
                End If
            End If

            If bFirstCall Then
                Try
                    ' Formats the whole document once, from the top call only; any failure of the
                    ' command is ignored.
                    m_dteMain.ExecuteCommand("Edit.FormatDocument", "")
                Catch
                End Try
            End If

        End If

        m_dteMain.StatusBar.Clear()
        obm = Nothing
    End Sub

    Private Sub GenerateCode_ImplIntfCS( _
        ByVal tpX As System.Type, _
        ByVal clsX As EnvDTE.CodeType, _
        ByVal sInterfaceName As String, _
        ByVal bEncloseInRegion As Boolean, _
        Optional ByVal bFirstCall As Boolean = False _
    )
        Dim bError As Boolean = False
        Dim i As Integer
        Dim mbd As MemberData
        Dim mi As System.Reflection.MemberInfo
        Dim mti As System.Reflection.MethodInfo
        Dim ei As System.Reflection.EventInfo
        Dim pi As System.Reflection.PropertyInfo
        Dim sMemberCode As String
        Dim sImplements As String
        Dim ep As EnvDTE.EditPoint = Nothing
        Dim bRegionAdded As Boolean
        Dim cel As CodeElements
        Dim obm As CCSMembersReflection

        bRegionAdded = False
        sMemberCode = ""
        sImplements = ""

        If Not tpX.IsInterface Then Exit Sub

        If Not Globals_Local.TypeHasInterface(clsX, tpX.Name, True, True) Then
            Globals_Local.AddInterfaceCS(clsX, tpX.FullName, True, True)

            If bEncloseInRegion Then
                sImplements = sImplements & vbCrLf & "#region """ & tpX.Name & " Interface Implementation" & Chr(34) & vbCrLf
                bRegionAdded = True
            End If

            Dim pr As System.Reflection.PropertyInfo()
            Dim ee As System.Reflection.EventInfo()
            Dim mm As System.Reflection.MemberInfo()

            pr = tpX.GetProperties()
            ee = tpX.GetEvents()
            mm = tpX.GetMembers()

            obm = New CCSMembersReflection

            For i = 0 To mm.Length - 1

                mi = mm(i)
                sMemberCode = ""
                m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & mi.Name

                Select Case mi.MemberType

                    Case MemberTypes.Event
                        ei = CType(mi, System.Reflection.EventInfo)
                        ' C# events are emitted as field-like "public event" declarations with no
                        ' accessor bodies.
                        mbd = obm.GetEventBody(ei)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", False), "")) & _
                            mbd.FullBody

                    Case MemberTypes.Method
                        mti = CType(mi, System.Reflection.MethodInfo)
                        If MethodIsProperty(mti, pr) Or MethodIsEvent(mti, ee) Then Continue For
                        mbd = obm.GetMethodBody(mti, tpX.Name)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", False), "")) & _
                            mbd.FullBody

                    Case MemberTypes.Property
                        pi = CType(mi, System.Reflection.PropertyInfo)
                        mbd = obm.GetPropertyBody(pi, tpX.Name)
                        sMemberCode = vbCrLf & CStr(IIf(chkGenerateComments.Checked, _
                            SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", False), "")) & _
                            mbd.FullBody

                End Select

                If sMemberCode.Length > 0 Then sImplements += sMemberCode

            Next

            ' C# spells the region directives in lower case, matching the label set in
            ' GenerateCode.
            If bRegionAdded Then sImplements = sImplements & vbCrLf & "#endregion" & vbCrLf
            sImplements = sImplements & vbCrLf

            ep = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ep.CharLeft(1)
            ep.Insert(sImplements)
            cel = clsX.Members

        Else
            If bFirstCall Then
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation, "CodeSMART")
                bError = True
            End If
        End If

        If Not bError Then

            Dim implementedInterfaces() As System.Type = tpX.GetInterfaces()
            If Not implementedInterfaces Is Nothing Then
                If implementedInterfaces.Length > 0 Then
                    For i = 0 To implementedInterfaces.Length - 1
                        GenerateCode_ImplIntfCS(implementedInterfaces(i), clsX, _
                            CStr(IIf(CBool(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True)), implementedInterfaces(i).Name & "_", "")), bEncloseInRegion)
                    Next
                End If
            End If

            If bFirstCall Then
                ' ep is set only when this top call inserted text. SmartFormat then re-indents
                ' from the start of the document to its end, covering text added by the nested
                ' calls too.
                ep.StartOfDocument()
                ep.SmartFormat(ep.Parent.EndPoint)
            End If

        End If

        m_dteMain.StatusBar.Clear()
        obm = Nothing

    End Sub

    ''' <summary>
    ''' Returns True when methodInfo is the getter or setter of one of the given properties,
    ''' comparing by reference with Is and including non-public accessors. When properties is
    ''' Nothing, all properties of the declaring type are read instead. Falling out of the loop
    ''' returns the Boolean default, False.
    ''' </summary>
    Private Function MethodIsProperty(ByVal methodInfo As System.Reflection.MethodInfo, ByVal properties As System.Reflection.PropertyInfo()) As Boolean
        Dim i As Integer = 0
        Dim t As System.Type
        Dim miGet As System.Reflection.MethodInfo
        Dim miSet As System.Reflection.MethodInfo
        Dim props() As PropertyInfo
        Dim prop As PropertyInfo

        If properties Is Nothing Then
            If methodInfo.DeclaringType Is Nothing Then Return False
            t = Nothing
            props = Nothing
            t = methodInfo.DeclaringType
            props = t.GetProperties(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Else
            props = properties
        End If

        For i = 0 To props.Length - 1
            prop = props(i)
            miGet = prop.GetGetMethod(True)
            miSet = prop.GetSetMethod(True)
            If (miGet Is methodInfo) Or (miSet Is methodInfo) Then Return True
        Next

    End Function

    ''' <summary>
    ''' Same test as MethodIsProperty, but against event add and remove accessors, so event plumbing
    ''' methods are not emitted as plain methods.
    ''' </summary>
    Private Function MethodIsEvent(ByVal methodInfo As System.Reflection.MethodInfo, ByVal events As System.Reflection.EventInfo()) As Boolean
        Dim t As System.Type
        Dim i As Integer = 0
        Dim evs As System.Reflection.EventInfo()
        Dim ev As System.Reflection.EventInfo

        If events Is Nothing Then
            If methodInfo.DeclaringType Is Nothing Then Return False
            t = Nothing
            evs = Nothing
            t = methodInfo.DeclaringType
            evs = t.GetEvents(BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Else
            evs = events
        End If

        For i = 0 To evs.Length - 1
            ev = evs(i)
            If ev.GetAddMethod(True) Is methodInfo Or ev.GetRemoveMethod(True) Is methodInfo Or ev.GetRemoveMethod(True) Is methodInfo Then Return True
        Next

    End Function

    ''' <summary>
    ''' MyComboItem.ToString reads the bShowNsp value fixed at construction, so changing the
    ''' checkbox needs a full reload to change how every item is displayed.
    ''' </summary>
    Private Sub chkShowParentNamespace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowParentNamespace.CheckedChanged
        Try
            If m_bCheckboxEventFlag_DontLoadInterfaces Then Exit Sub

            LoadInterfaces()
            If cmbInterfaces.Items.Count > 0 Then _
                cmbInterfaces.SelectedIndex = 0
        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception caught by generic procedure handler while loading interfaces.", ex)
        End Try
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting the whole text lets typing replace the current entry instead of appending to it.
    ''' </summary>
    Private Sub cmbInterfaces_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterfaces.Enter
        lblHint.Text = sHintcmbInterfaces
        With cmbInterfaces
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Shared Function MakeToDoComment(ByVal sMethodName As String, ByVal sInterfaceName As String) As String
        Return " TODO: Add " & sInterfaceName & "." & sMethodName & " implementation here"
    End Function

    ''' <summary>
    ''' Runs whenever Close is called, from OK, Cancel or the window frame. It stops the hint timer
    ''' so Elapsed cannot fire on a closing form, saves the window position, and writes each
    ''' checkbox as 1 or 0 under S_REG_KEY. Every step is wrapped so one failure does not stop the
    ''' close.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        m_oSmartCombo = Nothing

        Try
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try

        m_oFormRestore = Nothing

        If Not (m_oAppSettings_HKCU Is Nothing) Then
            With m_oAppSettings_HKCU
                Try
                    .SaveSetting(S_REG_KEY, "ShowParentNamespace", IIf(chkShowParentNamespace.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
                Catch
                End Try
            End With
        End If

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub


    Private Sub cmbInterfaces_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterfaces.TextChanged
        UpdateInsertButton()
    End Sub

    ''' <summary>
    ''' OK is enabled only when the trimmed text equals an item's display text exactly;
    ''' FindStringExact ignores case. Empty text leaves i at -1, which disables the button.
    ''' </summary>
    Private Sub UpdateInsertButton()
        On Error Resume Next

        Dim i As Integer = -1
        Dim TypeFullName As String = ""

        TypeFullName = (cmbInterfaces.Text).Trim()
        If TypeFullName.Length > 0 Then
            i = cmbInterfaces.FindStringExact(TypeFullName)
        End If

        cmdOK.Enabled = (i > -1)

    End Sub

#Region " Code Generation Helpers "

    Private Shared Function GetDefaultReturnSequence(ByVal tX As System.Type, _
                                              ByVal sToDoComment As String, _
                                              ByVal bVB As Boolean, _
                                      Optional ByVal sReturnType As String = "") As String

        Dim sToDo As String = ""
        Dim sType As String = ""
        Dim sContent As String = ""

        If Not tX.Name.Equals("Void") Then

            ' GetTypeCode returns the underlying code for enums, so an enum return gets "retValue
            ' = 0" with the enum's own type text supplied through sReturnType.
            Select Case Type.GetTypeCode(tX)
                Case TypeCode.Boolean
                    sType = IIf(bVB, "Boolean", "bool")
                    sContent = IIf(bVB, "False", "false")
                Case TypeCode.Byte
                    sType = IIf(bVB, "Byte", "byte")
                    sContent = "0"
                Case TypeCode.Decimal
                    sType = IIf(bVB, "Decimal", "decimal")
                    sContent = "0"
                Case TypeCode.Double
                    sType = IIf(bVB, "Double", "double")
                    sContent = "0"
                Case TypeCode.Int16
                    sType = IIf(bVB, "Short", "short")
                    sContent = "0"
                Case TypeCode.Int32
                    sType = IIf(bVB, "Integer", "int")
                    sContent = "0"
                Case TypeCode.Int64
                    sType = IIf(bVB, "Long", "long")
                    sContent = "0"
                Case TypeCode.SByte
                    sType = IIf(bVB, "", "sbyte")
                    sContent = "0"
                Case TypeCode.Single
                    sType = IIf(bVB, "Single", "float")
                    sContent = "0"
                Case TypeCode.UInt16
                    sType = IIf(bVB, "", "ushort")
                    sContent = "0"
                Case TypeCode.UInt32
                    sType = IIf(bVB, "", "uint")
                    sContent = "0"
                Case TypeCode.UInt64
                    sType = IIf(bVB, "", "ulong")
                    sContent = "0"
                Case TypeCode.Char
                    sType = IIf(bVB, "Char", "char")
                    sContent = IIf(bVB, "ChrW(0)", "'\x0000'")
                Case TypeCode.String
                    sType = IIf(bVB, "String", "string")
                    sContent = """"""
                Case TypeCode.DateTime
                    sType = IIf(bVB, "Date", "DateTime")
                    sContent = "System.DateTime.Now"
                Case TypeCode.DBNull
                ' Every class, interface, array and struct without a dedicated code lands here and
                ' gets Nothing or null as its placeholder value.
                Case TypeCode.Object
                    sType = tX.FullName
                    If sType.Equals("System.Object") Then
                        sType = IIf(bVB, "Object", "object")
                    End If
                    sContent = IIf(bVB, "Nothing", "null")
                Case TypeCode.Empty
                Case Else

            End Select

        End If

        If sType.Length > 0 Then
            If bVB Then
                If sReturnType.Length > 0 Then
                    sType = sReturnType
                Else
                    sType = " As " & sType
                End If
                GetDefaultReturnSequence = "Dim retValue" & sType & vbCrLf & vbCrLf & _
                    sToDoComment & vbCrLf & _
                    "' " & S_PLEASE_REPLACE_THIS_CODE & vbCrLf & _
                    "retValue = " & sContent & vbCrLf & vbCrLf & _
                    "Return retValue" & vbCrLf
            Else
                ' C# callers pass the bare type name, for example "int", so the declaration reads
                ' "int retValue;".
                If sReturnType.Length > 0 Then sType = sReturnType
                GetDefaultReturnSequence = sType & " retValue;" & vbCrLf & vbCrLf & _
                    sToDoComment & vbCrLf & _
                    "// " & S_PLEASE_REPLACE_THIS_CODE & vbCrLf & _
                    "retValue = " & sContent & ";" & vbCrLf & vbCrLf & _
                    "return retValue;" & vbCrLf
            End If
        Else

            GetDefaultReturnSequence = sToDoComment

        End If

    End Function

    ''' <summary>
    ''' Pairs a parameter's name with the full name of its type, as filled in by GetParamData.
    ''' </summary>
    Private Structure ParamData
        Public ParamName As String
        Public ParamType As String
    End Structure

    ''' <summary>
    ''' Copies each parameter's Name and ParameterType.FullName into a ParamData entry at the same
    ''' index.
    ''' </summary>
    Private Shared Function GetParamData(ByVal ParamInfo As System.Reflection.ParameterInfo()) As ParamData()

        Dim sName As String
        Dim sType As String
        Dim i As Integer
        Dim r As ParamData() = New ParamData(ParamInfo.Length) {}
        Dim sEmpty As String = ""

        For i = 0 To ParamInfo.Length - 1
            With ParamInfo(i)
                sName = .Name
                sType = .ParameterType.FullName
            End With
            r(i).ParamName = sName
            r(i).ParamType = sType
        Next

        Return r

    End Function

#End Region

    ''' <summary>
    ''' Enter handlers show their hint at once, bypassing the 500 ms delay that MouseMove goes
    ''' through.
    ''' </summary>
    Private Sub chkShowParentNamespace_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowParentNamespace.Enter
        lblHint.Text = sHintchkShowParentNamespace
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

#Region " Various Initializations "
    '
    '   Called right after the form window is created
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' This is being reentered all the time =o(.
        On Error Resume Next
        ' MyBase.OnLoad raises Load, so ImplementInterface_Load restores the window position
        ' before the font and hint setup below.
        MyBase.OnLoad(e)

        Globals_Local.SetControlFont(Me.cmbInterfaces, m_dteMain)

        ' Hint texts must exist before any Enter or MouseMove handler reads them.
        ' ClearDescription(-1, -1) then queues the default hint, because -1, -1 always passes
        ' ShowDescription.
        SetHintVariables()
        ' Initialize tool help description for all of the fields.
        ClearDescription(-1, -1)
    End Sub

#End Region

#Region " Set cmbInterfaces "

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click

        Try

            Dim oMgr As SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager
            ' The manager gets the same context objects that Init received.
            oMgr = New SyvoRix.CodeSMART2008_2K5.Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oMgr.ShowManager()
            oMgr = Nothing

        Catch ex As Exception
            CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#End Region

#Region " On Mouse Move "

    ''' <summary>
    ''' SynchronizingObject is set to the form when the timer is created, so Elapsed runs on the UI
    ''' thread and may write lblHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private Sub SetHintVariables()
        sHintcmbInterfaces = "Select the interface to implement."
        sHintchkShowParentNamespace = "Check to make sure that all available interfaces are displayed in the corresponding combo box with fully qualified names."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdOK = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

    ''' <summary>
    ''' Each MouseMove handler queues its control's hint through SetDelayedHint, passing mouse
    ''' coordinates relative to that control.
    ''' </summary>
    Private Sub cmbInterfaces_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbInterfaces.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbInterfaces)
    End Sub

    Private Sub chkShowParentNamespace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowParentNamespace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowParentNamespace)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdOK)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Passing no hint queues the default text. The form's own MouseMove uses this, so moving over
    ''' empty form area brings the default text back.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Debounces hint changes. It returns early when the coordinates have not changed or the same
    ''' text is already queued; otherwise it restarts the 500 ms timer with Stop then Start. The
    ''' label therefore changes only after half a second without a newer hint: moving from OK to
    ''' Cancel within that time shows only the Cancel hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
        Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        If Not ShowDescription(X, Y) Then Exit Sub
        If sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer()
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()

    End Sub

    ''' <summary>
    ''' Stopping in the handler makes the timer fire once per queued hint. An empty queued hint
    ''' falls back to the default text.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    ''' <summary>
    ''' Last coordinates accepted by ShowDescription. Both start at 0, so a first move reported at
    ''' 0, 0 counts as no change.
    ''' </summary>
    Private m_CurX, m_CurY As Integer

    ''' <summary>
    ''' -1, -1 always returns True without being recorded. A repeat of the last coordinates returns
    ''' False. Any other pair is stored and returns True.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf m_CurX = X And m_CurY = Y Then
            ShowDescription = False
        Else
            m_CurX = X
            m_CurY = Y
            ShowDescription = True
        End If
    End Function


#End Region

    ''' <summary>
    ''' Created here rather than in Init because OnClosing later calls SavePosition on this same
    ''' instance.
    ''' </summary>
    Private Sub ImplementInterface_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Builds VB declarations for interface members from reflection data and returns them as
    ''' MemberData. Signature holds the name with its parameter list, and FullBody holds the
    ''' complete declaration with its Implements clause on a continuation line and a stub body.
    ''' </summary>
    Private Class CVBMembersReflection

#Region "Added implmemnation"

        '   Added reflected member signature
        Public Event MethodAdded(ByVal sMethodSig As String)

        '   Added reflected member signature
        Public Event PropertyAdded(ByVal sPropSig As String)

        '   Added reflected member signature
        Public Event EventAdded(ByVal sEventSig As String)

#End Region

#Region "Class specific code"

        Public Function GetMethodBody( _
                        ByVal miX As MethodInfo, _
                        ByVal sImplements As String, _
                        ByVal sInterfaceName As String _
        ) As MemberData
            Dim sModifier As String = ""
            Dim sFunction As String = ""
            Dim sLeadIn As String = ""
            Dim sName As String = ""
            Dim sParams As String = ""
            Dim sBody As String = ""
            Dim sLeadOut As String = ""
            Dim sReturn As String = ""

            Dim md As MemberData = New MemberData(True)

            sModifier = GetMethodBody_Modifiers(miX)
            If miX.ReturnType.Name <> "Void" Then
                sFunction = "Function "
                sReturn = GetTypeDescription(miX.ReturnType, True)
            Else
                sFunction = "Sub "
                sReturn = ""
            End If

            If (miX.MemberType = MemberTypes.Constructor) Then
                sName = "New"
            Else
                sName = miX.Name
            End If

            Dim sInterfaceNameHow As String = ""

            sInterfaceNameHow = miX.DeclaringType.Name

            sParams = GetParameters(miX.GetParameters)
            ' sReturn is passed as the return type text, so the retValue declaration uses the same
            ' " As X" text as the signature.
            sBody = vbCrLf & GetDefaultReturnSequence(miX.ReturnType, "'" & MakeToDoComment(miX.Name, sInterfaceNameHow), True, sReturn) & vbCrLf
            sLeadOut = "End " & sFunction

            md.Signature = sName & "(" & sParams & ")"
            md.FullBody = sLeadIn & sModifier & sFunction & sInterfaceName & sName & "(" & sParams & ")" & sReturn & " _" & vbCrLf & _
                          "        " & sImplements & sBody & sLeadOut & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' Marks the property Default when it is among the reflected type's default members, such
        ''' as IList.Item. offset is the number of index parameters, so the Set parameter list skips
        ''' them: IList.Item's setter has (index, value), offset 1, giving "Set(ByVal Value As
        ''' Object)". When only one accessor exists, the property is marked ReadOnly or WriteOnly.
        ''' </summary>
        Public Function GetPropertyBody( _
                        ByVal piX As PropertyInfo, _
                        ByVal sImplements As String, _
                        ByVal sInterfaceName As String _
        ) As MemberData
            Dim mia() As System.Reflection.MemberInfo = piX.ReflectedType.GetDefaultMembers
            Dim x As Integer = 0
            Dim offset As Integer
            Dim sDefaultPrefix As String = ""
            Dim sModifier As String
            Dim sParams As String = ""
            Dim sType As String = ""
            Dim sGetBody As String = ""
            Dim sSetBody As String = ""
            Dim sLeadOut As String = ""
            Dim mi As MethodInfo
            Dim pia() As ParameterInfo
            Dim md As MemberData = New MemberData(True)

            offset = 0
            If Not mia Is Nothing Then
                For x = 0 To mia.Length - 1
                    If mia(x).Equals(piX) Then
                        sDefaultPrefix = "Default "
                        Exit For
                    End If
                Next
            End If

            pia = piX.GetIndexParameters()
            If Not pia Is Nothing Then
                sParams = GetParameters(pia)
                offset = pia.Length
            End If

            Dim sInterfaceNameHow As String = ""

            sInterfaceNameHow = piX.DeclaringType.Name

            sType = GetTypeDescription(piX.PropertyType, True)

            If piX.CanRead Then
                mi = piX.GetGetMethod(True)
                If Not mi Is Nothing Then
                    ' Get bodies use the property's type text as the return type of the
                    ' placeholder value.
                    sGetBody = Chr(9) & "Get" & vbCrLf & GetDefaultReturnSequence(piX.PropertyType, "'" & MakeToDoComment(piX.Name & ".Get", sInterfaceNameHow), True, sType) & vbCrLf & _
                        Chr(9) & "End Get" & vbCrLf
                End If
            End If

            If piX.CanWrite Then
                mi = piX.GetSetMethod(True)
                If Not mi Is Nothing Then
                    sSetBody = Chr(9) & "Set("
                    sSetBody += GetParameters(mi.GetParameters, offset, True)
                    sSetBody += ")" & vbCrLf & "'" & MakeToDoComment(piX.Name & ".Set", sInterfaceNameHow) & vbCrLf & Chr(9) & "End Set" & vbCrLf
                End If
            End If

            If (sGetBody.Length > 0) And (sSetBody.Length > 0) Then
                sModifier = ""
            Else
                sModifier = IIf(sGetBody.Length > 0, "ReadOnly ", "WriteOnly ")
            End If

            sLeadOut = "End Property"

            md.Signature = piX.Name & "(" & sParams & ")"
            md.FullBody = sDefaultPrefix & sModifier & "Property " & sInterfaceName & piX.Name & "(" & sParams & ") " & sType & " _" & vbCrLf & _
                          "        " & sImplements & vbCrLf & sGetBody & sSetBody & sLeadOut & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' Parameters come from the handler delegate's Invoke method. System.EventHandler gives
        ''' "ByVal sender As Object, ByVal e As System.EventArgs", followed by the Implements clause
        ''' on a continuation line.
        ''' </summary>
        Public Function GetEventBody( _
                               ByVal EventInfo As System.Reflection.EventInfo, _
                               ByVal sImplements As String, _
                               ByVal sInterfaceName As String _
                  ) As MemberData
            Dim sModifier As String = "Public Event "
            Dim sName As String = ""
            Dim sParams As String = ""
            Dim sBody As String = ""
            Dim md As MemberData = New MemberData(True)
            Dim type As System.Type
            Dim m As System.Reflection.MethodInfo


            type = EventInfo.EventHandlerType
            If Not type Is Nothing Then
                m = type.GetMethod("Invoke")
                If Not m Is Nothing Then
                    sParams = GetParameters(m.GetParameters())
                End If
            End If

            sModifier = sModifier & sInterfaceName & EventInfo.Name
            sModifier = sModifier & "(" & sParams & ") _" & vbCrLf
            sModifier = sModifier & "        " & sImplements
            sName = EventInfo.Name

            md.Signature = sName & "(" & sParams & ")"
            md.FullBody = sModifier & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' Each rule overwrites s instead of appending to it, so a later match replaces an earlier
        ''' keyword. For an interface method the virtual block is skipped because
        ''' DeclaringType.IsInterface is True, which leaves "Public " unless the overload test below
        ''' replaces it.
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal MethodBase As MethodInfo) As String
            Dim s As String = ""
            Dim a As MethodAttributes

            If MethodBase Is Nothing Then Return s

            If MethodBase.IsPublic Then
                s = "Public "
            ElseIf MethodBase.IsPrivate Then
                s = "Private "
            ElseIf MethodBase.IsFamily Then
                s = "Protected "
            ElseIf MethodBase.IsAssembly Then
                s = "Friend "
            ElseIf MethodBase.IsFamilyAndAssembly Then
                s = "Protected Friend "
            End If

            If MethodBase.IsStatic Then s = "Shared "

            a = MethodBase.Attributes

            If ((a And MethodAttributes.Final) <> 0) And ((a And MethodAttributes.Virtual) = 0) And ((a And MethodAttributes.VtableLayoutMask) = 0) Then
                a = MethodAttributes.PrivateScope
            End If

            If (a And MethodAttributes.Final) <> 0 Then s = "CantOverride "

            'See if instance member
            If ((a And MethodAttributes.Virtual) <> 0) And Not (MethodBase.DeclaringType Is Nothing) And Not (MethodBase.DeclaringType.IsInterface) Then
                Select Case (a And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask)
                    Case MethodAttributes.PrivateScope     '  0x0000
                        s = "Overrides "
                    Case MethodAttributes.VtableLayoutMask
                        s = "Overridable "
                    Case MethodAttributes.Abstract
                        s = "MustOverride Overrides "
                    Case MethodAttributes.Abstract Or MethodAttributes.VtableLayoutMask
                        s = "MustOverride "
                End Select
            End If

            Try
                ' GetMethod(Name) throws AmbiguousMatchException when the reflected type has more
                ' than one method with that name. The Catch then sets "Overloads ", replacing the
                ' access keyword; for example, two Add methods give "Overloads Function
                ' IFoo_Add(...".
                Dim testMethod As MethodInfo = MethodBase.ReflectedType.GetMethod(MethodBase.Name)
            Catch
                s = "Overloads "
            End Try

            Return s

        End Function

        ''' <summary>
        ''' Joins parameter declarations from iStartIndex onward. The separator is added only after
        ''' the first emitted parameter, so starting at 1 of (index, value) yields just the value
        ''' parameter with no leading comma. IsVBProperty renames emitted parameters to Value.
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo As ParameterInfo(), Optional ByVal iStartIndex As Integer = 0, _
                                       Optional ByVal IsVBProperty As Boolean = False) As String

            Dim s As String = ""
            Dim i As Integer = 0

            For i = 0 To ParamInfo.Length - 1
                If (i >= iStartIndex) Then
                    If i > iStartIndex Then s = s & ", "
                    s = s + GetParameters_ParameterDeclaration(ParamInfo(i), IsVBProperty)
                End If
            Next

            Return s

        End Function

        ''' <summary>
        ''' Example: an optional String parameter with default "abc" gives Optional ByVal s As
        ''' String = "abc". A Boolean default of True gives " = True" through ToString. A Missing or
        ''' absent default becomes " = Nothing". The keyword check runs before the Value rename, so
        ''' a bracketed name is kept as it is.
        ''' </summary>
        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As ParameterInfo, _
                                                            Optional ByVal IsVBProperty As Boolean = False) As String

            Dim s As String = ""
            Dim t As Type = ParamInfo.ParameterType

            If ParamInfo.IsOptional Then s = "Optional "

            If t.IsByRef Then
                s = s & "ByRef "
            Else
                s = s & "ByVal "
            End If

            If IsNameAKeyword(ParamInfo.Name) Then
                s = s & "[" & ParamInfo.Name & "]"
            Else
                If Not IsVBProperty Then
                    s = s & ParamInfo.Name
                Else
                    s = s & "Value"
                End If
            End If

            s = s & GetTypeDescription(t)

            If (ParamInfo.IsOptional) Then
                If (t Is GetType(String)) AndAlso Not ParamInfo.DefaultValue Is Nothing Then
                    s = s & " = " & Chr(34) & ParamInfo.DefaultValue.ToString & Chr(34)
                ElseIf Not ParamInfo.DefaultValue Is Nothing Then
                    Dim str As String = ""
                    str = ParamInfo.DefaultValue.ToString
                    If str.Equals("System.Reflection.Missing") Then str = "Nothing"
                    s = s & " = " & str
                Else
                    s = s & " = Nothing"
                End If
            End If

            Return s

        End Function

        ''' <summary>
        ''' The name is padded with spaces and searched case-insensitively, so only whole words from
        ''' the list match. For example, "Property" is bracketed but "Prop" is not.
        ''' </summary>
        Private Function IsNameAKeyword(ByVal Name As String) As Boolean
            Dim bRet As Boolean = False
            Dim sVBKeywords As String = " assembly property function sub"
            Name = " " & Trim(Name) & " "
            bRet = InStr(1, sVBKeywords, Name, CompareMethod.Text) > 0
            Return bRet
        End Function

        ''' <summary>
        ''' Strips array, pointer and by-ref marks, maps common runtime names to VB keywords, and
        ''' otherwise uses the full type name. Arrays give " As X()" when PostfixArrayMarks is set,
        ''' used for return and property types, or "() As X" for parameters. An Int32 array
        ''' parameter therefore reads "ByVal a() As Integer".
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, _
                                     Optional ByVal PostfixArrayMarks As Boolean = False) As String
            Dim MyTypeName As String = ""
            Dim bIsArray As Boolean = False
            MyTypeName = ty.Name
            If MyTypeName.EndsWith("[]") Then
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 2)
                bIsArray = True
            End If
            If MyTypeName.EndsWith("*") Then '  Long pointer
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
            End If
            If MyTypeName.EndsWith("&") Then 'By ref operator
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
            End If

            Select Case MyTypeName
                Case Is = "DateTime"
                    MyTypeName = "Date"
                Case Is = "Int16"
                    MyTypeName = "Short"
                Case Is = "Int32"
                    MyTypeName = "Integer"
                Case Is = "Int64"
                    MyTypeName = "Long"
                Case Is = "Void"
                    MyTypeName = ""
                Case Is = "Boolean"
                Case Is = "Byte"
                Case Is = "Char"
                Case Is = "Decimal"
                Case Is = "Double"
                Case Is = "Object"
                Case Is = "Single"
                Case Is = "String"
                Case Else
                    '  Class References.
                    MyTypeName = ty.FullName
                    If MyTypeName.EndsWith("&") Then 'By ref operator
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
                    End If
                    If MyTypeName.EndsWith("[]") Then
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 2)
                        bIsArray = True
                    End If
                    If MyTypeName.EndsWith("*") Then '  Long pointer
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
                    End If
            End Select

            If Not bIsArray Then
                MyTypeName = " As " & MyTypeName
            Else
                If PostfixArrayMarks Then
                    MyTypeName = " As " & MyTypeName & "()"
                Else
                    MyTypeName = "() As " & MyTypeName
                End If
            End If

            Return MyTypeName

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Builds C# member declarations with no Implements clause; each member is a public declaration
    ''' with the same name as the interface member.
    ''' </summary>
    Private Class CCSMembersReflection

#Region "Added implmemnation"

        '   Added reflected member signature
        Public Event MethodAdded(ByVal sMethodSig As String)

        '   Added reflected member signature
        Public Event PropertyAdded(ByVal sPropSig As String)

        '   Added reflected member signature
        Public Event EventAdded(ByVal sEventSig As String)

#End Region

#Region "Class specific code"

        Public Function GetMethodBody( _
                        ByVal miX As MethodInfo, _
                        ByVal sInterfaceName As String _
        ) As MemberData
            Dim sParams As String = ""
            Dim sReturn As String = ""
            Dim sBody As String = ""
            Dim md As MemberData = New MemberData(True)

            sReturn = GetTypeDescription(miX.ReturnType, True)
            sParams = GetParameters(miX.GetParameters)
            sBody = vbCrLf & "{" & vbCrLf & GetDefaultReturnSequence(miX.ReturnType, "//" & MakeToDoComment(miX.Name, sInterfaceName), False, sReturn) & vbCrLf & "}"

            md.Signature = miX.Name & "(" & sParams & ")"
            md.FullBody = GetMethodBody_Modifiers(miX) & sReturn & " " & miX.Name & "(" & sParams & ")" & sBody & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' A property with index parameters becomes an indexer. IList.Item, for example, gives
        ''' "public object this[int index]" with get and set blocks inside braces; any other
        ''' property uses its own name.
        ''' </summary>
        Public Function GetPropertyBody( _
                        ByVal piX As PropertyInfo, ByVal sInterfaceName As String) As MemberData
            Dim mi_Defaults() As System.Reflection.MemberInfo = piX.ReflectedType.GetDefaultMembers
            Dim mi As MethodInfo
            Dim piA() As ParameterInfo
            Dim piGS As MethodInfo
            Dim piSS As MethodInfo
            Dim sDefaultPrefix As String = ""
            Dim x As Integer = 0
            Dim s As String
            Dim g As String = ""
            Dim c As String = ""
            Dim e As String = ""
            Dim snp As String = ""
            Dim md As MemberData = New MemberData(True)

            If Not mi_Defaults Is Nothing Then
                For x = 0 To mi_Defaults.Length - 1
                    If mi_Defaults(x).Equals(piX) Then
                        sDefaultPrefix = "Default "
                        Exit For
                    End If
                Next
            End If

            piA = piX.GetIndexParameters()
            If (Not piA Is Nothing) AndAlso (piA.GetLength(0) > 0) Then
                g = "[" & GetParameters(piA) & "]"
                snp = "this"
            Else
                snp = piX.Name
            End If

            c = ""
            If piX.CanRead Then
                piGS = piX.GetGetMethod(True)
                If Not piGS Is Nothing Then
                    c = Chr(9) & "get" & vbCrLf & _
                        Chr(9) & "{" & vbCrLf & _
                        GetDefaultReturnSequence(piX.PropertyType, "//" & MakeToDoComment(piX.Name & ".get", sInterfaceName), False) & vbCrLf & _
                        Chr(9) & "}" & vbCrLf
                End If
            End If

            e = ""
            If piX.CanWrite Then
                piSS = piX.GetSetMethod(True)
                If Not piSS Is Nothing Then
                    e = Chr(9) & "set" & vbCrLf & _
                        Chr(9) & "{" & vbCrLf & _
                        "//" & MakeToDoComment(piX.Name & ".set", sInterfaceName) & vbCrLf & _
                        Chr(9) & "}" & vbCrLf
                End If
            End If

            s = GetTypeDescription(piX.PropertyType, False)

            ' The indexer's signature is "this" followed by its bracketed parameter list.
            md.Signature = snp & g
            Try
                ' Modifiers come from the public getter, or from the public setter when there is
                ' no getter. When mi is Nothing, GetMethodBody_Modifiers returns an empty string
                ' and the declaration has no modifier.
                mi = piX.GetGetMethod()
                If mi Is Nothing Then mi = piX.GetSetMethod()
            Catch
                Try
                    mi = piX.GetSetMethod()
                Catch ex As Exception
                    mi = Nothing
                End Try
            End Try
            md.FullBody = GetMethodBody_Modifiers(mi) & s & " " & snp & g & vbCrLf & _
                          "{" & vbCrLf & c & e & "}" & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' Example: an EventHandler event named Changed gives "public event System.EventHandler
        ''' Changed;", since types outside the keyword map use their full name.
        ''' </summary>
        Public Function GetEventBody( _
               ByVal eiX As System.Reflection.EventInfo _
        ) As MemberData

            Dim md As MemberData = New MemberData(True)

            md.Signature = eiX.Name

            md.FullBody = _
                "public event " & GetTypeDescription(eiX.EventHandlerType, True) & " " & eiX.Name & ";" & vbCrLf

            Return md
        End Function

        ''' <summary>
        ''' C# twin of the VB modifier builder, with the same rule order and overload
        ''' test.
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal miX As MethodInfo) As String
            Dim s As String = ""
            Dim a As MethodAttributes

            If miX Is Nothing Then Return s

            If miX.IsPublic Then
                s = "public "
            ElseIf miX.IsPrivate Then
                s = "private "
            ElseIf miX.IsFamily Then
                s = "protected "
            ElseIf miX.IsAssembly Then
                s = "internal "
            ElseIf miX.IsFamilyAndAssembly Then
                s = "protected internal "
            End If

            If miX.IsStatic Then s = "static "

            a = miX.Attributes

            If ((a And MethodAttributes.Final) <> 0) And ((a And MethodAttributes.Virtual) = 0) And ((a And MethodAttributes.VtableLayoutMask) = 0) Then
                a = MethodAttributes.PrivateScope
            End If

            If (a And MethodAttributes.Final) <> 0 Then s = "CantOverride "

            'See if instance member
            If ((a And MethodAttributes.Virtual) <> 0) And Not (miX.DeclaringType Is Nothing) And Not (miX.DeclaringType.IsInterface) Then
                Select Case (a And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask)
                    Case MethodAttributes.PrivateScope     '  0x0000
                        s = "override "
                    Case MethodAttributes.VtableLayoutMask
                        s = "virtual "
                    Case MethodAttributes.Abstract
                        s = "abstract override "
                    Case MethodAttributes.Abstract Or MethodAttributes.VtableLayoutMask
                        s = "abstract "
                End Select
            End If

            ' Unlike the VB builder, an ambiguous name appends "new " instead of replacing, so two
            ' Add overloads yield "public new int Add(...)".
            Try
                Dim testMethod As MethodInfo = miX.ReflectedType.GetMethod(miX.Name)
            Catch
                s = s & "new "
            End Try

            Return s

        End Function

        ''' <summary>
        ''' Joins the declarations of all parameters with ", " in their declared order.
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo As ParameterInfo()) As String

            Dim s As String = ""
            Dim i As Integer = 0

            For i = 0 To ParamInfo.Length - 1
                If i > 0 Then s = s & ", "
                s = s + GetParameters_ParameterDeclaration(ParamInfo(i))
            Next

            Return s

        End Function

        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As ParameterInfo) As String

            Dim s As String = ""
            Dim t As Type = ParamInfo.ParameterType

            ' A by-reference parameter is written with "out " or "ref ", as IsOut tells.
            If t.IsByRef Then s = s & IIf(ParamInfo.IsOut, "out ", "ref ")

            ' The "&" of a by-ref type is stripped by GetTypeDescription, so an Int32& out
            ' parameter reads "out int result".
            s = s & GetTypeDescription(t) & " " & ParamInfo.Name

            Return s

        End Function

        ''' <summary>
        ''' Maps runtime names to C# keywords, for example Int32 to int, Boolean to bool, Single to
        ''' float, and String or Void to lower case. DateTime and all other types keep their name,
        ''' the latter their full name. Arrays always get a trailing "[]", so a Byte array gives
        ''' "byte[]" whatever PostfixArrayMarks says.
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, _
                                     Optional ByVal PostfixArrayMarks As Boolean = False) As String
            Dim MyTypeName As String = ""
            Dim bIsArray As Boolean = False

            MyTypeName = ty.Name
            If MyTypeName.EndsWith("[]") Then
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 2)
                bIsArray = True
            End If
            If MyTypeName.EndsWith("*") Then '  Long pointer
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
            End If
            If MyTypeName.EndsWith("&") Then 'By ref operator
                MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
            End If

            Select Case MyTypeName
                Case Is = "DateTime"
                    MyTypeName = "DateTime"
                Case Is = "Int16"
                    MyTypeName = "short"
                Case Is = "Int32"
                    MyTypeName = "int"
                Case Is = "Int64"
                    MyTypeName = "long"
                Case Is = "Void", "String", "Byte", "Char", "Decimal", "Double", "Object"
                    MyTypeName = LCase(MyTypeName)
                Case Is = "Boolean"
                    MyTypeName = "bool"
                Case Is = "Single"
                    MyTypeName = "float"
                Case Else
                    '  Class References.
                    MyTypeName = ty.FullName
                    If MyTypeName.EndsWith("&") Then 'By ref operator
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
                    End If
                    If MyTypeName.EndsWith("[]") Then
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 2)
                        bIsArray = True
                    End If
                    If MyTypeName.EndsWith("*") Then '  Long pointer
                        MyTypeName = MyTypeName.Substring(0, MyTypeName.Length - 1)
                    End If
            End Select

            If bIsArray Then MyTypeName += "[]"

            Return MyTypeName

        End Function

#End Region

    End Class


End Class
