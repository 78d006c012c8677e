' Lets the user pick an interface from the assemblies referenced by the first project in the
' solution, then writes a stub implementation of it into the class or structure at the caret, in
' Visual Basic or C#. Init must run first: it stores the IDE and settings objects and finds the
' target CodeType. GenerateCode then shows this form modally; LoadInterfaces fills the combo
' through reflection, and cmdOK_Click turns the chosen item back into a Type and sets m_bOK.
' GenerateCode then opens one undo context and calls the language-specific generator. That
' generator adds the interface to the type, asks the nested CVBMembersReflection or
' CCSMembersReflection class for each member's text, inserts the block at the end of the type body
' and recurses into every base interface. A delayed-hint timer, the hint strings, and the position
' and checkbox settings saved on closing make up the rest of the form's state.
Imports EnvDTE
Imports EnvDTE80
Imports DraraRen
Imports System.IO
Imports System.Reflection

Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.Standards

Imports DAO

Partial Friend Class ImplementInterface

#Region "Constants"

    ''' <summary>
    ''' Status bar prefix; each generator appends the name of the member it is currently building,
    ''' so the user sees progress through large interfaces.
    ''' </summary>
    Private Const S_ADDING_IMPLEMENTOR As String = "Adding implementor member: "
    ''' <summary>
    ''' Text of the comment line placed just above the placeholder "retValue = ..." assignment in
    ''' every generated stub that returns a value, prefixed with ' for VB and // for C#.
    ''' </summary>
    Private Const S_PLEASE_REPLACE_THIS_CODE As String = "Make sure you replace the following initialization with the appropriate code"

    ''' <summary>
    ''' Registry section for the three checkbox states, read in GenerateCode_GetSelectedType;
    ''' OnClosing writes the same section through its own local constant, so both texts must change
    ''' together. The PrependInterfaceName option is read from a different section,
    ''' CodeBuilders\ImplementInterface.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ImplementInterface"

#End Region

#Region "Private Objects"

    ''' <summary>
    ''' IDE automation root: gives the active document, the undo context, the status bar and the
    ''' FormatDocument command, and is passed to the helpers that take it.
    ''' </summary>
    Private m_dteMain As DTE2
    ''' <summary>
    ''' The add-in object, the HKLM settings, the database server and the workspace are only stored
    ''' here and handed to StandardsManager when the standards button is clicked.
    ''' </summary>
    Private m_addinMain As AddIn
    ''' <summary>
    ''' Per-user settings: source of the checkbox defaults and the PrependInterfaceName option,
    ''' target of the values saved in OnClosing, and store for the form position through
    ''' FormRestore.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDBServer As DbServer
    Private m_Workspace As Workspace

    ''' <summary>
    ''' Created in the Load handler and read again in OnClosing to save the form position, then
    ''' released there; OnClosing wraps the save in a Try.
    ''' </summary>
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Wrapper around cmbInterfaces created in Init and dropped in OnClosing; this form only holds
    ''' the reference.
    ''' </summary>
    Private m_oSmartCombo As SmartComboBox

    ''' <summary>
    ''' Progress bar for one load pass, sized to the total type count; the per-reference loaders
    ''' call IncrementOnly once per type, so it must be created before they run.
    ''' </summary>
    Private oIdeSbr As IdeStatusBar

    ''' <summary>
    ''' Interface chosen in the dialog: cleared before the dialog is shown, set only by cmdOK_Click,
    ''' and Nothing when the user cancelled or the type could not be found.
    ''' </summary>
    Private m_Type As Type
    ''' <summary>
    ''' Filled by CheckInsertionPoint in Init together with the code type found at the caret.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Type at the caret that receives the interface and the generated members; set in Init only
    ''' when it is neither an enum nor a module.
    ''' </summary>
    Private m_CodeType As CodeType

    ''' <summary>
    ''' True only after cmdOK_Click resolved a type; GenerateCode resets it before showing the
    ''' dialog and inserts nothing unless it comes back True.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_iTimes As Integer
    ''' <summary>
    ''' Language of the current run, set at the start of GenerateCode.
    ''' </summary>
    Private m_eLanguageType As ELanguageType
    'used to block the interface reload procedure in certain conditions
    Private m_bCheckboxEventFlag_DontLoadInterfaces As Boolean

    ''' <summary>
    ''' Help support object; Init prepares its HTML help and cmdHelp_Click opens a topic through it.
    ''' </summary>
    Private m_oSupp As New CSuppGlobal

#End Region

#Region "API Declarations"

    ''' <summary>
    ''' Declares the Windows OutputDebugStringA entry point under the name ODS, with ANSI
    ''' marshalling of the string argument.
    ''' </summary>
    Private Declare Ansi Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

#End Region

    ''' <summary>
    ''' Stores the objects this builder works with and locates the target type at the caret; it must
    ''' run before GenerateCode, which relies on m_CodeType and the settings objects. Returns True
    ''' only when a usable type was found, and False when the caret is in no type, the check was
    ''' cancelled, or the type is an enum or module, so the caller cannot tell these cases apart.
    ''' </summary>
    Public Function Init(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, _
            ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, _
            ByVal oDBServer As DbServer, ByVal oWorkspace As Workspace, _
            ByVal iTimes As Integer) As Boolean

        Dim oCodeType As CodeType = Nothing
        Dim tmpNamespace As CodeNamespace = Nothing

        m_iTimes = iTimes

        'For COM components, the assignment statement for member variables containing DTE Or DTE2 types References the main IDE App When Next In 
        'the sub procedures, these member variables need to be initialized again to point to the current instance of the main IDE App
        ' (e.g. Visual Studio 2005, Visual Studio 2008
        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        'called once per session
        m_oSupp.InitHtmlHelp()

        ' CheckInsertionPoint fills m_TextDoc and oCodeType. False means there is no usable type
        ' at the caret or the user cancelled.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, _
                m_TextDoc, oCodeType, tmpNamespace, True, True, False) Then

            ' Only the kind of the found element is checked; anything other than an enum or
            ' module, including interfaces and structures, is accepted as the target.
            Select Case oCodeType.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule  'illegal types
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
                    Return False
                Case Else
                    m_CodeType = oCodeType
            End Select

            ' Cleared so that later clicks on the namespace checkbox reload the interface list.
            m_bCheckboxEventFlag_DontLoadInterfaces = False

            ' The combo is wrapped only here, after a target type was confirmed, so no wrapper is
            ' built when Init returns False.
            m_oSmartCombo = New SmartComboBox(cmbInterfaces, False, True, Nothing, "SmartComboBox", 10)

            Return True
        Else
            Return False    'code cancelled

        End If

    End Function

    ''' <summary>
    ''' Runs one full implement-interface operation: relabels the region checkbox for the language,
    ''' shows the dialog, and, only when the user confirmed a type and the document may be edited,
    ''' inserts all generated code inside a single undo context, so one Undo removes the interface
    ''' clause, the members and those of every base interface. Languages other than VB and C# still
    ''' show the dialog and then get a "not supported" message.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim sInterfaceName As String
        Dim bBailOut As Boolean

        m_eLanguageType = eeLanguageType

        ' Only the preprocessor spelling differs: VB uses #Region / #End Region and C# uses
        ' #region / #endregion, matching what the generators write.
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        End Select

        ' Cleared before the dialog so that closing it any way other than through the OK button
        ' counts as a cancel.
        m_bOK = False
        GenerateCode_GetSelectedType()

        If m_bOK Then
            ' If the helper reports that the target document cannot be modified, the run stops
            ' before any undo context is opened, so nothing needs closing.
            If Not IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_CodeType.ProjectItem.Document) Then
                Return
            End If
            ' cmdOK_Click sets m_bOK even when Assembly.GetType found no type of that name, so
            ' Nothing here still means there is nothing to insert.
            If m_Type Is Nothing Then
                Return
            End If

            ' Everything below runs inside one non-strict undo context named after the interface;
            ' the Finally block closes it on every path, including exceptions, so the IDE is not
            ' left with an open context.
            Try

                'encase everything in an undo context
                m_dteMain.UndoContext.Open("Implement interface: " & m_Type.Name, False)

                sInterfaceName = ""
                ' With PrependInterfaceName on (the default), VB members are named interface name
                ' plus underscore plus member, e.g. IDisposable gives "IDisposable_Dispose"; with
                ' it off they keep the member name alone. C# members keep the interface member
                ' names either way.
                sInterfaceName = CStr(IIf(CBool( _
                    m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", _
                    "PrependInterfaceName", True)), m_Type.Name & "_", ""))

                Select Case m_eLanguageType
                    Case ELanguageType.eltVBasic
                        ' The inner Try reports a generation error and lets control reach the
                        ' Finally block; any text inserted before the failure stays in the
                        ' document as part of the same undo step.
                        Try
                            GenerateCode_ImplIntfVB(m_Type, m_CodeType, sInterfaceName, _
                                chkEncloseTheInsertedTextInARegion.Checked, True)
                        Catch oEx As Exception
                            Globals.Utils.ExceptionMessage("Exception while implementing interface.", oEx)
                        End Try

                    Case ELanguageType.eltCSharp
                        Try
                            GenerateCode_ImplIntfCS(m_Type, m_CodeType, sInterfaceName, _
                                  chkEncloseTheInsertedTextInARegion.Checked, True)
                        Catch oEx As Exception
                            Globals.Utils.ExceptionMessage("Exception while implementing interface.", oEx)
                        End Try
                    ' Reached for any other language value, after the dialog has already been
                    ' shown and confirmed.
                    Case Else
                        MsgBox("This language is not supported.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
                End Select
            Catch oEx As Exception
                Globals.Utils.ExceptionMessage("Exception while implementing interface.", oEx)
            Finally
                'close the undo context
                m_dteMain.UndoContext.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Designer constructor; the form is not ready for generation until Init has been called on it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Restores the three checkboxes from the per-user settings (a missing value defaults to 1,
    ''' checked), fills the interface list, then shows the form modally; the return value is
    ''' whatever cmdOK_Click left in m_Type, Nothing after a cancel.
    ''' </summary>
    Private Function GenerateCode_GetSelectedType() As Type

        m_Type = Nothing

        With m_oAppSettings_HKCU
            'ShowParentNamespace
            m_bCheckboxEventFlag_DontLoadInterfaces = True
            chkShowParentNamespace.Checked = CBool( _
                .GetSetting(S_REG_KEY, "ShowParentNamespace", 1))
            m_bCheckboxEventFlag_DontLoadInterfaces = False
            'EncloseInRegion
            chkEncloseTheInsertedTextInARegion.Checked = CBool( _
                .GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            'GenerateXmlComments
            chkGenerateComments.Checked = CBool( _
                .GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With

        ' Must come after the namespace checkbox is restored, because each combo item captures
        ' that checkbox state when it is created and shows or hides the namespace by it.
        LoadInterfaces()
        ' Called directly so the hint label and the select-all on the combo text are set up before
        ' the form appears.
        cmbInterfaces_Enter(Nothing, New System.EventArgs)
        ' Blocks until cmdOK_Click or cmdCancel_Click closes the form.
        ShowDialog()
        ' Lets pending window messages run so the IDE redraws where the dialog was before code is
        ' inserted.
        Application.DoEvents()

        Return m_Type

    End Function

    ''' <summary>
    ''' Fills cmbInterfaces with the public, non-generic, top-level interfaces found in the core
    ''' library and the assembly references of the first project, or in the strong-named references
    ''' of a web site project. It works in two passes: the first loads each assembly only to count
    ''' all of its types, which sizes the IDE status bar, and the second walks the same assemblies
    ''' in the same order and steps the bar once per type, interface or not. With no project open
    ''' the list stays empty.
    ''' </summary>
    Private Sub LoadInterfaces()

        Me.Cursor = Cursors.WaitCursor

        'System.Reflection.  can be used to query an assembly -do so for all Referenced assemblies
        Dim rproj As VSLangProj.VSProject = Nothing
        Dim tprj As Project
        Dim ref As VSLangProj.Reference
        Dim refM As VSLangProj.Reference
        Dim iTynum As Integer = 0

        ' Cleared first because this also runs when the namespace checkbox changes, and the items
        ' would otherwise be duplicated.
        cmbInterfaces.Items.Clear()
        cmbInterfaces.Text = ""

        tprj = IdeSupport.FirstProject(m_dteMain)

        If tprj Is Nothing Then
            'no projects found (this is permitted in the IDE)
        Else
            ' The cast to VSProject fails for web site projects; the exception is swallowed and
            ' rproj stays Nothing, which selects the web site branch below.
            Try
                rproj = tprj.Object
            Catch ex As Exception
            End Try
            If Not rproj Is Nothing Then

                'prebuild count
                'find mscorlib assembly type counts

                Dim assMscorlib As Reflection.Assembly
                ' The core library is counted and listed ahead of the project references, so
                ' interfaces such as IDisposable are offered even when the project lists no
                ' reference to it.
                assMscorlib = LoadInterfaces_MscorlibAssembly()
                iTynum = iTynum + LoadInterfaces_TypeCount(assMscorlib.Location)

                For Each refM In rproj.References
                    ' Only assembly references are read; references of other kinds, such as COM
                    ' references, are skipped in both passes, which keeps count and enumeration in
                    ' step.
                    If (refM.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly) Then
                        iTynum = iTynum + LoadInterfaces_TypeCount(refM.Path)
                    End If
                Next

                ' Sized to the grand total, e.g. 2,000 types in the core library plus 300 in one
                ' reference gives 2,300 steps, matching the 2,300 IncrementOnly calls of the
                ' second pass when both assemblies load.
                oIdeSbr = New IdeStatusBar
                oIdeSbr.Init(m_dteMain, iTynum, "Loading interfaces...")

                ' Same order as the counting pass: core library first, then the references.
                LoadInterfaces_ForThisReference(assMscorlib.Location)

                For Each ref In rproj.References
                    If (ref.Type = VSLangProj.prjReferenceType.prjReferenceTypeAssembly) Then
                        LoadInterfaces_ForThisReference(ref.Path)
                    End If
                Next
            Else

                'VSEWebsite
                Dim websitProj As VsWebSite.VSWebSite = Nothing
                Try
                    ' For a project that is neither a VSProject nor a web site the cast fails
                    ' silently and nothing is listed.
                    websitProj = CType(tprj.Object, VsWebSite.VSWebSite)
                Catch ex As Exception
                End Try

                'site projects ok
                If Not websitProj Is Nothing Then

                    'website references are different -seemingly only strongnames via this api?
                    Dim arThisRefW As VsWebSite.AssemblyReference
                    For Each arThisRefW In websitProj.References
                        Try
                            ' Each reference is counted inside its own Try, so one strong name
                            ' that fails to load only drops its own types from the total.
                            iTynum = iTynum + LoadInterfaces_TypeCount_WebSite(arThisRefW.StrongName)
                        Catch ex As Exception
                        End Try
                    Next

                    oIdeSbr = New IdeStatusBar
                    oIdeSbr.Init(m_dteMain, iTynum, "Loading interfaces...")

                    For Each arThisRefW In websitProj.References
                        Try
                            ' Also guarded per reference, so one assembly that fails does not stop
                            ' the rest of the list from loading.
                            LoadInterfaces_ForThisReference_WebSite(arThisRefW.StrongName)
                        Catch ex As Exception
                        End Try
                    Next

                End If

            End If

            ' oIdeSbr is a field, so it may still hold the bar of an earlier load when neither
            ' branch created one this time; it is cleared whenever set.
            If Not (oIdeSbr Is Nothing) Then
                oIdeSbr.Clear()
            End If
        End If

        ' Preselecting the first item lets UpdateInsertButton enable OK right away.
        If cmbInterfaces.Items.Count > 0 Then
            cmbInterfaces.SelectedIndex = 0
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns the assembly that defines Integer, i.e. the core library; the uninitialised local
    ''' only exists to call GetType on.
    ''' </summary>
    Private Function LoadInterfaces_MscorlibAssembly() As Reflection.Assembly

        Dim iAnyValue As Integer

        Return Reflection.Assembly.GetAssembly(iAnyValue.GetType())

    End Function

    ''' <summary>
    ''' Loads a web site reference by its strong name through Assembly.Load and returns how many
    ''' types it defines; an empty name returns 0, and load errors are rethrown to LoadInterfaces,
    ''' which catches them per reference.
    ''' </summary>
    Private Function LoadInterfaces_TypeCount_WebSite(ByVal sRefName As String) As Integer

        Try
            If sRefName.Length = 0 Then
                Return 0
            End If

            ' Counts every type in the assembly, interfaces or not, because the second pass
            ' advances the bar once per type.
            Return Reflection.Assembly.Load(sRefName).GetTypes.GetLength(0)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Web site counterpart of LoadInterfaces_ForThisReference: loads by strong name instead of by
    ''' file path and stores that name in each combo item, so cmdOK_Click's LoadFrom attempt fails
    ''' for these items and its Assembly.Load fallback finds them.
    ''' </summary>
    Private Sub LoadInterfaces_ForThisReference_WebSite(ByVal sRefName As String)

        Dim assTmp As Reflection.Assembly
        Dim sTypeArray() As Type = Nothing
        Dim tyX As Type
        Dim miX As MyComboItem

        Try

            If sRefName.Length = 0 Then
                Exit Sub
            End If

            assTmp = Reflection.Assembly.Load(sRefName)

            ' GetTypes throws ReflectionTypeLoadException when some types cannot be loaded; that
            ' is swallowed and the array stays Nothing, so the whole assembly is skipped rather
            ' than partly listed.
            Try
                sTypeArray = assTmp.GetTypes
            Catch ex As Exception
            End Try

            If sTypeArray Is Nothing Then
                Exit Sub
            End If

            For Each tyX In sTypeArray
                ' IsPublic is True only for top-level public types, so public interfaces nested in
                ' other types are not offered; generic interfaces are skipped as well.
                If tyX.IsInterface Then
                    If tyX.IsPublic AndAlso Not tyX.IsGenericType Then
                        miX = New MyComboItem(sRefName, tyX.Name, tyX.FullName, chkShowParentNamespace.Checked)
                        cmbInterfaces.Items.Add(miX)
                    End If
                End If
                ' Stepped for every type, not only interfaces, to match the count taken by
                ' LoadInterfaces_TypeCount_WebSite.
                oIdeSbr.IncrementOnly(1)
            Next

        Catch badImg As System.BadImageFormatException
            MsgBox("The '" & badImg.FileName & "' assembly file has an invalid format.", MsgBoxStyle.Exclamation, "CodeSMART")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while loading interfaces.", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Counts the types in an assembly file for the progress bar; an empty path, a missing file or
    ''' any load error gives 0 instead of an exception. Assembly.LoadFrom leaves the assembly loaded
    ''' in the IDE process, and the second pass loads the same path again.
    ''' </summary>
    Private Function LoadInterfaces_TypeCount(ByVal sFileName As String) As Integer

        Try
            If sFileName.Length = 0 Then
                Return 0
            End If

            If Not System.IO.File.Exists(sFileName) Then
                Return 0
            End If

            Return Reflection.Assembly.LoadFrom(sFileName).GetTypes.GetLength(0)
        Catch
            Return 0
        End Try

    End Function

    'ContribNote - moved to be a private sub and take only the necessary Param of
    ' refM which is the only necessary param from the reference
    Private Sub LoadInterfaces_ForThisReference(ByVal sFileName As String)

        ' Adds each public, non-generic, top-level interface of the assembly file at sFileName to
        ' the combo, storing the path so cmdOK_Click can reload it with LoadFrom; empty or missing
        ' paths are ignored silently.
        Dim assTmp As Reflection.Assembly
        Dim sTypeArray() As Type = Nothing
        Dim tyX As Type
        Dim miX As MyComboItem

        Try

            If sFileName.Length = 0 Then
                Exit Sub
            End If

            Try
                If Not System.IO.File.Exists(sFileName) Then
                    Exit Sub
                End If
            Catch exAssPath As Exception
                Exit Sub
            End Try

            ' Same path as the counting pass, so both passes look at the same assembly.
            assTmp = Reflection.Assembly.LoadFrom(sFileName)

            Try
                ' Swallowed as in the web site variant: an assembly whose types cannot all load is
                ' skipped entirely.
                sTypeArray = assTmp.GetTypes
            Catch ex As Exception
            End Try

            If sTypeArray Is Nothing Then
                Exit Sub
            End If

            For Each tyX In sTypeArray
                If tyX.IsInterface Then
                    If tyX.IsPublic AndAlso Not tyX.IsGenericType Then
                        ' The combo text comes from MyComboItem.ToString, so the namespace
                        ' checkbox state is frozen into each item here.
                        miX = New MyComboItem(sFileName, tyX.Name, tyX.FullName, chkShowParentNamespace.Checked)
                        cmbInterfaces.Items.Add(miX)
                    End If
                End If
                ' One step per type, matching LoadInterfaces_TypeCount for the same file.
                oIdeSbr.IncrementOnly(1)
            Next

        Catch badImg As System.BadImageFormatException
            MsgBox("The '" & badImg.FileName & "' assembly file has an invalid format.", MsgBoxStyle.Exclamation, "CodeSMART")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while loading interfaces.", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Runs its body only on the first activation of this form instance, because the Static flag
    ''' keeps its value between calls; later activations, such as returning from the standards
    ''' dialog, leave the selection alone. On Error Resume Next means any failing statement is
    ''' simply passed over.
    ''' </summary>
    Private Sub Form_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        On Error Resume Next

        Static bDoneOnce As Boolean

        'only do this once
        If bDoneOnce Then
            Return
        End If

        Me.Refresh()

        If cmbInterfaces.Items.Count > 0 Then
            cmbInterfaces.SelectedIndex = 0
        End If

        ' Marked done once the first item is selected; the Enter call then restores the hint and
        ' the text selection.
        bDoneOnce = True

        cmbInterfaces_Enter(Nothing, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Turns the combo text into an interface Type. The item is found with FindString, which
    ''' returns the first item whose text starts with the typed text, ignoring case, while OK is
    ''' only enabled on an exact match; when two items share a display text, the first wins. The
    ''' assembly is reloaded from the stored path, or by strong name for web site items, and m_Type
    ''' is read by full name. The form closes on every path.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim assTmp As Reflection.Assembly = Nothing
        Dim item As MyComboItem = Nothing
        Dim iSelected As Integer

        Try

            iSelected = cmbInterfaces.FindString(cmbInterfaces.Text.Trim)

            If iSelected > -1 Then
                item = CType(cmbInterfaces.Items(iSelected), MyComboItem)
            End If

            If Not (item Is Nothing) Then
                Try
                    Try
                        ' For web site items sAsm is a strong name, not a path; LoadFrom throws,
                        ' the exception is swallowed and assTmp stays Nothing for the fallback
                        ' below.
                        assTmp = Reflection.Assembly.LoadFrom(item.sAsm)
                    Catch ex As Exception
                    End Try

                    If assTmp Is Nothing Then
                        assTmp = Reflection.Assembly.Load(item.sAsm)
                    End If

                    ' This GetType overload returns Nothing rather than throwing when the name is
                    ' not found, and m_bOK is still set; GenerateCode checks m_Type for that case.
                    m_Type = assTmp.GetType(item.sFullName)

                    m_bOK = True    'used when GenerateCode called
                Catch ex As Exception
                    Globals.Utils.ExceptionMessage("Exception while loading assembly or loading type from assembly.", ex)
                End Try
            End If

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while implementing the chosen interface.", ex)
        Finally
            ' Closing in Finally means an error leaves m_bOK False and still returns control to
            ' GenerateCode_GetSelectedType.
            Close()
            Application.DoEvents()
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the OK button in step with the selected item.
    ''' </summary>
    Private Sub cmbInterfaces_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterfaces.SelectedIndexChanged

        UpdateInsertButton()

    End Sub

    ''' <summary>
    ''' Opens the help topic for this builder through the help support object prepared in Init.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_Interface.htm")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the VB implementation of one interface into clsX, then of each of its base
    ''' interfaces. When clsX does not yet name the interface, an Implements statement goes at the
    ''' first body line, and each event, plain method and property becomes a member with its own
    ''' Implements clause, appended as one block at the end of the body. Only the first call reports
    ''' an already implemented interface and skips its bases; recursive calls skip it silently but
    ''' still visit its bases, so TypeHasInterface is what stops one interface being written twice.
    ''' </summary>
    Private Sub GenerateCode_ImplIntfVB(ByVal tpX As Type, _
                ByVal clsX As CodeType, _
                ByVal sInterfaceName As String, _
                ByVal bEncloseInRegion As Boolean, _
                Optional ByVal bFirstCall As Boolean = False)

        Dim bAlreadyImplemented As Boolean = False
        Dim eiX As System.Reflection.EventInfo
        Dim piX As System.Reflection.PropertyInfo
        Dim miX As System.Reflection.MethodInfo
        Dim sMemberBody As String = ""
        Dim piX_All() As System.Reflection.PropertyInfo
        Dim eiX_All() As System.Reflection.EventInfo
        Dim miX_All() As System.Reflection.MemberInfo
        Dim dfu As CVBMembersReflection
        Dim i As Integer
        Dim bRegionOpened As Boolean = False
        Dim sNewCode As String = ""
        Dim memX As System.Reflection.MemberInfo

        Dim mD As MemberData

        ' Non-interface types produce nothing at all, not even a message.
        If tpX.IsInterface Then

            ' The interface is looked up by tpX.Name, its short name without namespace.
            If Not TypeHasInterface(clsX, tpX.Name, True, True) Then

                ' VB requires Implements statements ahead of the other members of a type, so this
                ' line goes at the first body line rather than with the generated members.
                Dim endPoint As EditPoint = VBGetFirstBodyLine(clsX)
                endPoint.StartOfLine()
                endPoint.Insert("Implements " & tpX.FullName & vbCrLf)

                Dim sImplementsKey As String = ""
                ' Prefix of every member's Implements clause, completed with the member name, e.g.
                ' "Implements System.IDisposable." plus "Dispose".
                sImplementsKey = "Implements " & tpX.FullName & "."

                ' The region is only opened inside the insertion branch, so an interface that is
                ' already implemented never adds region markers.
                If bEncloseInRegion Then
                    sNewCode &= vbCrLf & "#Region """ & tpX.Name & " Interface Implementation""" & vbCrLf
                    bRegionOpened = True
                End If

                'if event or property then skip for methods
                piX_All = Nothing
                ' Properties and events are fetched first because GetMembers also returns their
                ' accessor methods (get_, set_, add_, remove_) as plain methods, which must not be
                ' written a second time.
                piX_All = tpX.GetProperties
                eiX_All = Nothing
                eiX_All = tpX.GetEvents
                miX_All = Nothing
                ' For an interface, GetMembers returns only the members it declares itself;
                ' inherited interfaces are handled by the recursion below.
                miX_All = tpX.GetMembers

                dfu = New CVBMembersReflection()

                For i = 0 To miX_All.Length - 1
                    sMemberBody = ""
                    memX = miX_All(i)

                    ' Updated per member so the status bar shows progress through the interface.
                    m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & memX.Name

                    Select Case memX.MemberType
                        Case System.Reflection.MemberTypes.Event
                            ' Events become a Public Event declaration with the delegate's
                            ' parameter list and an Implements clause for the event name.
                            eiX = CType(memX, System.Reflection.EventInfo)

                            'qualify the event name??
                            mD = dfu.GetEventBody(eiX, sImplementsKey & eiX.Name, sInterfaceName)

                            sMemberBody = _
                                vbCrLf & _
                                CStr(IIf(chkGenerateComments.Checked, _
                                    Globals.Utils.GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", True), "")) & _
                                mD.FullBody
                        Case System.Reflection.MemberTypes.Method
                            miX = CType(memX, System.Reflection.MethodInfo)

                            ' For example, ICollection's Count appears both as a Property and as
                            ' its getter get_Count; the getter is recognised here and dropped, and
                            ' the Property case writes the whole property with its Get block.
                            If Not (MethodIsProperty(miX, piX_All) Or MethodIsEvent(miX, eiX_All)) Then

                                mD = dfu.GetMethodBody(miX, sImplementsKey & miX.Name, sInterfaceName)

                                ' Each member starts on a fresh line, preceded by a generated XML
                                ' comment naming the interface only when chkGenerateComments is
                                ' checked.
                                sMemberBody = _
                                    vbCrLf & _
                                    CStr(IIf(chkGenerateComments.Checked, Globals.Utils.GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", True), "")) & _
                                    mD.FullBody
                            End If
                        Case System.Reflection.MemberTypes.Property
                            piX = CType(memX, System.Reflection.PropertyInfo)

                            mD = dfu.GetPropertyBody(piX, sImplementsKey & piX.Name, sInterfaceName)

                            sMemberBody = _
                                vbCrLf & _
                                CStr(IIf(chkGenerateComments.Checked, Globals.Utils.GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", True), "")) & _
                                mD.FullBody
                    End Select

                    ' Member kinds not handled above, and accessor methods skipped above, leave
                    ' the body empty and add nothing.
                    If sMemberBody.Length > 0 Then
                        sNewCode &= sMemberBody
                    End If
                Next

                If bRegionOpened Then
                    sNewCode &= vbCrLf & "#End Region" & vbCrLf
                End If

                ' Extra blank line separating the inserted block from what follows it.
                sNewCode &= vbCrLf

                Dim pointEndMethodOrPropertyCall As EditPoint
                ' Moving from the body end point to the start of its line puts the block ahead of
                ' the type's closing statement.
                pointEndMethodOrPropertyCall = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                pointEndMethodOrPropertyCall.StartOfLine()
                pointEndMethodOrPropertyCall.Insert(sNewCode)

            ElseIf bFirstCall Then
                ' Only the top-level interface gets this message, and setting bAlreadyImplemented
                ' also skips its base interfaces and the formatting.
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
                bAlreadyImplemented = True
            End If

            If Not bAlreadyImplemented Then

                Dim miX_Interface() As Type
                Dim iInt As Integer
                ' GetInterfaces on an interface returns every interface it inherits, directly or
                ' not, so IList yields ICollection and IEnumerable, and the ICollection call then
                ' reaches IEnumerable again.
                miX_Interface = tpX.GetInterfaces

                If Not miX_Interface Is Nothing Then
                    If miX_Interface.Length > 0 Then

                        For iInt = 0 To miX_Interface.Length - 1
                            ' The prefix is recomputed per base interface from the same setting,
                            ' so base members get their own interface name, e.g.
                            ' ICollection_CopyTo; bFirstCall stays False, so no message or
                            ' formatting happens in the recursion.
                            GenerateCode_ImplIntfVB(miX_Interface(iInt), clsX, _
                                CStr(IIf(CBool(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True)), miX_Interface(iInt).Name & "_", "")), bEncloseInRegion)
                        Next

                    End If
                End If

                ' May be heavy, but it's better this way
                If (bFirstCall) Then
                    Try
                        m_dteMain.ExecuteCommand("Edit.FormatDocument", "")
                    Catch ex As Exception
                        ' Safe exit Sub in case the command fails
                    End Try
                End If

            End If

            ' Clear the status bar text
            m_dteMain.StatusBar.Clear()

            'set class reference to nothing: not neccessary in vbnet ?
            dfu = Nothing

        End If

    End Sub

    Private Sub GenerateCode_ImplIntfCS(ByVal tpX As Type, _
                                ByVal clsX As CodeType, _
                                ByVal sInterfaceName As String, _
                                ByVal bEncloseInRegion As Boolean, _
                                Optional ByVal bFirstCall As Boolean = False)

        Dim bAlreadyImplemented As Boolean = False
        Dim eiX As System.Reflection.EventInfo
        Dim piX As System.Reflection.PropertyInfo
        Dim miX As System.Reflection.MethodInfo
        Dim sMtdCode As String = ""
        Dim piX_All() As System.Reflection.PropertyInfo
        Dim eiX_All() As System.Reflection.EventInfo
        Dim miX_All() As System.Reflection.MemberInfo
        Dim dfsX As CCSMembersReflection
        Dim lHdl As Integer
        Dim PointEndMethodOrPropertyCall As EditPoint = Nothing
        Dim bRegionOpened As Boolean = False
        Dim sNewCode As String = ""
        Dim memX As System.Reflection.MemberInfo
        Dim mD As MemberData

        If tpX.IsInterface Then

            If Not TypeHasInterface(clsX, tpX.Name, True, True) Then

                ' Takes the place of the VB Implements statement; the interface is named by its
                ' full name.
                AddInterfaceCS(clsX, tpX.FullName, True, True)

                If bEncloseInRegion Then
                    ' Lowercase region keywords, as C# spells them.
                    sNewCode &= vbCrLf & "#region """ & tpX.Name & " Interface Implementation""" & vbCrLf
                    bRegionOpened = True
                End If

                piX_All = Nothing
                piX_All = tpX.GetProperties
                eiX_All = Nothing
                eiX_All = tpX.GetEvents
                miX_All = Nothing
                miX_All = tpX.GetMembers

                dfsX = New CCSMembersReflection()

                For lHdl = 0 To miX_All.Length - 1
                    memX = miX_All(lHdl)
                    sMtdCode = ""

                    m_dteMain.StatusBar.Text = S_ADDING_IMPLEMENTOR & memX.Name

                    Select Case memX.MemberType
                        Case System.Reflection.MemberTypes.Event
                            eiX = CType(memX, System.Reflection.EventInfo)
                            mD = dfsX.GetEventBody(eiX)

                            sMtdCode = _
                                vbCrLf & _
                                CStr(IIf(chkGenerateComments.Checked, Globals.Utils.GetXmlComment("Event inherited from the " & tpX.Name & " interface", "", False), "")) & _
                                mD.FullBody
                        Case System.Reflection.MemberTypes.Method
                            miX = CType(memX, System.Reflection.MethodInfo)

                            If Not (MethodIsProperty(miX, piX_All) Or MethodIsEvent(miX, eiX_All)) Then

                                mD = dfsX.GetMethodBody(miX, tpX.Name)

                                sMtdCode = _
                                        vbCrLf & _
                                        CStr(IIf(chkGenerateComments.Checked, Globals.Utils.GetXmlComment("Method inherited from the " & tpX.Name & " interface", "", False), "")) & _
                                        mD.FullBody
                            End If
                        Case System.Reflection.MemberTypes.Property
                            piX = CType(memX, System.Reflection.PropertyInfo)

                            mD = dfsX.GetPropertyBody(piX, tpX.Name)

                            sMtdCode = _
                                    vbCrLf & _
                                    CStr(IIf(chkGenerateComments.Checked, Globals.Utils.GetXmlComment("Property inherited from the " & tpX.Name & " interface", "", False), "")) & _
                                    mD.FullBody
                    End Select

                    If sMtdCode.Length > 0 Then
                        sNewCode &= sMtdCode
                    End If
                Next

                If bRegionOpened Then
                    sNewCode &= vbCrLf & "#endregion" & vbCrLf
                End If

                sNewCode &= vbCrLf

                PointEndMethodOrPropertyCall = clsX.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                ' Unlike the VB path, which inserts at the start of the end line, the block goes
                ' one character before the body end point.
                PointEndMethodOrPropertyCall.CharLeft(1)

                PointEndMethodOrPropertyCall.Insert(sNewCode)

                Dim cmmFake As CodeElements
                cmmFake = clsX.Members

            ElseIf bFirstCall Then
                MsgBox("'" & tpX.Name & "' interface already implemented, cannot implement twice.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
                bAlreadyImplemented = True
            End If

            If Not bAlreadyImplemented Then

                Dim miX_Interface() As Type
                Dim iInt As Integer

                ' Same flattened list as in the VB path, each base visited with bFirstCall False.
                miX_Interface = tpX.GetInterfaces

                If Not miX_Interface Is Nothing Then
                    If miX_Interface.Length > 0 Then

                        For iInt = 0 To miX_Interface.Length - 1
                            ' The recomputed prefix is passed along as in the VB path.
                            GenerateCode_ImplIntfCS(miX_Interface(iInt), clsX, _
                                CStr(IIf(CBool(m_oAppSettings_HKCU.GetSetting("CodeBuilders\ImplementInterface", "PrependInterfaceName", True)), miX_Interface(iInt).Name & "_", "")), bEncloseInRegion)
                        Next

                    End If
                End If

                ' May be heavy, but it's better this way
                If (bFirstCall) Then
                    ' On the first call this is reached only after the insertion branch ran, since
                    ' the already-implemented case sets bAlreadyImplemented, so the edit point is
                    ' assigned; it moves to the start of the document and SmartFormat runs to the
                    ' document's end point.
                    PointEndMethodOrPropertyCall.StartOfDocument()
                    PointEndMethodOrPropertyCall.SmartFormat(PointEndMethodOrPropertyCall.Parent.EndPoint)
                End If

            End If

            ' Clear the status bar text
            m_dteMain.StatusBar.Clear()

            'set class reference to nothing: not neccessary in vbnet ?
            dfsX = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Tells whether a method is the get or set accessor of one of the given properties, or, when
    ''' properties is Nothing, of any public or non-public, instance or static property of its
    ''' declaring type. The test uses Is, so it matches only when GetGetMethod or GetSetMethod hands
    ''' back the same MethodInfo object that GetMembers produced. An empty array gives False.
    ''' </summary>
    Private Function MethodIsProperty(ByVal methodInfo As System.Reflection.MethodInfo, _
                        ByVal properties() As System.Reflection.PropertyInfo) As Boolean
        'this method is not very efficient:
        'even with caching, method needs to loop through all properties...

        Dim iProp As Integer
        Dim miGet As System.Reflection.MethodInfo
        Dim miSet As System.Reflection.MethodInfo

        Dim propertyInfoArray() As System.Reflection.PropertyInfo

        If properties Is Nothing Then
            If (methodInfo.DeclaringType Is Nothing) Then
                Return False
            End If
            propertyInfoArray = Nothing
            propertyInfoArray = methodInfo.DeclaringType.GetProperties( _
            Reflection.BindingFlags.Public Or _
            Reflection.BindingFlags.NonPublic Or _
            Reflection.BindingFlags.Instance Or _
            Reflection.BindingFlags.Static)
        Else
            propertyInfoArray = properties
        End If

        For iProp = 0 To propertyInfoArray.Length - 1
            With propertyInfoArray(iProp)
                ' True asks for non-public accessors as well as public ones.
                miGet = .GetGetMethod(True)
                miSet = .GetSetMethod(True)
                If miGet Is methodInfo Or miSet Is methodInfo Then
                    Return True
                End If
            End With
        Next

        Return False

    End Function

    ''' <summary>
    ''' Same test for the add and remove accessors of events, keeping add_X and remove_X out of the
    ''' generated methods; when events is Nothing the declaring type's events are read with all
    ''' binding flags, and with no declaring type the answer is False.
    ''' </summary>
    Private Function MethodIsEvent(ByVal methodInfo As System.Reflection.MethodInfo, _
                        ByVal events() As System.Reflection.EventInfo) As Boolean
        'this method is not very efficient: even with caching, method needs to loop
        'through all events...

        Dim iEvent As Integer
        Dim eventInfo As System.Reflection.EventInfo
        Dim eventInfoArray() As System.Reflection.EventInfo

        If events Is Nothing Then
            If (methodInfo.DeclaringType Is Nothing) Then
                Return False
            End If
            eventInfoArray = Nothing
            eventInfoArray = methodInfo.DeclaringType.GetEvents( _
                Reflection.BindingFlags.Public Or _
                Reflection.BindingFlags.NonPublic Or _
                Reflection.BindingFlags.Instance Or _
                Reflection.BindingFlags.Static)
        Else
            eventInfoArray = events
        End If

        For iEvent = 0 To eventInfoArray.Length - 1
            eventInfo = eventInfoArray(iEvent)
            If eventInfo.GetAddMethod(True) Is methodInfo Or _
                eventInfo.GetRemoveMethod(True) Is methodInfo Or _
                eventInfo.GetRemoveMethod(True) Is methodInfo Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Reloads the whole list when the namespace checkbox changes, because each MyComboItem fixed
    ''' its label when created; skipped while GenerateCode_GetSelectedType restores the checkbox
    ''' with the flag set.
    ''' </summary>
    Private Sub chkShowParentNamespace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowParentNamespace.CheckedChanged
        Try
            If m_bCheckboxEventFlag_DontLoadInterfaces Then
                Exit Sub
            End If
            LoadInterfaces()

            If cmbInterfaces.Items.Count > 0 Then
                cmbInterfaces.SelectedIndex = 0
            End If

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception caught by generic procedure handler while loading interfaces.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears m_bOK so GenerateCode inserts nothing; OnClosing still saves the checkbox settings.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Close()
    End Sub

    ''' <summary>
    ''' Shows the combo hint and selects all of its text so typing replaces the current name; also
    ''' called directly before and after the form is shown.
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
    ''' Runs on both OK and Cancel: stops and drops the hint timer, saves the form position, writes
    ''' the three checkbox states as 1 or 0 and then calls the base handler. Each step sits in its
    ''' own Try, so a failing step does not keep the later ones from running.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Same section as S_REG_KEY, where GenerateCode_GetSelectedType reads these values back.
        Const Reg_Section As String = "AdvancedCodeBuilders\ImplementInterface"

        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch ex As Exception
            End Try
            oTmrDelayedHint = Nothing
        End If

        m_oSmartCombo = Nothing

        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
        End Try
        m_oFormRestore = Nothing

        'global prefs save - once per IDE instance
        If Not (m_oAppSettings_HKCU Is Nothing) Then
            With m_oAppSettings_HKCU
                Try
                    ' Stored as 1 or 0, which CBool turns back into the checkbox state on the next
                    ' run.
                    .SaveSetting(Reg_Section, "ShowParentNamespace", IIf(chkShowParentNamespace.Checked, 1, 0))
                    .SaveSetting(Reg_Section, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(Reg_Section, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
                Catch ex As Exception
                End Try
            End With
        End If

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Re-evaluated on every keystroke so OK tracks what the user types.
    ''' </summary>
    Private Sub cmbInterfaces_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInterfaces.TextChanged

        UpdateInsertButton()

    End Sub

    ''' <summary>
    ''' Enables OK only when the trimmed combo text equals an item's display text exactly, ignoring
    ''' case. With the namespace shown, "IDisposable" alone leaves OK disabled because the item
    ''' reads "IDisposable (System)", while "idisposable (system)" enables it; empty text leaves the
    ''' index at -1.
    ''' </summary>
    Private Sub UpdateInsertButton()

        ' Not important...
        On Error Resume Next

        ' Recover the selected index, if any combobox item is selected
        Dim iInterfaceIndex As Integer = -1

        Dim sInterfaceName As String = ""
        sInterfaceName = cmbInterfaces.Text.Trim

        If Not sInterfaceName.Length > 0 Then
            'do nothing
        Else
            iInterfaceIndex = cmbInterfaces.FindStringExact(sInterfaceName)
        End If

        ' The Insert button is disabled until a proper combo item is selected, visible or not
        cmdOK.Enabled = (iInterfaceIndex > -1)

    End Sub

    Private Shared Function GetDefaultReturnSequence(ByVal tX As System.Type, ByVal sToDoComment As String, _
            ByVal bVB As Boolean, Optional ByVal sReturnType As String = "") As String

        Dim sReturnDeclaration As String = ""
        Dim sRtnTypeName As String = ""
        Dim sRtnTypeValue As String = ""

        If Not tX.Name.Equals("Void") Then
            Select Case System.Type.GetTypeCode(tX)
                Case System.TypeCode.Empty
                Case System.TypeCode.Boolean
                    sRtnTypeName = CStr(IIf(bVB, "Boolean", "bool"))
                    sRtnTypeValue = CStr(IIf(bVB, "False", "false"))
                Case System.TypeCode.Byte                       '0-255 8bit unsigned integer type
                    sRtnTypeName = CStr(IIf(bVB, "Byte", "byte"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Decimal
                    sRtnTypeName = CStr(IIf(bVB, "Decimal", "decimal"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Double
                    sRtnTypeName = CStr(IIf(bVB, "Double", "double"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Int16                      '-32,768 to 32,767 16bit integer type
                    sRtnTypeName = CStr(IIf(bVB, "Short", "short"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Int32                      '-2,147,483,648 to 2,147,483,647
                    sRtnTypeName = CStr(IIf(bVB, "Integer", "int"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Int64
                    sRtnTypeName = CStr(IIf(bVB, "Long", "long"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.SByte                      '-128 to 127 8bit signed integer type
                    sRtnTypeName = CStr(IIf(bVB, "", "sbyte"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Single
                    sRtnTypeName = CStr(IIf(bVB, "Single", "float"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.UInt16
                    sRtnTypeName = CStr(IIf(bVB, "", "ushort"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.UInt32
                    sRtnTypeName = CStr(IIf(bVB, "", "uint"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.UInt64
                    sRtnTypeName = CStr(IIf(bVB, "", "ulong"))
                    sRtnTypeValue = "0"
                Case System.TypeCode.Char
                    sRtnTypeName = CStr(IIf(bVB, "Char", "char"))
                    sRtnTypeValue = CStr(IIf(bVB, "ChrW(0)", "'\x0000'"))
                Case System.TypeCode.String
                    sRtnTypeName = CStr(IIf(bVB, "String", "string"))
                    sRtnTypeValue = """"""
                Case System.TypeCode.DateTime
                    sRtnTypeName = CStr(IIf(bVB, "Date", "DateTime"))
                    ' Dates get the current time as their placeholder rather than a fixed value.
                    sRtnTypeValue = "DateTime.Now"
                ' Object covers every type without a primitive code, so classes, interfaces,
                ' arrays and non-primitive structures get their full name and Nothing or null;
                ' enums report their underlying numeric code and get 0.
                Case System.TypeCode.Object
                    sRtnTypeName = tX.FullName()
                    ' Only System.Object itself is shortened to the language keyword.
                    If sRtnTypeName.Equals("System.Object") Then
                        sRtnTypeName = CStr(IIf(bVB, "Object", "object"))
                    End If
                    sRtnTypeValue = CStr(IIf(bVB, "Nothing", "null"))
            End Select
        End If

        If sRtnTypeName.Length > 0 Then     'return value
            If bVB Then
                ' VB callers pass the formatted " As ..." text from GetTypeDescription, e.g. " As
                ' Integer" or " As System.Collections.IEnumerator", which is used as is; otherwise
                ' " As " is prefixed to the derived name here.
                If sReturnType.Length > 0 Then
                    sRtnTypeName = sReturnType
                Else
                    sRtnTypeName = " As " & sRtnTypeName
                End If
                sReturnDeclaration = _
                    "Dim retValue" & sRtnTypeName & vbCrLf & vbCrLf & _
                    sToDoComment & vbCrLf & _
                    "' " & S_PLEASE_REPLACE_THIS_CODE & vbCrLf & _
                    "retValue = " & sRtnTypeValue & vbCrLf & vbCrLf & _
                    "Return retValue" & vbCrLf
            Else
                ' C# callers pass a bare type name such as "int"; the C# property getter passes
                ' none and gets the name derived above.
                If sReturnType.Length > 0 Then sRtnTypeName = sReturnType
                sReturnDeclaration = _
                    sRtnTypeName & " retValue;" & vbCrLf & vbCrLf & _
                    sToDoComment & vbCrLf & _
                    "// " & S_PLEASE_REPLACE_THIS_CODE & vbCrLf & _
                    "retValue = " & sRtnTypeValue & ";" & vbCrLf & vbCrLf & _
                    "return retValue;" & vbCrLf
            End If
        Else        'no return value
            sReturnDeclaration = sToDoComment
        End If

        Return sReturnDeclaration

    End Function

    ''' <summary>
    ''' Copies the name and full type name of each parameter into a new ParamData array.
    ''' </summary>
    Private Shared Function GetParamData(ByVal ParamInfo() As System.Reflection.ParameterInfo) As ParamData()

        Dim retvar(ParamInfo.Length) As ParamData
        Dim i As Integer

        For i = 0 To ParamInfo.Length - 1
            retvar(i).ParamName = ParamInfo(i).Name
            retvar(i).ParamType = ParamInfo(i).ParameterType.FullName
        Next

        GetParamData = retvar

    End Function

    Private Sub chkShowParentNamespace_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowParentNamespace.Enter
        lblHint.Text = sHintchkShowParentNamespace
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdOK_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Enter
        lblHint.Text = sHintcmdOK
    End Sub

#Region "Descriptions"

    ''' <summary>
    ''' Sets the combo font from the IDE, prepares the hint strings and schedules the default hint;
    ''' On Error Resume Next keeps a failure in any of these from stopping the form from loading.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)
        SetControlFont(cmbInterfaces, m_dteMain)

        SetHintVariables()
        ' (-1,-1) makes ShowDescription return True unconditionally, so the default hint is
        ' scheduled before any mouse movement.
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Opens the naming standards manager with the same environment objects this builder received
    ''' in Init; errors are reported and this dialog stays open.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oSM As StandardsManager

            oSM = New StandardsManager(m_dteMain, m_addinMain, _
                m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)

            'this should show 2 dialogs (manager, locked user dialog), so there is
            ' no need to call showdialog()
            oSM.ShowManager()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Timer that delays hint changes; SynchronizingObject set to this form makes Elapsed run on
    ''' the UI thread, where lblHint may be changed. Created on first use in SetDelayedHint and
    ''' released in OnClosing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint most recently requested; each new request is compared with it so repeating the same
    ''' hint does not restart the delay.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintcmbInterfaces As String
    Private sHintchkShowParentNamespace As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdCancel As String
    Private sHintcmdHelp As String
    Private sHintcmdOK As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Fills the hint strings used by the Enter and MouseMove handlers; runs from OnLoad.
    ''' </summary>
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
    ''' Coordinates are relative to the control under the mouse; SetDelayedHint uses them only to
    ''' drop repeated move events at the same spot.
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
    ''' Requests the default hint text through the optional argument of SetDelayedHint, after the
    ''' same delay as any other hint.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Schedules sHint for display after 500 ms, ignoring move events at an unchanged position and
    ''' requests for the hint already pending. Moving from cmdOK to cmdHelp 300 ms after the cmdOK
    ''' hint was requested restarts the delay, so the label shows the cmdHelp hint 500 ms later and
    ''' the cmdOK hint never appears.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        ' Important to test if the value is the same as the current description. This will avoid recreation of the Timer deplay time
        If ShowDescription(X, Y) Then
            If sHint <> sDelayedHint Then
                sDelayedHint = sHint
                ' High performance
                If (oTmrDelayedHint Is Nothing) Then
                    oTmrDelayedHint = New System.Timers.Timer
                    ' Delay time, in milliseconds
                    oTmrDelayedHint.Interval = 500
                    ' Without this, System.Timers.Timer would raise Elapsed on a thread-pool
                    ' thread.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop then Start resets the countdown to the full interval.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-shot use: the timer stops itself, then shows the pending hint, or the default text when
    ''' that is empty.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()

        If Not sDelayedHint.Length > 0 Then
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        Else
            lblHint.Text = sDelayedHint
        End If
    End Sub

    ''' <summary>
    ''' Returns False only for a repeat of the last stored position; (-1,-1) always returns True
    ''' without being stored. The Static values keep their value between calls and are shared by all
    ''' controls, so a move at (10,5) over cmdOK followed by one at (10,5) over cmdHelp returns
    ''' False and the cmdHelp hint is not requested.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iDX As Integer
        Static iDY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf (iDX = X And iDY = Y) Then
            ShowDescription = False
        Else
            iDX = X
            iDY = Y
            ShowDescription = True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Creates the FormRestore helper and moves the form to its saved position; OnClosing uses the
    ''' same helper to save it.
    ''' </summary>
    Private Sub ImplementInterface_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

    End Sub

    ''' <summary>
    ''' Moving over the form's own surface, outside any control, brings back the default hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Text built for one generated member: FullBody is what gets inserted, Signature holds the
    ''' member name with its parameter list; New(True) starts both as empty strings.
    ''' </summary>
    Private Structure MemberData
        Dim FullBody As String
        Dim Signature As String

        Public Sub New(ByVal InitStrings As Boolean)
            If InitStrings Then
                FullBody = ""
                Signature = ""
            End If
        End Sub
    End Structure

    ''' <summary>
    ''' Combo item for one interface: the display text comes from ToString, and sAsm keeps either a
    ''' file path or a strong name so cmdOK_Click can load the type again.
    ''' </summary>
    Private Class MyComboItem
        Public sAsm As String = ""
        Public sFullName As String = ""
        Public sName As String = ""
        Public bShowNsp As Boolean

        Public Sub New(ByVal Asm As String, ByVal Name As String, ByVal FullName As String, ByVal ShowNsp As Boolean)
            sAsm = Asm
            sFullName = FullName
            sName = Name
            bShowNsp = ShowNsp
        End Sub

        ''' <summary>
        ''' With the namespace shown, "IDisposable" and "System.IDisposable" give "IDisposable
        ''' (System)": the substring length is 18 - 11 - 1 = 6, dropping the dot and the name. A
        ''' type in the global namespace has a full name no longer than its name and shows the name
        ''' alone.
        ''' </summary>
        Public Overrides Function ToString() As String
            If bShowNsp AndAlso sFullName.Length > sName.Length Then
                Return sName & " (" & sFullName.Substring(0, sFullName.Length - sName.Length - 1) & ")"
            Else
                Return sName
            End If
        End Function
    End Class

    Private Class CVBMembersReflection

        Public Event MethodAdded(ByVal sMethodSig As String)
        Public Event PropertyAdded(ByVal sPropSig As String)
        Public Event EventAdded(ByVal sEventSig As String)

        Public Function GetMethodBody(ByVal miX As MethodInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData
            Dim sWeAreA As String = ""
            Dim sMTmodifier As String = ""
            Dim strMTtypeVDfxN As String = ""
            Dim sMTname As String = ""
            Dim strMTparamVDfxN As String = ""
            Dim strMTreturnVDfxN As String = ""
            Dim strMTtailVDfxN As String = ""
            Dim strBuf As String = ""

            Dim MD As MemberData = New MemberData(True)

            ' Interface methods are public and declared on an interface, so this yields "Public ",
            ' plus "Overloads " when the interface has more than one method of that name.
            sMTmodifier = GetMethodBody_Modifiers(miX)

            If Not (miX.ReturnType.Name = "Void") Then
                strMTtypeVDfxN = "Function "
                strMTreturnVDfxN = GetTypeDescription(miX.ReturnType, True)
            Else
                strMTtypeVDfxN = "Sub "
                'Function No Need of Prefix "As "
                strMTreturnVDfxN = ""
            End If

            If miX.MemberType = System.Reflection.MemberTypes.Constructor Then
                sMTname = "New"
            Else
                sMTname = miX.Name
            End If

            Dim sInterfaceNameWithoutUnderscore As String = ""
            sInterfaceNameWithoutUnderscore = miX.DeclaringType.Name

            strMTparamVDfxN = GetParameters(miX.GetParameters())

            ' The VB return text is passed on so the retValue declaration uses the same spelling
            ' as the signature.
            strBuf = GetDefaultReturnSequence(miX.ReturnType, "'" & MakeToDoComment(miX.Name, sInterfaceNameWithoutUnderscore), True, strMTreturnVDfxN)
            strMTtailVDfxN = vbCrLf & strBuf & vbCrLf

            ' Closes with "End Function " or "End Sub ", reusing the keyword chosen above.
            strMTtailVDfxN &= "End " & strMTtypeVDfxN

            MD.Signature = sMTname & "(" & strMTparamVDfxN & ")"

            ' sWeAreA stays empty for methods; the line continuation " _" puts the Implements
            ' clause on the next line with an eight-space indent.
            MD.FullBody = _
                sWeAreA & _
                sMTmodifier & _
                strMTtypeVDfxN & sInterfaceName & sMTname & "(" & strMTparamVDfxN & ")" & strMTreturnVDfxN & _
                " _" & vbCrLf & "        " & sImplements & strMTtailVDfxN & vbCrLf

            Return MD

        End Function

        ''' <summary>
        ''' Returns a property stub with Get and Set blocks as the interface allows, an Implements
        ''' clause, and ReadOnly or WriteOnly when only one block exists. For IList.Item the
        ''' parameter list reads "ByVal index As Integer" and the Set block's single parameter is
        ''' "ByVal Value As Object".
        ''' </summary>
        Public Function GetPropertyBody(ByVal piX As System.Reflection.PropertyInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData

            Dim sWeAreA As String = ""
            Dim sPTparamVDfxN As String = ""
            Dim sParamCount As Integer
            Dim sPTmodifier As String = ""
            Dim strPTreturnVDfxN As String = ""
            Dim sBlockGet As String = ""
            Dim sBlockSet As String = ""
            Dim sPTtailVDfxN As String = ""
            Dim piX_DefaultMembers() As System.Reflection.MemberInfo

            Dim piX_Param() As System.Reflection.ParameterInfo
            Dim mtX As System.Reflection.MethodInfo

            Dim MD As MemberData = New MemberData(True)
            Dim i As Integer

            ' GetDefaultMembers returns the members named by the type's DefaultMemberAttribute; a
            ' match marks this property Default.
            piX_DefaultMembers = piX.ReflectedType.GetDefaultMembers
            If piX_DefaultMembers Is Nothing = False Then
                For i = 0 To (piX_DefaultMembers.Length - 1)
                    If piX_DefaultMembers(i).Equals(piX) = True Then
                        'pretty sure this is required
                        sWeAreA = "Default "
                        Exit For
                    End If
                Next
            End If

            ' Index parameters form the property's own parameter list, and their count tells
            ' GetParameters how many leading setter parameters to skip.
            piX_Param = piX.GetIndexParameters
            If Not (piX_Param Is Nothing) Then
                sPTparamVDfxN = GetParameters(piX_Param)
                sParamCount = piX_Param.Length
            End If

            Dim sInterfaceNameWithoutUnderscore As String = ""
            sInterfaceNameWithoutUnderscore = piX.DeclaringType.Name

            strPTreturnVDfxN = GetTypeDescription(piX.PropertyType, True)

            If piX.CanRead Then
                If Not (piX.GetGetMethod(True) Is Nothing) Then
                    'get_method
                    sBlockGet = _
                        vbTab & "Get" & vbCrLf & _
                        GetDefaultReturnSequence(piX.PropertyType, "'" & MakeToDoComment(piX.Name & ".Get", sInterfaceNameWithoutUnderscore), True, strPTreturnVDfxN) & vbCrLf & _
                        vbTab & "End Get" & vbCrLf
                Else
                    sBlockGet = ""
                End If
            Else
                sBlockGet = ""
            End If

            If piX.CanWrite Then
                mtX = piX.GetSetMethod(True)
                If Not (mtX Is Nothing) Then

                    sBlockSet = vbTab & "Set("
                    ' A setter's parameters are the index parameters followed by the value;
                    ' starting at sParamCount keeps only the value, so set_Item(index, value)
                    ' gives "ByVal Value As Object".
                    sBlockSet &= GetParameters(mtX.GetParameters(), sParamCount, True)
                    sBlockSet &= ")" & vbCrLf & _
                        "'" & MakeToDoComment(piX.Name & ".Set", sInterfaceNameWithoutUnderscore) & vbCrLf & _
                        vbTab & "End Set" & vbCrLf
                Else
                    sBlockSet = ""
                End If
            Else
                sBlockSet = ""
            End If

            If sBlockGet.Length > 0 And sBlockSet.Length > 0 Then
                sPTmodifier = ""
            Else
                ' With only one block the property is marked ReadOnly or WriteOnly, as VB
                ' requires.
                sPTmodifier = CStr(IIf(sBlockGet.Length > 0, "ReadOnly ", "WriteOnly "))
            End If

            sPTtailVDfxN = "End Property"

            MD.Signature = piX.Name & "(" & sPTparamVDfxN & ")"

            ' No access modifier is written for properties; the parentheses are always present,
            ' empty for plain properties.
            MD.FullBody = sWeAreA & sPTmodifier & _
            "Property " & sInterfaceName & piX.Name & "(" & sPTparamVDfxN & ") " & strPTreturnVDfxN & " _" & vbCrLf & _
            "        " & sImplements & vbCrLf & _
            sBlockGet & sBlockSet & sPTtailVDfxN & vbCrLf

            Return MD

        End Function

        ''' <summary>
        ''' Declares a Public Event whose parameters are copied from the delegate's Invoke method,
        ''' e.g. an EventHandler event gives "(ByVal sender As Object, ByVal e As
        ''' System.EventArgs)", followed by the Implements clause on a continuation line. With no
        ''' delegate type or no Invoke method the parameter list is empty.
        ''' </summary>
        Public Function GetEventBody(ByVal EventInfo As EventInfo, ByVal sImplements As String, ByVal sInterfaceName As String) As MemberData

            Dim EventHandlerType As Type
            Dim sEventParams As String = ""
            Dim miX As MethodInfo
            Dim MD As MemberData = New MemberData(True)

            Dim GetEventBody_Value As String = "Public Event "

            EventHandlerType = EventInfo.EventHandlerType
            If Not EventHandlerType Is Nothing Then
                miX = EventHandlerType.GetMethod("Invoke")
                If Not miX Is Nothing Then
                    sEventParams = GetParameters(miX.GetParameters())
                End If
            End If

            GetEventBody_Value = GetEventBody_Value & sInterfaceName & EventInfo.Name
            GetEventBody_Value = GetEventBody_Value & "(" & sEventParams & ") _" & vbCrLf
            GetEventBody_Value = GetEventBody_Value & "        " & sImplements

            MD.Signature = EventInfo.Name & "(" & sEventParams & ")"

            MD.FullBody = GetEventBody_Value & vbCrLf
            Return MD

        End Function

        ''' <summary>
        ''' Returns the VB modifier keywords for a method from its reflection flags: one access
        ''' keyword, Shared for static methods, override-related keywords only for methods of
        ''' non-interface types, and Overloads when the name is overloaded. Nothing gives an empty
        ''' string.
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal MethodBase As MethodInfo) As String
            Dim ma As System.Reflection.MethodAttributes
            'For Method Info Only

            Dim retvar As String = ""
            If MethodBase Is Nothing Then Return retvar

            If MethodBase.IsPublic Then
                retvar &= "Public "
            ElseIf MethodBase.IsPrivate Then
                retvar &= "Private " 'Can't really override private methods
            ElseIf MethodBase.IsFamily Then
                retvar &= "Protected "
            ElseIf MethodBase.IsAssembly Then
                retvar &= "Friend "
            ElseIf MethodBase.IsFamilyAndAssembly Then
                retvar &= "Protected Friend "
            End If

            If MethodBase.IsStatic Then
                retvar &= "Shared "
            End If

            With MethodBase
                ma = .Attributes
            End With

            ' A final, non-virtual method without vtable-layout bits has its whole attribute set
            ' replaced by PrivateScope, which is zero, so none of the flag tests below fire for
            ' it.
            If (ma And MethodAttributes.Final) <> 0 And (ma And MethodAttributes.Virtual) = 0 And (ma And MethodAttributes.VtableLayoutMask) = 0 Then
                'Clear Some unnecessary Flags
                ma = MethodAttributes.PrivateScope
            End If

            If (ma And MethodAttributes.Final) <> 0 Then
                retvar &= "CantOverride "   'Custom Flag
            End If

            ' Interface members carry the Virtual flag too, so the declaring-type test keeps
            ' override keywords off interface methods.
            If (ma And MethodAttributes.Virtual) <> 0 And Not (MethodBase.DeclaringType Is Nothing) And Not MethodBase.DeclaringType.IsInterface Then
                'This isn't an interface method
                'Overridable vs. Overrides issues are important only here
                Select Case (ma And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask)
                    Case 0
                        retvar &= "Overrides "
                    Case MethodAttributes.VtableLayoutMask
                        retvar &= "Overridable "
                    Case MethodAttributes.Abstract
                        retvar &= "MustOverride Overrides "
                    Case (MethodAttributes.VtableLayoutMask Or MethodAttributes.Abstract)
                        retvar &= "MustOverride "
                End Select
            End If

            Try
                ' Type.GetMethod(name) throws AmbiguousMatchException when more than one method of
                ' that name exists, so an overloaded name gets "Overloads ".
                MethodBase.ReflectedType.GetMethod(MethodBase.Name)
            Catch
                retvar &= "Overloads "
            End Try

            GetMethodBody_Modifiers = retvar

        End Function

        ''' <summary>
        ''' Joins parameter declarations with ", ", starting at iStartIndex; earlier parameters are
        ''' skipped and no comma precedes the first kept one, so set_Item(index, value) with a start
        ''' of 1 gives only the value.
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo() As System.Reflection.ParameterInfo, Optional ByVal iStartIndex As Integer = 0, Optional ByVal IsVBProperty As Boolean = False) As String

            Dim retvar As String = ""
            Dim i As Integer

            For i = 0 To ParamInfo.Length - 1
                If i >= iStartIndex Then
                    If i > iStartIndex Then
                        retvar &= ", "
                    End If
                    retvar &= GetParameters_ParameterDeclaration(ParamInfo(i), IsVBProperty)
                End If
            Next
            GetParameters = retvar

        End Function

        ''' <summary>
        ''' Writes one VB parameter: Optional, then ByRef or ByVal by whether the type is
        ''' by-reference, the name (bracketed when found in VBNET_KEYWORDS, otherwise Value for a
        ''' property setter), the type, and a default for optional parameters. A string default x
        ''' becomes = "x", Missing and null become = Nothing, and other values use their ToString,
        ''' e.g. = 5.
        ''' </summary>
        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As System.Reflection.ParameterInfo, Optional ByVal IsVBProperty As Boolean = False) As String

            Dim retvar As String = ""
            Dim ty As System.Type = ParamInfo.ParameterType

            If (ParamInfo.IsOptional) Then
                retvar &= "Optional "
            End If

            If ty.IsByRef Then
                retvar &= "ByRef "
            Else
                retvar &= "ByVal "
            End If

            If IsNameAKeyword(ParamInfo.Name) Then
                retvar &= "[" & ParamInfo.Name & "]"
            Else
                If Not IsVBProperty Then
                    retvar &= ParamInfo.Name
                Else
                    retvar &= "Value"   'Assume Last ByVal param is value in a Property
                End If
            End If

            ' By-reference types end in "&", which GetTypeDescription strips, so the ByRef keyword
            ' alone carries that information.
            retvar &= GetTypeDescription(ty)    'All the Rest is array, of with or without, and ptr

            If (ParamInfo.IsOptional) Then
                If ty Is GetType(String) AndAlso Not (ParamInfo.DefaultValue Is Nothing) Then
                    retvar &= " = """ & ParamInfo.DefaultValue.ToString & """"
                Else
                    If Not (ParamInfo.DefaultValue Is Nothing) Then
                        Dim stringParamDefaultValue As String = ""
                        stringParamDefaultValue = ParamInfo.DefaultValue.ToString
                        If stringParamDefaultValue.Equals("System.Reflection.Missing") Then
                            stringParamDefaultValue = "Nothing"
                        End If
                        retvar &= " = " & stringParamDefaultValue
                    Else
                        retvar &= " = Nothing"
                    End If
                End If
            End If

            GetParameters_ParameterDeclaration = retvar

        End Function

        ''' <summary>
        ''' Words are space-separated with a leading space, and the name is padded with spaces
        ''' before the case-insensitive search, so "Property" matches as " Property " while "prop"
        ''' finds nothing.
        ''' </summary>
        Private Const VBNET_KEYWORDS As String = " assembly property function sub"
        Private Function IsNameAKeyword(ByVal Name As String) As Boolean
            Dim retvar As Boolean = False
            Dim S As String = VBNET_KEYWORDS
            Name = " " & Trim(Name) & " "
            retvar = InStr(1, S, Name, CompareMethod.Text) > 0
            IsNameAKeyword = retvar
        End Function

        ''' <summary>
        ''' Turns a type into VB " As ..." text: array, pointer and by-reference marks are stripped
        ''' from the name, common CLR names map to VB keywords, and other types use their full name.
        ''' Arrays give " As Integer()" when PostfixArrayMarks is set and "() As Integer" otherwise,
        ''' the form parameter declarations need, e.g. "ByVal values() As Integer".
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, Optional ByVal PostfixArrayMarks As Boolean = False) As String

            Dim s As String = ""
            Dim h As Boolean = False

            s = ty.Name

            If s.EndsWith("[]") Then
                s = s.Substring(0, s.Length - 2)
                h = True
            End If

            If s.EndsWith("*") Then
                s = s.Substring(0, s.Length - 1)
            End If

            If s.EndsWith("&") Then
                s = s.Substring(0, s.Length - 1)

            End If

            'Deal with Base Data Types first
            Select Case s
                ' Int32 becomes Integer and DateTime becomes Date; the names on the shared case
                ' already match VB keywords and are kept.
                Case "DateTime" : s = "Date"
                Case "Int16" : s = "Short"
                Case "Int32" : s = "Integer"
                Case "Int64" : s = "Long"
                Case "Void" : s = ""
                Case "Boolean", "Byte", "Char", "Decimal", "Double", "Object", "Single", "String"
                    '' Checked
                Case Else
                    ' Other types fall back to the namespace-qualified name, with the marks
                    ' stripped again because FullName carries them too.
                    s = ty.FullName
                    If s.EndsWith("&") Then s = s.Substring(0, s.Length - 1)
                    If s.EndsWith("[]") Then
                        s = s.Substring(0, s.Length - 2)
                        h = True
                    End If
                    If s.EndsWith("*") Then s = s.Substring(0, s.Length - 1)
            End Select

            If Not h Then
                s = " As " & s
            Else
                If PostfixArrayMarks Then
                    s = " As " & s & "()"
                Else
                    s = "() As " & s
                End If
            End If

            GetTypeDescription = s

        End Function

    End Class

    ''' <summary>
    ''' C# counterpart of CVBMembersReflection: produces method bodies in braces, properties and
    ''' indexers with get and set blocks, and event fields. No prefix or interface qualification is
    ''' applied; members keep the interface member names.
    ''' </summary>
    Private Class CCSMembersReflection

        Public Event MethodAdded(ByVal sMethodSig As String)
        Public Event PropertyAdded(ByVal sPropSig As String)
        Public Event EventAdded(ByVal sEventSig As String)

        Public Function GetMethodBody(ByVal miX As MethodInfo, ByVal sInterfaceName As String) As MemberData
            Dim strMTparamVDfxN As String = ""
            Dim strMTreturnVDfxN As String = ""
            Dim strMTtailVDfxN As String = ""
            Dim strBuf As String = ""

            Dim MD As MemberData = New MemberData(True)
            strMTreturnVDfxN = GetTypeDescription(miX.ReturnType, True)

            strMTparamVDfxN = GetParameters(miX.GetParameters())

            ' The C# return type text is passed as sReturnType, so retValue is declared with the
            ' same name as in the signature.
            strBuf = GetDefaultReturnSequence(miX.ReturnType, "//" & MakeToDoComment(miX.Name, sInterfaceName), False, strMTreturnVDfxN)
            strMTtailVDfxN = _
                vbCrLf & _
                "{" & vbCrLf & _
                 strBuf & vbCrLf & _
                "}"

            MD.Signature = miX.Name & "(" & strMTparamVDfxN & ")"

            MD.FullBody = _
                GetMethodBody_Modifiers(miX) & _
                strMTreturnVDfxN & " " & _
                miX.Name & "(" & strMTparamVDfxN & ")" & _
                strMTtailVDfxN & vbCrLf

            Return MD

        End Function

        ''' <summary>
        ''' Returns a C# property, or an indexer named this with its parameters in brackets when the
        ''' property has index parameters: IList.Item becomes "public object this[int index]" with
        ''' get and set blocks. The access modifiers come from the public getter, or the public
        ''' setter when there is none.
        ''' </summary>
        Public Function GetPropertyBody(ByVal piX As System.Reflection.PropertyInfo, ByVal sInterfaceName As String) As MemberData

            Dim sPTparamVDfxN As String = ""
            Dim sPTmodifier As String = ""
            Dim strPTreturnVDfxN As String = ""
            Dim sBlockGet As String = ""
            Dim sBlockSet As String = ""
            Dim sPropertyName As String = ""
            Dim piX_DefaultMembers() As System.Reflection.MemberInfo

            Dim piX_Param() As System.Reflection.ParameterInfo
            Dim mtX As System.Reflection.MethodInfo
            Dim mtAccessor As System.Reflection.MethodInfo

            Dim MD As MemberData = New MemberData(True)
            Dim iClx As Integer

            piX_DefaultMembers = piX.ReflectedType.GetDefaultMembers
            If piX_DefaultMembers Is Nothing = False Then
                For iClx = 0 To (piX_DefaultMembers.Length - 1)
                    If piX_DefaultMembers(iClx).Equals(piX) = True Then
                        'ok
                        Exit For
                    End If
                Next
            End If

            piX_Param = piX.GetIndexParameters
            ' Any index parameter turns the property into an indexer.
            If piX_Param.GetLength(0) > 0 Then
                sPTparamVDfxN = "[" & GetParameters(piX_Param) & "]"
                sPropertyName = "this"
            Else
                sPTparamVDfxN = ""
                sPropertyName = piX.Name
            End If

            sBlockGet = ""
            ' The getter gets a full retValue body; no sReturnType is passed, so its type name
            ' comes from the type code.
            If piX.CanRead = True Then
                If Not (piX.GetGetMethod(True) Is Nothing) = True Then
                    'get_method
                    sBlockGet = _
                        vbTab & "get" & vbCrLf & _
                        vbTab & "{" & vbCrLf & _
                        GetDefaultReturnSequence(piX.PropertyType, "//" & MakeToDoComment(piX.Name & ".get", sInterfaceName), False) & vbCrLf & _
                        vbTab & "}" & vbCrLf
                End If
            End If
            sBlockSet = ""
            If piX.CanWrite = True Then
                mtX = piX.GetSetMethod(True)
                If Not mtX Is Nothing Then
                    sBlockSet = _
                        vbTab & "set" & vbCrLf & _
                        vbTab & "{" & vbCrLf & _
                        "//" & MakeToDoComment(piX.Name & ".set", sInterfaceName) & vbCrLf & _
                        vbTab & "}" & vbCrLf
                End If
            End If

            strPTreturnVDfxN = GetTypeDescription(piX.PropertyType)

            MD.Signature = sPropertyName & sPTparamVDfxN

            Try
                ' GetGetMethod and GetSetMethod without arguments return only public accessors, so
                ' a property with only non-public ones gets Nothing here and no modifiers.
                mtAccessor = piX.GetGetMethod()
                If mtAccessor Is Nothing Then mtAccessor = piX.GetSetMethod()
            Catch
                Try
                    mtAccessor = piX.GetSetMethod()
                Catch ex As Exception
                    mtAccessor = Nothing
                End Try
            End Try

            sPTmodifier = GetMethodBody_Modifiers(mtAccessor)

            MD.FullBody = _
                sPTmodifier & _
                strPTreturnVDfxN & " " & _
                sPropertyName & sPTparamVDfxN & vbCrLf & _
                "{" & vbCrLf & _
                sBlockGet & sBlockSet & "}" & vbCrLf

            Return MD

        End Function

        ''' <summary>
        ''' Declares an event field such as "public event System.EventHandler Changed;" using the
        ''' delegate's full name.
        ''' </summary>
        Public Function GetEventBody(ByVal eiX As System.Reflection.EventInfo) As MemberData

            Dim MD As MemberData = New MemberData(True)

            MD.Signature = eiX.Name

            MD.FullBody = "public event " & GetTypeDescription(eiX.EventHandlerType, True) & " " & eiX.Name & ";" & vbCrLf

            Return MD

        End Function

        ''' <summary>
        ''' Same scheme as the VB version with C# keywords: static for shared methods, and new when
        ''' GetMethod finds more than one method of that name.
        ''' </summary>
        Private Function GetMethodBody_Modifiers(ByVal miX As MethodInfo) As String
            Dim ma As System.Reflection.MethodAttributes
            'For Method Info Only
            Dim retvar As String = ""
            If miX Is Nothing Then
                Return retvar               'null return
            End If

            If miX.IsPublic Then
                retvar &= "public "
            ElseIf miX.IsPrivate Then
                retvar &= "private " 'Can't really override private methods
            ElseIf miX.IsFamily Then
                retvar &= "protected "
            ElseIf miX.IsAssembly Then
                retvar &= "internal "
            ElseIf miX.IsFamilyAndAssembly Then
                retvar &= "protected internal "
            End If

            If miX.IsStatic Then
                retvar &= "static "
            End If

            With miX
                ma = .Attributes
            End With

            If (ma And MethodAttributes.Final) <> 0 And (ma And MethodAttributes.Virtual) = 0 And (ma And MethodAttributes.VtableLayoutMask) = 0 Then
                'Clear Some unnecessary Flags
                ma = MethodAttributes.PrivateScope
            End If

            If (ma And MethodAttributes.Final) <> 0 Then
                retvar &= "CantOverride "   'Custom Flag
            End If

            If (ma And MethodAttributes.Virtual) <> 0 And Not (miX.DeclaringType Is Nothing) And Not miX.DeclaringType.IsInterface Then
                'This isn't an interface method
                'Overridable vs. Overrides issues are important only here
                Select Case (ma And MethodAttributes.Abstract And MethodAttributes.VtableLayoutMask)
                    Case 0
                        retvar &= "override "
                    Case MethodAttributes.VtableLayoutMask
                        retvar &= "virtual "
                    Case MethodAttributes.Abstract
                        retvar &= "abstract override "
                    Case (MethodAttributes.VtableLayoutMask Or MethodAttributes.Abstract)
                        retvar &= "abstract "
                End Select
            End If

            'Check for Hiding now
            'Can't detect hiding by inherited interfaces or parent in most cases

            Try
                ' AmbiguousMatchException from GetMethod signals an overloaded name.
                miX.ReflectedType.GetMethod(miX.Name)
            Catch
                retvar &= "new "
            End Try

            GetMethodBody_Modifiers = retvar

        End Function

        ''' <summary>
        ''' Comma-separated list of parameter declarations, every parameter included.
        ''' </summary>
        Private Function GetParameters(ByVal ParamInfo() As System.Reflection.ParameterInfo) As String

            Dim retvar As String = ""
            Dim x As Integer

            For x = 0 To ParamInfo.Length - 1
                If x > 0 Then retvar &= ", "
                retvar &= GetParameters_ParameterDeclaration(ParamInfo(x))
            Next

            GetParameters = retvar

        End Function

        ''' <summary>
        ''' By-reference parameters become out when the parameter is marked out and ref otherwise,
        ''' e.g. an out Int32&amp; named result gives "out int result".
        ''' </summary>
        Private Function GetParameters_ParameterDeclaration(ByVal ParamInfo As System.Reflection.ParameterInfo) As String

            Dim retvar As String = ""
            Dim ty As System.Type = ParamInfo.ParameterType

            If ty.IsByRef Then
                If ParamInfo.IsOut Then
                    retvar &= "out "
                Else
                    retvar &= "ref "
                End If
            End If

            retvar &= GetTypeDescription(ty) & " " & ParamInfo.Name   'All the Rest is array, of with or without, and ptr

            GetParameters_ParameterDeclaration = retvar

        End Function

        ''' <summary>
        ''' Maps a type to C# text: marks stripped, common CLR names turned into keywords, others
        ''' written with their full name, and "[]" appended for arrays, e.g. Int32[] gives "int[]"
        ''' and Boolean gives "bool".
        ''' </summary>
        Private Function GetTypeDescription(ByVal ty As System.Type, Optional ByVal PostfixArrayMarks As Boolean = False) As String

            Dim s As String = ""
            Dim h As Boolean = False

            s = ty.Name

            If s.EndsWith("[]") Then
                s = s.Substring(0, s.Length - 2)
                h = True
            End If

            If s.EndsWith("*") Then
                s = s.Substring(0, s.Length - 1)
            End If

            If s.EndsWith("&") Then
                s = s.Substring(0, s.Length - 1)

            End If

            'Deal with Base Data Types first
            Select Case s
                Case "DateTime" : s = "DateTime"
                Case "Int16" : s = "short"
                Case "Int32" : s = "int"
                Case "Int64" : s = "long"
                ' Lowercasing the CLR name gives the C# keyword for these, e.g. String to string
                ' and Void to void.
                Case "Void", "String", "Byte", "Char", "Decimal", "Double", "Object" : s = LCase(s)
                Case "Boolean" : s = "bool"
                Case "Single" : s = "float"
                Case Else
                    ' Unlisted types, including SByte and the unsigned types, use their full name,
                    ' e.g. System.UInt32.
                    s = ty.FullName
                    If s.EndsWith("&") Then s = s.Substring(0, s.Length - 1)
                    If s.EndsWith("[]") Then
                        s = s.Substring(0, s.Length - 2)
                        h = True
                    End If
                    If s.EndsWith("*") Then s = s.Substring(0, s.Length - 1)
            End Select

            If h Then s = s & "[]"
            GetTypeDescription = s

        End Function

    End Class

    ''' <summary>
    ''' Name and full type name of one parameter, as filled in by GetParamData.
    ''' </summary>
    Private Structure ParamData
        Public ParamName As String
        Public ParamType As String
    End Structure

End Class
