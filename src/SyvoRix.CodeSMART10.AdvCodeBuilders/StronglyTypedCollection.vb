' Dialog that builds the source of a strongly typed collection class, in Visual Basic or C#, and
' either appends it to the active document or writes it to a new file in the same project folder.
' Init is meant to run before the form is shown, since the Load handler builds its position store
' from fields that Init sets; Init also rejects unsuitable insertion points, picks the target line
' and loads the user's saved choices into the controls. While the form is open, the text and
' check-box handlers keep the collection name in step with the item name and enable Insert only
' for a usable, writable document with acceptable names. On Insert the form closes, which saves
' the settings, and then the nested CGenerateVBCode or CGenerateCSCode class turns the control
' values into one string inside a single undo context. The remaining handlers show delayed hints
' for the control under the mouse and restore and save the window position.
#Region "Namespaces"
Imports VSLangProj
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports DraraRen
Imports AxCsNamingStandardsNet10

Imports System.Timers

Imports SyvoRix.CodeSMART10
Imports SyvoRix.CodeSMART10.Globals

#End Region

Partial Friend Class StronglyTypedCollection
    Inherits Form

    ''' <summary>
    ''' Only builds the designer controls; the form has no working state until Init has stored the
    ''' environment objects and filled the controls from the saved settings.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Constants"
    ''' <summary>
    ''' Settings key under which every choice of this dialog is read in Init and written back in
    ''' SaveUserSettings, one named value per control.
    ''' </summary>
    Const S_REG_KEY As String = "AdvancedCodeBuilders\CollectionClass"
    Const S_ASK_PARENT As String = "You cannot insert a collection class into a method." & vbCrLf & "Do you want to insert it at the end of the method's parent?"
    ''' <summary>
    ''' Suffix added to the item name to propose a collection name, so 'Order' gives
    ''' 'OrderCollection'; it is also the ten-character tail that txtCollectionName_Enter looks for
    ''' when deciding how much of the name to select.
    ''' </summary>
    Const S_SUFFIX As String = "Collection"
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Prepares the dialog for one insertion and returns False when the insertion cannot go ahead.
    ''' The stages run in order: store the environment objects, check the insertion point and the
    ''' type around it, find the project and its language, get the text document and decide the
    ''' target line, then load the saved settings into the controls. Every False return happens
    ''' before any control is filled, so a False result means the dialog is still empty.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE2, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, ByVal oDBServer As Globals.DbServer, ByVal oWorkspace As DAO.Workspace, ByVal StdNamesObject As AxCsNamingStandardsNet10.CNameBuilder, ByVal iTimes As Integer) As Boolean

        Dim oCodeClass As CodeClass = Nothing
        Dim oCodeNamespace As CodeNamespace = Nothing
        ' Helper objects used only inside this method, for the document language check, the
        ' writability check and the code-element lookup.
        Dim oCDTESupport As New CDTESupport
        Dim oCSuppGlobal As New CSuppGlobal
        Dim oCodeType As EnvDTE.CodeType = Nothing

        ' These fields outlive Init: cmdInsert_Click, btnStandards_Click, SaveUserSettings,
        ' OnClosing and the Load handler all read them later, so they must be set before the form
        ' is shown.
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace
        m_oStdNames = StdNamesObject

        ' The insertion-point check runs first, against the active document; when it fails, Init
        ' stops at once and none of the later stages run.
        If Not (Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_tdX, oCodeType, m_CodeNamespace, True, False, True)) Then
            Return False
        End If

        ' A type found at the insertion point decides where the namespace comes from at insert
        ' time. Enums and structs cannot contain the generated class, so they end Init with a
        ' warning; classes and every other kind are stored in m_CodeType, which cmdInsert_Click
        ' uses for its namespace lookup when no namespace was found.
        If oCodeType IsNot Nothing Then
            Select Case oCodeType.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                    Const sMsg As String = "Cannot insert the requested code here. Not a valid insertion location."
                    MsgBox(sMsg, MsgBoxStyle.Exclamation, "CodeSMART")
                    Return False
                Case Else
                    m_CodeType = oCodeType
            End Select
        End If

        Dim prjProject As Project
        Dim ssobjSelProjCol As Array

        ' The target project is the first project selected in Solution Explorer, or else the first
        ' project of the solution; DTE collections are 1-based, hence Item(1). Any exception here,
        ' such as asking for a project in a solution that has none, ends Init with False.
        Try
            ssobjSelProjCol = m_dteMain.ActiveSolutionProjects
            If ssobjSelProjCol.Length > 0 Then
                prjProject = ssobjSelProjCol.GetValue(0)
            Else
                prjProject = m_dteMain.Solution.Projects.Item(1)
            End If
        Catch exc As Exception
            prjProject = Nothing
            Return False
        End Try
        ' Projects whose language the utility rejects end Init before the document is examined, so
        ' no controls are filled for them.
        If (Not (Utils.IsProjLangOK(prjProject, False))) Then
            Return False
        End If
        Dim oActiveLanguage As String = prjProject.CodeModel.Language

        ' m_eLanguageType is read only when the settings are saved, to decide whether the modifier
        ' index is stored under the VB key or the C# key.
        m_eLanguageType = Utils.GetActiveDocumentLanguageType(m_dteMain, ELanguageType.eltBoth)

        ' The active document's text object is fetched here; if the document has no text view,
        ' m_tdX becomes Nothing and the block below is skipped, so the document counts as unusable
        ' and Insert stays disabled.
        Try
            m_tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
        Catch exc As Exception
            m_tdX = Nothing
        End Try

        m_bDocumentOK = False
        m_bReadOnly = False
        m_line = 1

        If m_tdX IsNot Nothing Then
            ' The language check comes before the writability test; a document that fails it
            ' leaves both flags at their defaults and m_line at 1.
            m_bDocumentOK = oCDTESupport.IsDocLangOK(m_tdX.Parent, EDocLanguage.dlCsharp, True)
            If m_bDocumentOK Then
                ' m_bReadOnly is the inverse of whether the single document can be modified; a
                ' read-only document keeps m_line at 1 and keeps Insert disabled for the whole
                ' life of the form.
                m_bReadOnly = Not (oCSuppGlobal.CanModifySingleDocument(m_tdX.Parent, False))
                If Not m_bReadOnly Then
                    Dim oCodeElement As EnvDTE.CodeElement
                    Try
                        ' The element returned by CEFP decides the target line below; any
                        ' exception is treated as no element, which falls back to the caret's
                        ' line.
                        oCodeElement = oCSuppGlobal.CEFP(m_dteMain.ActiveDocument, Nothing, CType(120, CEFP_MaxDepth))
                    Catch exc As Exception
                        oCodeElement = Nothing
                    End Try
                    If oCodeElement IsNot Nothing Then
                        ' Reading Kind can throw; the exception is swallowed and both references
                        ' stay Nothing, which sends the insertion to the last line of the
                        ' document.
                        Try
                            Select Case oCodeElement.Kind
                                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
                                    oCodeClass = oCodeElement
                                Case vsCMElement.vsCMElementNamespace
                                    oCodeNamespace = oCodeElement
                                Case Else
                                    oCodeClass = Nothing
                                    oCodeNamespace = Nothing
                            End Select
                        Catch exc As Exception
                            'Eating the exception
                        End Try
                        If oCodeClass IsNot Nothing Then
                            m_line = oCodeClass.EndPoint.Line - 1
                        ElseIf oCodeNamespace IsNot Nothing Then
                            m_line = oCodeNamespace.EndPoint.Line - 1
                        Else
                            ' An element of another kind, or one whose Kind could not be read,
                            ' sends the code after the last line of the document.
                            m_line = m_tdX.EndPoint.Line
                        End If
                    Else
                        ' With no element at all, the caret's current line is the target.
                        m_line = m_tdX.Selection.ActivePoint.Line
                    End If
                End If
            End If
        End If

        ' Restores the check boxes from the user's saved settings. Values never saved fall back to
        ' the defaults given here: nested enumerator, XML comments and region wrapping start
        ' checked, every other option starts unchecked. Each stored value goes through CBool, so
        ' any non-zero number reads as checked and zero as unchecked.
        With m_oAppSettings_HKCU
            chkNestedEnumerator.Checked = CBool(.GetSetting(S_REG_KEY, "NestedEnumerator", 1))
            chkImplementValidations.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementValidation", 0))
            chkOnSet.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnSet", 0))
            chkOnInsert.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnInsert", 0))
            chkOnRemove.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnRemove", 0))
            chkOnClear.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnClear", 0))
            chkOnValidate.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnValidate", 0))
            chkOnGet.Checked = CBool(.GetSetting(S_REG_KEY, "ImplementOnGet", 0))
            chkSerializable.Checked = CBool(.GetSetting(S_REG_KEY, "Serializable", 0))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateComments", 1))
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkNewFile.Checked = CBool(.GetSetting(S_REG_KEY, "CodeInNewFile", 0))
        End With

        ' Seeds a default item name; the direct handler call derives 'MyItemCollection' and sets
        ' the Insert button's state at once, from the document flags computed above.
        txtBaseName.Text = "MyItem"
        txtBaseName_TextChanged(Nothing, New EventArgs)

        ' The modifier list is filled in the same order for both languages (public, friend or
        ' internal, protected, protected friend or protected internal, private), so one saved
        ' index means the same access level in either; each language still keeps its own saved
        ' index. The language comes from the active document's file code model, and a language
        ' other than VB or C# leaves the list empty.
        With cmbModifiers.Items
            .Clear()
            Select Case m_dteMain.ActiveDocument.ProjectItem.FileCodeModel.Language
                Case CodeModelLanguageConstants.vsCMLanguageVB
                    .Add("Public")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Protected Friend")
                    .Add("Private")
                    ' The saved VB index is applied as stored; it is written back by
                    ' SaveUserSettings under the same VBModifier name.
                    cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 0)
                    ' The check-box caption is adjusted to show the region keywords of the target
                    ' language.
                    chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
                Case CodeModelLanguageConstants.vsCMLanguageCSharp
                    .Add("public")
                    .Add("internal")
                    .Add("protected")
                    .Add("protected internal")
                    .Add("private")
                    cmbModifiers.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 0)
                    chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
            End Select
        End With

        ' Index 0 selects CollectionBase and index 1 DictionaryBase. That index later picks List
        ' or Dictionary as the storage property used by the generated code, and decides whether
        ' the OnGet option can be enabled at all.
        With cmbBaseClass.Items
            .Clear()
            .Add("System.Collections.CollectionBase")
            .Add("System.Collections.DictionaryBase ")
            cmbBaseClass.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "BaseClass", 0)
        End With

        ' Applies the enable rules for the validation options now that both the validation box and
        ' the base class hold their restored values.
        CheckValidations()
        Return True
    End Function
#End Region

#Region " Private methods "
    ''' <summary>
    ''' Keeps the collection name equal to item name plus 'Collection' until the user types a
    ''' different collection name. Setting txtCollectionName.Text here raises its own TextChanged,
    ''' which finds the two names still matching and leaves m_bCollectionNameEdited False; both
    ''' handlers then validate the entries.
    ''' </summary>
    Private Sub txtBaseName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBaseName.TextChanged
        On Error Resume Next

        If Not m_bCollectionNameEdited Then
            txtCollectionName.Text = txtBaseName.Text & S_SUFFIX
        End If
        ValidateEntries()
    End Sub

    ''' <summary>
    ''' Marks the collection name as edited whenever it differs from the proposed name, so later
    ''' item-name changes stop overwriting it. Typing the proposed name back, for example
    ''' 'OrderCollection' while the item is 'Order', clears the mark and resumes the automatic
    ''' naming.
    ''' </summary>
    Private Sub txtCollectionName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCollectionName.TextChanged
        On Error Resume Next

        If txtCollectionName.Text <> txtBaseName.Text & S_SUFFIX Then
            m_bCollectionNameEdited = True
        Else
            m_bCollectionNameEdited = False
        End If
        ValidateEntries()
    End Sub

    Private Function GetPlural(ByVal sInput As String) As String
        If sInput.Length = 0 Then
            Return sInput
        End If

        Select Case sInput.Substring(sInput.Length - 1, 1)
            Case "s"
                Return sInput & "es"
            Case "y"
                Return sInput.Substring(0, sInput.Length - 1) & "ies"
            Case Else
                Return sInput & "s"
        End Select
    End Function

    ''' <summary>
    ''' Turning validations on or off only enables or disables the individual override check boxes;
    ''' their Checked values are kept either way and are saved as they are.
    ''' </summary>
    Private Sub chkImplementValidations_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkImplementValidations.CheckedChanged
        CheckValidations()
    End Sub

    ''' <summary>
    ''' Checks both names and returns whether they are acceptable: neither may be blank after
    ''' trimming, and they may not be equal once trimmed and lower-cased, so item 'Item' with
    ''' collection 'item ' fails. The same result, combined with the document flags, sets the Insert
    ''' button, and the validation check boxes are re-evaluated on every call.
    ''' </summary>
    Private Function ValidateEntries() As Boolean

        Dim bOK As Boolean = True

        If txtBaseName.Text.Trim.Length = 0 Then bOK = False
        If txtCollectionName.Text.Trim.Length = 0 Then bOK = False
        If txtBaseName.Text.Trim.ToLower.Equals(txtCollectionName.Text.Trim.ToLower) Then bOK = False

        If Not bOK Then
            m_sCode = ""
        End If

        ' m_bDocumentOK and m_bReadOnly are fixed in Init, so an unusable or read-only document
        ' keeps Insert disabled whatever is typed.
        cmdInsert.Enabled = bOK And m_bDocumentOK And Not m_bReadOnly

        CheckValidations()

        Return bOK

    End Function

    ''' <summary>
    ''' Generates the collection code and puts it either into the active document at m_line or into
    ''' a new file beside it. Each name is first judged by ControlTextIsValid, item name before
    ''' collection name, and only the first failing box gets focus; an exception from either check
    ''' ends the method silently.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Click

        Try
            If Not (Globals_Local.ControlTextIsValid(txtBaseName.Text, True)) Then
                txtBaseName.Focus()
                Return
            End If
        Catch
            Return
        End Try
        Try
            If Not (Globals_Local.ControlTextIsValid(txtCollectionName.Text, True)) Then
                txtCollectionName.Focus()
                Return
            End If
        Catch
            Return
        End Try


        Dim edpX As EditPoint
        Dim oUndoContext As CUndoContext = Nothing

        Dim sExtension As String = ""

        Dim sInsert As String = ""

        If m_bAskForParent Then
            If MsgBox(S_ASK_PARENT, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "CodeSMART") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' Closing runs OnClosing, which saves the user's choices and the window position, before
        ' any code is generated; the lines below still read the control values to build the code.
        Me.Close()

        ' All edits happen inside one named undo context, so the inserted text can be undone as a
        ' single step; Finally closes the context only when it is still open.
        Try
            oUndoContext = New CUndoContext
            oUndoContext.Init(m_dteMain)
            oUndoContext.OpenContext("Insert strongly typed collection class", True)

            ' The names are validated once more; if they fail, the method leaves, and Finally
            ' still closes the undo context.
            If Not ValidateEntries() Then Exit Sub

            ' The namespace is taken from the one found at the insertion point, otherwise from the
            ' namespace of the enclosing type. Any failure, such as having neither, yields an
            ' empty name, and an empty name makes a new file come out without a namespace block.
            Dim sNamespaceFullName As String = ""
            Try
                If m_CodeNamespace IsNot Nothing Then
                    sNamespaceFullName = m_CodeNamespace.FullName
                Else
                    sNamespaceFullName = m_CodeType.Namespace.FullName
                End If
            Catch excNamespace As Exception
                sNamespaceFullName = ""
            End Try

            ' The file's code model language picks the generator. Both generators get the same
            ' arguments; the IIf argument passes List for the CollectionBase choice or Dictionary
            ' for DictionaryBase, naming the protected base-class property through which the
            ' generated members reach the stored items.
            Select Case m_tdX.Parent.ProjectItem.FileCodeModel.Language

                Case CodeModelLanguageConstants.vsCMLanguageVB
                    sInsert = New CGenerateVBCode(m_oStdNames, txtBaseName.Text, txtCollectionName.Text, cmbModifiers.Text, _
                                                  cmbBaseClass.Text, chkNestedEnumerator.Checked, chkImplementValidations.Checked, _
                                                  chkOnSet.Checked, chkOnInsert.Checked, chkOnClear.Checked, chkOnRemove.Checked, chkOnValidate.Checked, _
                                                  chkOnGet.Checked, chkGenerateComments.Checked, chkEncloseTheInsertedTextInARegion.Checked, _
                                                  chkSerializable.Checked, IIf(cmbBaseClass.SelectedIndex = 0, "List", "Dictionary").ToString(), _
                                                  chkNewFile.Checked, sNamespaceFullName).GetCode

                    ' The extension is used only to name the new file in new-file mode.
                    sExtension = ".vb"

                Case CodeModelLanguageConstants.vsCMLanguageCSharp

                    sInsert = New CGenerateCSCode(m_oStdNames, txtBaseName.Text, txtCollectionName.Text, cmbModifiers.Text, _
                                                  cmbBaseClass.Text, chkNestedEnumerator.Checked, chkImplementValidations.Checked, _
                                                  chkOnSet.Checked, chkOnInsert.Checked, chkOnClear.Checked, chkOnRemove.Checked, chkOnValidate.Checked, _
                                                  chkOnGet.Checked, chkGenerateComments.Checked, chkEncloseTheInsertedTextInARegion.Checked, _
                                                  chkSerializable.Checked, IIf(cmbBaseClass.SelectedIndex = 0, "List", "Dictionary").ToString(), _
                                                  chkNewFile.Checked, sNamespaceFullName).GetCode

                    sExtension = ".cs"

            End Select

            ' In-place insertion: the text is appended after the existing content of line m_line.
            ' Because the generated text starts with a line break, the class begins on a new line
            ' below the target line.
            If Not chkNewFile.Checked Then

                ' The edit point starts from the document's end and is moved to column 1 of the
                ' target line; edpY is a second point at that same place.
                edpX = m_tdX.EndPoint.CreateEditPoint

                edpX.MoveToLineAndOffset(m_line, 1)
                Dim edpY As EditPoint = edpX.CreateEditPoint
                ' Moving edpX to the end of the line makes the insert append after the line's
                ' content instead of splitting it.
                edpX.EndOfLine()

                ' After Insert, edpX sits at the end of the inserted text, which gives SmartFormat
                ' its end point.
                edpX.Insert(sInsert)

                ' edpY is set back to column 1 of m_line, so the formatted range covers the target
                ' line and everything inserted after it.
                edpY.MoveToLineAndOffset(m_line, 1)
                edpY.SmartFormat(edpX)

                ' Puts the caret on the target line and scrolls it into view so the user sees
                ' where the class went.
                With m_tdX.Selection
                    .MoveToLineAndOffset(m_line, 1)
                    .ActivePoint.TryToShow()
                End With

            Else
                ' New-file mode: the file is named after the collection and placed in the folder
                ' of the active file, so item 'Order' in a C# project gives OrderCollection.cs
                ' next to the current file.
                Dim fiDoc As New IO.FileInfo(m_tdX.Parent.ProjectItem.FileNames(1))
                Dim sNewfileName As String = txtCollectionName.Text & sExtension
                ' The full path is the folder and the file name joined with a backslash.
                Dim sNewFilePathName As String = fiDoc.DirectoryName & "\" & sNewfileName

                ' An existing file of that name is never overwritten; a warning is shown, nothing
                ' is written, and the project is left unchanged.
                If IO.File.Exists(sNewFilePathName) Then
                    Dim sMsg As String = "There is already a '" & sNewfileName & "' file on disk." & Environment.NewLine & "(" & sNewFilePathName & ")"
                    MsgBox(sMsg, MsgBoxStyle.Exclamation, "CodeSMART")
                    Exit Sub
                Else
                    ' The writer is closed in Finally so the file handle is released even when
                    ' writing fails; the exception then reaches the outer Catch.
                    Dim swWrite As IO.TextWriter = Nothing
                    Try
                        swWrite = New IO.StreamWriter(sNewFilePathName)
                        swWrite.Write(sInsert)
                    Finally
                        If swWrite IsNot Nothing Then
                            swWrite.Close()
                        End If
                    End Try

                    ' The new file joins the same project item collection as the active document,
                    ' so it appears beside it in the project.
                    Dim pitNew As ProjectItem = m_tdX.Parent.ProjectItem.Collection.AddFromFile(sNewFilePathName)
                    Dim wndNew As Window
                    ' The new item is opened in code view before its Document is read on the next
                    ' lines.
                    wndNew = pitNew.Open(EnvDTE.Constants.vsViewKindCode)
                    Dim tdNewCode As TextDocument = CType(pitNew.Document.Object("TextDocument"), TextDocument)
                    ' Formats the whole new file, from its start point to its end point, since it
                    ' was written as raw text.
                    tdNewCode.StartPoint.CreateEditPoint.SmartFormat(tdNewCode.EndPoint)

                    ' and make sure the window stays in foreground!
                    wndNew.Activate()

                    ' Returning inside the Try still runs Finally, which closes the undo context.
                    Return
                End If

            End If

        Catch exc As Exception
            ' Any failure during generation or editing is shown in a message box rather than
            ' passed to the caller.
            Utils.ExceptionMessage("Exception while inserting the collection class.", exc)
        Finally
            If oUndoContext IsNot Nothing Then
                If oUndoContext.IsOpen Then
                    oUndoContext.CloseContext()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens the help topic for this dialog; failures while showing the topic are reported in a
    ''' message box, while InitHtmlHelp runs before the Try.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        Dim oCSuppGlobal As New CSuppGlobal
        oCSuppGlobal.InitHtmlHelp()
        Try
            oCSuppGlobal.htmlhelp.ShowTopic("htm/AdvCodeBuilders_CollectionClass.htm")
        Catch exc As Exception
            Utils.ExceptionMessage("Exception while looking for help.", exc)
        End Try
    End Sub

    ''' <summary>
    ''' Closing through this button also runs OnClosing, so the current choices are saved even
    ''' though nothing is inserted.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes every choice back under S_REG_KEY using the names Init reads: check boxes as 1 or 0,
    ''' combo boxes as their selected index. The modifier index goes to the VB or C# key according
    ''' to m_eLanguageType, and any other language saves no modifier. On Error Resume Next lets the
    ''' remaining values be written when one write fails.
    ''' </summary>
    Private Sub SaveUserSettings()
        On Error Resume Next
        With m_oAppSettings_HKCU
            Select Case m_eLanguageType
                Case ELanguageType.eltVBasic
                    .SaveSetting(S_REG_KEY, "VBModifier", cmbModifiers.SelectedIndex)
                Case ELanguageType.eltCSharp
                    .SaveSetting(S_REG_KEY, "CSModifier", cmbModifiers.SelectedIndex)
            End Select
            .SaveSetting(S_REG_KEY, "NestedEnumerator", IIf(chkNestedEnumerator.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementValidation", IIf(chkImplementValidations.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnSet", IIf(chkOnSet.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnInsert", IIf(chkOnInsert.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnRemove", IIf(chkOnRemove.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnClear", IIf(chkOnClear.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnValidate", IIf(chkOnValidate.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ImplementOnGet", IIf(chkOnGet.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "Serializable", IIf(chkSerializable.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "GenerateComments", IIf(chkGenerateComments.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "BaseClass", cmbBaseClass.SelectedIndex)
            .SaveSetting(S_REG_KEY, "CodeInNewFile", IIf(chkNewFile.Checked, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' Enables the override options only when validations are requested. OnGet also needs the
    ''' dictionary base at index 1, because both generators emit OnGet only for DictionaryBase
    ''' collections.
    ''' </summary>
    Private Sub CheckValidations()
        On Error Resume Next
        chkOnSet.Enabled = chkImplementValidations.Checked
        chkOnInsert.Enabled = chkImplementValidations.Checked
        chkOnRemove.Enabled = chkImplementValidations.Checked
        chkOnClear.Enabled = chkImplementValidations.Checked
        chkOnValidate.Enabled = chkImplementValidations.Checked
        chkOnGet.Enabled = chkImplementValidations.Checked And cmbBaseClass.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Shows the hint at once and preselects the editable part of the name: with 'OrderCollection'
    ''' only 'Order' is selected, so typing replaces the item part and keeps the suffix. A name not
    ''' ending in the suffix is selected whole, and a name shorter than the suffix is too, which
    ''' also keeps Substring from being called with a negative start.
    ''' </summary>
    Private Sub txtCollectionName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtCollectionName.Enter
        lblHint.Text = sHinttxtCollectionName

        With txtCollectionName
            If .Text.Length > 0 Then
                If .Text.Length < S_SUFFIX.Length Then
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length
                ElseIf .Text.Substring(.Text.Length - S_SUFFIX.Length, S_SUFFIX.Length).Equals(S_SUFFIX) Then
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length - S_SUFFIX.Length
                Else
                    .SelectionStart = 0
                    .SelectionLength = .Text.Length
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Shows the hint at once and selects the whole item name, so typing replaces it.
    ''' </summary>
    Private Sub txtBaseName_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtBaseName.Enter
        lblHint.Text = sHinttxtBaseName

        With txtBaseName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With

    End Sub

#End Region

#Region "Variables"
    ''' <summary>
    ''' Environment objects stored by Init and handed on unchanged to the naming standards manager
    ''' in btnStandards_Click.
    ''' </summary>
    Private m_dteMain As DTE2
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDBServer As Globals.DbServer
    Private m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Created in the Load handler and used by OnClosing to save the window position; set to
    ''' Nothing after saving.
    ''' </summary>
    Private m_oFormRestore As Globals.FormRestore

    ''' <summary>
    ''' True once the collection name differs from item name plus suffix; stops
    ''' txtBaseName_TextChanged from overwriting the user's name.
    ''' </summary>
    Private m_bCollectionNameEdited As Boolean
    Private m_bAskForParent As Boolean
    ''' <summary>
    ''' Fixed by Init: whether the document is usable and whether it is read-only; both feed the
    ''' Insert button's enabled state.
    ''' </summary>
    Private m_bDocumentOK As Boolean
    Private m_bReadOnly As Boolean
    ''' <summary>
    ''' 1-based line after whose content the generated code is appended; set by Init and read only
    ''' by the in-place insert.
    ''' </summary>
    Private m_line As Integer
    ''' <summary>
    ''' Text document of the active window, or Nothing when it has no text view.
    ''' </summary>
    Private m_tdX As TextDocument
    ''' <summary>
    ''' Language read in Init and used only to pick the settings name for the modifier index.
    ''' </summary>
    Private m_eLanguageType As Globals.ELanguageType

    Private m_sCode As String = ""
    ''' <summary>
    ''' Naming-standard object passed to the generators; they fall back to fixed names when it is
    ''' Nothing.
    ''' </summary>
    Private m_oStdNames As CNameBuilder
    ''' <summary>
    ''' Type and namespace found at the insertion point; cmdInsert_Click prefers the namespace and
    ''' falls back to the type's namespace.
    ''' </summary>
    Private m_CodeType As CodeType
    Private m_CodeNamespace As CodeNamespace
    Private m_iTimes As Integer
#End Region

#Region " Generation classes "

    ''' <summary>
    ''' Builds the Visual Basic source of the collection class as one string. The constructor only
    ''' stores the options; GetCode then joins the pieces produced by the private builder methods,
    ''' each of which adds an XML comment first when requested and chooses list or dictionary
    ''' members from m_bCollectionBased. Parameter and variable names come from the naming-standard
    ''' object when it returns a non-blank name, otherwise from fixed base names such as Value,
    ''' Index or Key.
    ''' </summary>
    Private Class CGenerateVBCode

        Private m_oStdNames As CNameBuilder
        Private m_BaseName As String = ""
        Private m_CollectionName As String = ""
        Private m_CollectionModifier As String = ""
        Private m_InheritsBase As String = "System.Collections.CollectionBase"
        Private m_GenerateEnumAsNested As Boolean = True
        Private m_AddValidation As Boolean = False
        Private m_OnSet As Boolean = False
        Private m_OnInsert As Boolean = False
        Private m_OnRemove As Boolean = False
        Private m_OnClear As Boolean = False
        Private m_OnValidate As Boolean = False
        Private m_OnGet As Boolean = False
        Private m_GenerateXMLComments As Boolean = True
        Private m_EncloseInRegion As Boolean = True
        Private m_Serializable As Boolean = True
        ''' <summary>
        ''' Name of the protected base-class property that holds the items, List or Dictionary as
        ''' passed by cmdInsert_Click; it is written verbatim into every generated member that
        ''' touches storage.
        ''' </summary>
        Private m_ListName As String = ""
        Private m_EnumeratorClassName As String = ""
        Private m_CodeInNewFile As Boolean = False
        Private m_NamespaceName As String = ""
        ''' <summary>
        ''' True for the list form, False for the dictionary form; chooses index-based or key-based
        ''' members in every builder method.
        ''' </summary>
        Private m_bCollectionBased As Boolean = True

        ''' <summary>
        ''' Copies the options and derives two values: the enumerator class name is the item name
        ''' plus 'Enumerator', for example 'OrderEnumerator', and the collection is list-based only
        ''' when the base text equals 'System.Collections.CollectionBase' exactly, so any other text
        ''' produces the dictionary form.
        ''' </summary>
        Public Sub New(ByVal StdNamesObject As CNameBuilder, ByVal BaseName As String, ByVal CollectionName As String, _
                       ByVal CollectionModifier As String, ByVal InheritsBase As String, ByVal GenerateEnumAsNested As Boolean, _
                       ByVal AddValidation As Boolean, ByVal OnSet As Boolean, ByVal OnInsert As Boolean, ByVal OnClear As Boolean, _
                       ByVal OnRemove As Boolean, ByVal OnValidate As Boolean, ByVal OnGet As Boolean, _
                       ByVal GenerateXMLComments As Boolean, ByVal EncloseInRegion As Boolean, ByVal Serializable As Boolean, _
                       ByVal ListName As String, ByVal CodeInNewFile As Boolean, ByVal NamespaceName As String)

            m_oStdNames = StdNamesObject
            m_BaseName = BaseName
            m_CollectionName = CollectionName
            m_CollectionModifier = CollectionModifier
            m_InheritsBase = InheritsBase
            m_GenerateEnumAsNested = GenerateEnumAsNested
            m_AddValidation = AddValidation
            m_OnSet = OnSet
            m_OnInsert = OnInsert
            m_OnClear = OnClear
            m_OnRemove = OnRemove
            m_OnValidate = OnValidate
            m_OnGet = OnGet
            m_GenerateXMLComments = GenerateXMLComments
            m_EncloseInRegion = EncloseInRegion
            m_Serializable = Serializable
            m_ListName = ListName
            m_CodeInNewFile = CodeInNewFile
            m_NamespaceName = NamespaceName

            m_EnumeratorClassName = m_BaseName & "Enumerator"

            m_bCollectionBased = m_InheritsBase = "System.Collections.CollectionBase"

        End Sub

        ''' <summary>
        ''' Joins the class in a fixed order: constructors and AddRange overloads, indexer, Keys and
        ''' Values properties, regular methods, override stubs, GetEnumerator, then the enumerator
        ''' class either before End Class when nested or after it at file level. The result then
        ''' optionally gets a region around it and, in new-file mode, an Imports header and a
        ''' Namespace block.
        ''' </summary>
        Public Function GetCode() As String
            ' Starting with a line break lets the in-place insert append the text after the
            ' content of the target line without joining the two.
            Dim sResult As String = Environment.NewLine

            If m_GenerateXMLComments Then
                sResult &= GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")
            End If

            If m_Serializable Then
                ' The attribute is written with a line continuation so it attaches to the class
                ' declaration on the next line.
                sResult &= "<Serializable()> _" & Environment.NewLine
            End If
            ' ImplementedProperties has no separator after it because it either returns nothing or
            ' already ends with a blank line.
            sResult &= m_CollectionModifier & " Class " & m_CollectionName & _
                       Environment.NewLine & _
                       "Inherits " & m_InheritsBase & _
                       Environment.NewLine & Environment.NewLine & _
                       StdConstructor_Simple() & Environment.NewLine & _
                       StdConstructor_Collection() & Environment.NewLine & _
                       AddRange_Collection() & Environment.NewLine & _
                       StdConstructor_Array() & Environment.NewLine & _
                       AddRange_Array() & Environment.NewLine & _
                       ParameterfullProperty() & Environment.NewLine & _
                       ImplementedProperties() & _
                       RegularMethods() & Environment.NewLine & _
                       OverridenMethods() & Environment.NewLine & _
                       EnumeratorMethod() & Environment.NewLine & _
            IIf(m_GenerateEnumAsNested, _
                 EnumeratorClass() & Environment.NewLine & _
                 "End Class" & Environment.NewLine, _
                 "End Class" & Environment.NewLine & Environment.NewLine & _
                 EnumeratorClass() & Environment.NewLine).ToString

            If m_EncloseInRegion Then
                ' The region wraps the class and, when not nested, the enumerator too, titled with
                ' the collection name; the Imports header and namespace added below stay outside
                ' it.
                sResult = Globals_Local.ApplyRegion(sResult, "'" & m_CollectionName & "' strongly typed collection class", ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                sResult &= Environment.NewLine
            End If

            ' Only a new file gets the header; an empty namespace name leaves the classes at file
            ' level under the Imports line.
            If m_CodeInNewFile Then
                If m_NamespaceName.Length > 0 Then
                    sResult = "Imports System" & Environment.NewLine & Environment.NewLine & _
                              "Namespace " & m_NamespaceName & Environment.NewLine & _
                              sResult & Environment.NewLine & _
                              "End Namespace"
                Else
                    sResult = "Imports System" & Environment.NewLine & Environment.NewLine & sResult
                End If
            End If


            Return sResult
        End Function

        ''' <summary>
        ''' Parameterless constructor that only calls the base constructor.
        ''' </summary>
        Private Function StdConstructor_Simple() As String

            Dim sResult As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "'.")
            End If

            sResult &= "Public Sub New()" & Environment.NewLine & _
                       "    MyBase.New()" & Environment.NewLine & _
                       "End Sub" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' Copy constructor: the generated code calls the AddRange overload that takes another
        ''' instance of the same collection class.
        ''' </summary>
        Private Function StdConstructor_Collection() As String

            Dim sResult As String = ""
            Dim sParam As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' based on an already existing instance.")
            End If

            ' The naming service is asked for an argument name with the collection class itself as
            ' the type.
            sParam = GetStdParamName("Value", m_CollectionName)

            sResult &= "Public Sub New(ByVal " & sParam & " As " & m_CollectionName & ")" & Environment.NewLine & _
                       "    MyBase.New()" & Environment.NewLine & _
                       "    Me.AddRange(" & sParam & ")" & Environment.NewLine & _
                       "End Sub" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' AddRange taking another collection of the same class. The list form walks indexes 0 to
        ''' Count-1 and calls Add on each item. The dictionary form first copies Keys and Values
        ''' into two arrays of Count elements, then adds the pairs by position; for a source with 3
        ''' entries both arrays are declared with upper bound 2 and the loop runs for 0, 1 and 2.
        ''' </summary>
        Private Function AddRange_Collection() As String
            Dim sResult As String = ""

            Dim sSParamName As String = ""
            Dim sSLocVarIndexName As String = ""
            Dim sSLocVarKeysName As String = ""
            Dim sSLocVarValuesName As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Adds the contents of another '" & m_CollectionName & "' at the end of this instance.")
            End If

            sSParamName = GetStdParamName("Value", m_CollectionName)
            ' The loop counter name is requested as an Int32 variable; the same name is used in
            ' both forms.
            sSLocVarIndexName = GetStdVariableName("Counter", "System.Int32")

            If m_bCollectionBased Then
                sResult &= "Public Overloads Sub AddRange(ByVal " & sSParamName & " As " & m_CollectionName & ")" & Environment.NewLine & _
                           "    Dim " & sSLocVarIndexName & " As Integer = 0" & Environment.NewLine & _
                           "    Do While (" & sSLocVarIndexName & " < " & sSParamName & ".Count)" & Environment.NewLine & _
                           "        Me.Add(" & sSParamName & "(" & sSLocVarIndexName & "))" & Environment.NewLine & _
                           "        " & sSLocVarIndexName & " = " & sSLocVarIndexName & " + 1" & Environment.NewLine & _
                           "    Loop" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine
            Else

                ' The dictionary form needs two more local names, one for the key array and one
                ' for the value array.
                sSLocVarKeysName = GetStdVariableName("LocalKeys", "System.Object")
                sSLocVarValuesName = GetStdVariableName("LocalValues", m_BaseName)

                sResult &= "Public Overloads Sub AddRange(ByVal " & sSParamName & " As " & m_CollectionName & ")" & Environment.NewLine & _
                           "    Dim " & sSLocVarIndexName & " As Integer = 0" & Environment.NewLine & _
                           "    Dim " & sSLocVarKeysName & "(" & sSParamName & ".Count - 1) As Object" & Environment.NewLine & _
                           "    Dim " & sSLocVarValuesName & "(" & sSParamName & ".Count - 1) As " & m_BaseName & Environment.NewLine & _
                           Environment.NewLine & _
                           "    " & sSParamName & ".Keys.CopyTo(" & sSLocVarKeysName & ", 0)" & Environment.NewLine & _
                           "    " & sSParamName & ".Values.CopyTo(" & sSLocVarValuesName & ", 0)" & Environment.NewLine & _
                           Environment.NewLine & _
                           "    Do While (" & sSLocVarIndexName & " < " & sSParamName & ".Count)" & Environment.NewLine & _
                           "        Me.Add(" & sSLocVarKeysName & "(" & sSLocVarIndexName & "), " & sSLocVarValuesName & "(" & sSLocVarIndexName & "))" & Environment.NewLine & _
                           "        " & sSLocVarIndexName & " = " & sSLocVarIndexName & " + 1" & Environment.NewLine & _
                           "    Loop" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine

            End If
            Return sResult
        End Function

        ''' <summary>
        ''' Array constructor: list collections take one item array; dictionary collections take a
        ''' key array and a value array and pass both on to the two-array AddRange.
        ''' </summary>
        Private Function StdConstructor_Array() As String

            Dim sResult As String = ""
            Dim sParam As String = ""
            Dim sParamKeys As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' with an array of '" & m_BaseName & "' objects.")
            End If

            sParam = GetStdParamName("Value", m_BaseName)

            If m_bCollectionBased Then
                sResult &= "Public Sub New(ByVal " & sParam & "() As " & m_BaseName & ")" & Environment.NewLine & _
                           "    MyBase.New()" & Environment.NewLine & _
                           "    Me.AddRange(" & sParam & ")" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine
            Else
                ' The key array is typed Object, since dictionary keys of the generated class are
                ' untyped.
                sParamKeys = GetStdParamName("Keys", "System.Object")
                sResult &= "Public Sub New(ByVal " & sParamKeys & "() As Object, " & sParam & "() As " & m_BaseName & ")" & Environment.NewLine & _
                           "    MyBase.New()" & Environment.NewLine & _
                           "    Me.AddRange(" & sParamKeys & ", " & sParam & ")" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' AddRange over arrays. In the dictionary form the loop length comes from the value array,
        ''' so each value is paired with the key at the same position, and the key array needs at
        ''' least as many elements as the value array.
        ''' </summary>
        Private Function AddRange_Array() As String
            Dim sResult As String = ""

            Dim sParamName As String = ""
            Dim sIndexName As String = ""
            Dim sParamKeysName As String = ""
            Dim sParamValuesName As String = ""


            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Copies the elements of an array at the end of this instance of '" & m_CollectionName & "'.")
            End If

            sIndexName = GetStdVariableName("Counter", "System.Int32")

            If m_bCollectionBased Then
                sParamName = GetStdParamName("Value", m_BaseName)
                sResult &= "Public Overloads Sub AddRange(ByVal " & sParamName & "() As " & m_BaseName & ")" & Environment.NewLine & _
                           "    Dim " & sIndexName & " As Integer = 0" & Environment.NewLine & _
                           "    Do While (" & sIndexName & " < " & sParamName & ".Length)" & Environment.NewLine & _
                           "        Me.Add(" & sParamName & "(" & sIndexName & "))" & Environment.NewLine & _
                           "        " & sIndexName & " = " & sIndexName & " + 1" & Environment.NewLine & _
                           "    Loop" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine
            Else
                sParamKeysName = GetStdVariableName("Keys", "System.Object")
                sParamValuesName = GetStdVariableName("Values", m_BaseName)

                sResult &= "Public Overloads Sub AddRange(ByVal " & sParamKeysName & "() As Object, " & sParamValuesName & "() As " & m_BaseName & ")" & Environment.NewLine & _
                           "    Dim " & sIndexName & " As Integer = 0" & Environment.NewLine & _
                           "    Do While (" & sIndexName & " < " & sParamValuesName & ".Length)" & Environment.NewLine & _
                           "        Me.Add(" & sParamKeysName & "(" & sIndexName & "), " & sParamValuesName & "(" & sIndexName & "))" & Environment.NewLine & _
                           "        " & sIndexName & " = " & sIndexName & " + 1" & Environment.NewLine & _
                           "    Loop" & Environment.NewLine & _
                           "End Sub" & Environment.NewLine
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' Default Item property over the stored items: an Integer index for lists, an Object key
        ''' for dictionaries; Get casts the stored object to the item type and Set stores the value
        ''' as given.
        ''' </summary>
        Private Function ParameterfullProperty() As String

            Dim sResult As String = ""
            Dim sIndexName As String = ""
            Dim sTypeName As String = ""
            Dim sParamValueName As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Represents the '" & m_BaseName & "' item at the specified index position.")
            End If

            If m_bCollectionBased Then
                sIndexName = GetStdParamName("Index", "System.Int32")
                sTypeName = "Integer"
            Else
                sIndexName = GetStdParamName("Key", "System.Object")
                sTypeName = "Object"
            End If
            sParamValueName = GetStdParamName("Value", m_BaseName)


            sResult &= "Default Public Property Item(ByVal " & sIndexName & " As " & sTypeName & ") As " & m_BaseName & Environment.NewLine & _
                       "    Get" & Environment.NewLine & _
                       "        Return CType(" & m_ListName & "(" & sIndexName & "), " & m_BaseName & ")" & Environment.NewLine & _
                       "    End Get" & Environment.NewLine & _
                       "    Set (ByVal " & sParamValueName & " As " & m_BaseName & ")" & Environment.NewLine & _
                       "        " & m_ListName & "(" & sIndexName & ") = " & sParamValueName & Environment.NewLine & _
                       "    End Set" & Environment.NewLine & _
                       "End Property" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' Keys and Values pass-through properties, emitted only for dictionary collections; for
        ''' list collections an empty string is returned and nothing is added to the class.
        ''' </summary>
        Private Function ImplementedProperties() As String
            Dim sResult As String = ""
            Dim sKeyComment As String = ""
            Dim sValueComment As String = ""

            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sKeyComment = GetXMLComment("Returns the Keys collection of the '" & m_CollectionName & "' collection class.")
                    sValueComment = GetXMLComment("Returns the Values collection of the '" & m_CollectionName & "' collection class.")
                End If
                sResult = sKeyComment & _
                          "Public ReadOnly Property Keys() As System.Collections.ICollection" & Environment.NewLine & _
                          "    Get" & Environment.NewLine & _
                          "        Return " & m_ListName & ".Keys" & Environment.NewLine & _
                          "    End Get" & Environment.NewLine & _
                          "End Property" & Environment.NewLine & _
                          Environment.NewLine & _
                          sValueComment & _
                          "Public ReadOnly Property Values() As System.Collections.ICollection" & Environment.NewLine & _
                          "    Get" & Environment.NewLine & _
                          "        Return " & m_ListName & ".Values" & Environment.NewLine & _
                          "    End Get" & Environment.NewLine & _
                          "End Property" & Environment.NewLine & _
                          Environment.NewLine
            Else
                sResult = ""
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' Typed wrappers over the base storage. Lists get Add returning the new index, Contains,
        ''' CopyTo, IndexOf, Insert and Remove by value; dictionaries get Add with key and value,
        ''' Contains and Remove by key, and CopyTo over the values, with no IndexOf or Insert. The
        ''' pieces are returned in that order.
        ''' </summary>
        Private Function RegularMethods() As String
            Dim sSParameterName As String = ""
            Dim sSParameterName2 As String = ""
            Dim sSMethodAdd As String = ""
            Dim sSMethodContains As String = ""
            Dim sSMethodCopyTo As String = ""
            Dim sSMethodIndexOf As String = ""
            Dim sSMethodInsert As String = ""
            Dim sSMethodRemove As String = ""

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                sSParameterName = GetStdParamName("Value", m_BaseName)
                ' The list Add returns the index at which the base list stored the item.
                sSMethodAdd &= "Public Function Add(ByVal " & sSParameterName & " As " & m_BaseName & ") As Integer" & Environment.NewLine & _
                            "    Return " & m_ListName & ".Add(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Function" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                sSParameterName = GetStdParamName("Key", "System.Object")
                sSParameterName2 = GetStdParamName("Value", m_BaseName)
                ' The dictionary Add is a Sub, since adding to the base dictionary yields no
                ' index.
                sSMethodAdd &= "Public Sub Add(ByVal " & sSParameterName & " As Object, " & sSParameterName2 & " As " & m_BaseName & ")" & Environment.NewLine & _
                            "    " & m_ListName & ".Add(" & sSParameterName & ", " & sSParameterName2 & ")" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                sSParameterName = GetStdParamName("Value", m_BaseName)
                sSMethodContains &= "Public Function Contains(ByVal " & sSParameterName & " As " & m_BaseName & ") As Boolean" & Environment.NewLine & _
                            "    Return " & m_ListName & ".Contains(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Function" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                sSParameterName = GetStdParamName("Key", "System.Object")
                sSMethodContains &= "Public Function Contains(ByVal " & sSParameterName & " As Object) As Boolean" & Environment.NewLine & _
                            "    Return " & m_ListName & ".Contains(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Function" & Environment.NewLine & _
                            Environment.NewLine
            End If

            ' DictionaryBase has a public CopyTo of its own, so the dictionary version is declared
            ' Overloads; the list version is plain Public.
            Dim sReturnAccessMod As String = ""
            If m_bCollectionBased Then
                sReturnAccessMod = "Public"
            Else
                sReturnAccessMod = "Public Overloads"
            End If

            If m_GenerateXMLComments Then
                sSMethodCopyTo = GetXMLComment("Copies the '" & m_CollectionName & "' values to a one-dimensional System.Array" & Environment.NewLine & _
                                               "instance starting at the specified array index.")
            End If
            sSParameterName = GetStdParamName("Array", m_BaseName)
            sSParameterName2 = GetStdParamName("Index", "System.Int32")
            ' For dictionaries the copy goes through .Values, so only the values land in the typed
            ' array.
            sSMethodCopyTo &= sReturnAccessMod & " Sub CopyTo(ByVal " & sSParameterName & "() As " & m_BaseName & ", " & sSParameterName2 & " As Integer)" & Environment.NewLine & _
                        "    " & m_ListName & IIf(m_bCollectionBased, "", ".Values").ToString() & ".CopyTo(" & sSParameterName & ", " & sSParameterName2 & ")" & Environment.NewLine & _
                        "End Sub" & Environment.NewLine & _
                        Environment.NewLine

            If (m_bCollectionBased) Then
                If m_GenerateXMLComments Then
                    sSMethodIndexOf = GetXMLComment("Returns the index of a '" & m_BaseName & "' object in the collection.")
                End If
                sSParameterName = GetStdParamName("Value", m_BaseName)
                sSMethodIndexOf &= "Public Function IndexOf(ByVal " & sSParameterName & " As " & m_BaseName & ") As Integer" & Environment.NewLine & _
                            "    Return " & m_ListName & ".IndexOf(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Function" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If (m_bCollectionBased) Then
                If m_GenerateXMLComments Then
                    sSMethodInsert = GetXMLComment("Inserts an existing '" & m_BaseName & "' into the collection at the specified index.")
                End If
                sSParameterName = GetStdParamName("Index", "System.Int32")
                sSParameterName2 = GetStdParamName("Value", m_BaseName)
                sSMethodInsert &= "Public Sub Insert(ByVal " & sSParameterName & " As Integer, " & sSParameterName2 & " As " & m_BaseName & ")" & Environment.NewLine & _
                            "    " & m_ListName & ".Insert(" & sSParameterName & ", " & sSParameterName2 & ")" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                sSParameterName = GetStdParamName("Value", m_BaseName)
                sSMethodRemove &= "Public Sub Remove(ByVal " & sSParameterName & " As " & m_BaseName & ")" & Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                sSParameterName = GetStdParamName("Key", "System.Object")
                sSMethodRemove &= "Public Sub Remove(ByVal " & sSParameterName & " As Object)" & Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sSParameterName & ")" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine & _
                            Environment.NewLine

            End If

            Return sSMethodAdd & sSMethodContains & sSMethodCopyTo & sSMethodIndexOf & sSMethodInsert & sSMethodRemove
        End Function

        Private Function OverridenMethods() As String
            Dim sResult As String = ""
            Dim sSParamIdxKey As String = ""
            Dim sSParamOldNew As String = ""
            Dim sSParamNewVal As String = ""
            Dim sParamVal As String = ""
            Dim sSMSet As String = ""
            Dim sSMInsert As String = ""
            Dim sSMClear As String = ""
            Dim sSMRemove As String = ""
            Dim sSMValidate As String = ""
            Dim sOnGet As String = ""

            If m_AddValidation Then
                If m_OnSet Then
                    If m_GenerateXMLComments Then
                        sSMSet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                               "before setting an item in the collection.")
                    End If
                    If m_bCollectionBased Then
                        ' The index or key parameter is rebuilt for each hook, since the shared
                        ' variable is overwritten by every stub that uses it.
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey &= " As Integer"
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey &= " As Object"
                    End If
                    sSParamOldNew = GetStdParamName("OldValue", "System.Object")
                    sSParamNewVal = GetStdParamName("NewValue", "System.Object")
                    sSMSet &= "Protected Overrides Sub OnSet(ByVal " & sSParamIdxKey & ", ByVal " & sSParamOldNew & " As Object, ByVal " & sSParamNewVal & " As Object)" & Environment.NewLine & _
                                "    ' TODO : Add code here to handle an existing value within" & Environment.NewLine & _
                                "    ' the collection be replaced with a new value." & Environment.NewLine & _
                                "End Sub" & Environment.NewLine & _
                                Environment.NewLine
                End If
                If m_OnInsert Then
                    If m_GenerateXMLComments Then
                        sSMInsert = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                  "before inserting an item in the collection.")
                    End If
                    If m_bCollectionBased Then
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey &= " As Integer"
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey &= " As Object"
                    End If
                    sParamVal = GetStdParamName("Value", "System.Object")
                    sSMInsert &= "Protected Overrides Sub OnInsert(ByVal " & sSParamIdxKey & ", ByVal " & sParamVal & " As Object)" & Environment.NewLine & _
                                 "    ' TODO : Add code here to handle inserting a new item into the collection." & Environment.NewLine & _
                                 "End Sub" & Environment.NewLine & _
                                 Environment.NewLine
                End If
                If m_OnClear Then
                    If m_GenerateXMLComments Then
                        sSMClear = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                 "before clearing the collection's contents.")
                    End If
                    sSMClear &= "Protected Overrides Sub OnClear()" & Environment.NewLine & _
                                "    ' TODO : Add code here to handle clearing the collection contents." & Environment.NewLine & _
                                "End Sub" & Environment.NewLine & _
                                Environment.NewLine
                End If
                If m_OnRemove Then
                    If m_GenerateXMLComments Then
                        sSMRemove = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                  "before removing an item from the collection.")
                    End If
                    If m_bCollectionBased Then
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey &= " As Integer"
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey &= " As Object"
                    End If
                    sParamVal = GetStdParamName("Value", "System.Object")
                    sSMRemove &= "Protected Overrides Sub OnRemove(ByVal " & sSParamIdxKey & ", ByVal " & sParamVal & " As Object)" & Environment.NewLine & _
                                 "    ' TODO : Add code here to handle removing an item from the collection." & Environment.NewLine & _
                                 "End Sub" & Environment.NewLine & _
                                 Environment.NewLine
                End If
                If m_OnValidate Then
                    If m_GenerateXMLComments Then
                        sSMValidate = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                    "when validating an item.")
                    End If
                    If m_bCollectionBased Then
                        sParamVal = GetStdParamName("Value", "System.Object")
                        sSMValidate &= "Protected Overrides Sub OnValidate(ByVal " & sParamVal & " As Object)" & Environment.NewLine & _
                                       "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                       "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                       "End Sub" & Environment.NewLine & _
                                       Environment.NewLine
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamOldNew = GetStdParamName("Value", "System.Object")
                        sSMValidate &= "Protected Overrides Sub OnValidate(ByVal " & sSParamIdxKey & " As Object, " & sSParamOldNew & " As Object)" & Environment.NewLine & _
                                       "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                       "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                       "End Sub" & Environment.NewLine & _
                                       Environment.NewLine
                    End If
                End If

                ' OnGet exists only on DictionaryBase, so it is emitted only for dictionaries even
                ' when its flag is set; the stub returns the current value unchanged.
                If (m_OnGet = True) And (Not m_bCollectionBased) Then
                    If m_GenerateXMLComments Then
                        sOnGet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                               "before retrieving the specified collection item.")
                    End If
                    sSParamIdxKey = GetStdParamName("Key", "System.Object")
                    sSParamOldNew = GetStdParamName("CurrentValue", "System.Object")
                    sOnGet &= "Protected Overrides Function OnGet(ByVal " & sSParamIdxKey & " As Object, " & sSParamOldNew & " As Object) As Object" & Environment.NewLine & _
                                   "    ' TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                   "    ' that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                   "    Return " & sSParamOldNew & Environment.NewLine & _
                                   "End Function" & Environment.NewLine & _
                                   Environment.NewLine
                End If
            End If
            sResult = sSMSet & sSMInsert & sSMClear & sSMRemove & sSMValidate & sOnGet
            Return sResult
        End Function

        ''' <summary>
        ''' GetEnumerator is declared Shadows so it hides the base version and returns the typed
        ''' enumerator, whose Current has the item type.
        ''' </summary>
        Private Function EnumeratorMethod() As String
            Dim sResult As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Returns an enumerator that can be used to iterate through" & Environment.NewLine & _
                                        "the '" & m_CollectionName & "' collection.")
            End If

            sResult &= "Public Shadows Function GetEnumerator() As " & m_EnumeratorClassName & Environment.NewLine & _
                       "    Return New " & m_EnumeratorClassName & "(Me)" & Environment.NewLine & _
                       "End Function" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' The enumerator wraps the base enumerator of the collection. Nested, it is always Public;
        ''' at file level it takes the collection's own modifier. The dictionary form also
        ''' implements IDictionaryEnumerator and adds Key, Value and Entry ahead of Current,
        ''' MoveNext and Reset.
        ''' </summary>
        Private Function EnumeratorClass() As String
            Dim sResult As String = ""
            Dim sBaseEnumName As String = ""
            Dim sAccesModifier As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("A strongly typed enumerator for '" & m_CollectionName & "'.")
            End If

            If m_GenerateEnumAsNested Then
                sAccesModifier = "Public"
            Else
                sAccesModifier = m_CollectionModifier
            End If

            If m_bCollectionBased Then
                ' The field holding the base enumerator gets its name from the naming service,
                ' with the interface it will hold as the type.
                sBaseEnumName = GetStdVariableName("BaseEnumerator", "System.Collections.IEnumerator")
                sResult = sResult & _
                          sAccesModifier & " Class " & m_EnumeratorClassName & Environment.NewLine & _
                          "    Implements System.Collections.IEnumerator" & Environment.NewLine & _
                          Environment.NewLine & _
                          "    Private " & sBaseEnumName & " As System.Collections.IEnumerator" & Environment.NewLine & _
                          Environment.NewLine & _
                          EnumClass_Constructor(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Current(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_MoveNext(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Reset(sBaseEnumName) & Environment.NewLine & _
                          "End Class" & Environment.NewLine
            Else
                sBaseEnumName = GetStdVariableName("BaseEnumerator", "System.Collections.IDictionaryEnumerator")

                sResult = sResult & _
                          sAccesModifier & " Class " & m_EnumeratorClassName & Environment.NewLine & _
                          "    Implements System.Collections.IDictionaryEnumerator" & Environment.NewLine & _
                          "    Implements System.Collections.IEnumerator" & Environment.NewLine & _
                          Environment.NewLine & _
                          "    Private " & sBaseEnumName & " As System.Collections.IDictionaryEnumerator" & Environment.NewLine & _
                          Environment.NewLine & _
                          EnumClass_Constructor(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Key(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Value(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Entry(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Current(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_MoveNext(sBaseEnumName) & Environment.NewLine & _
                          EnumClass_Reset(sBaseEnumName) & Environment.NewLine & _
                          "End Class" & Environment.NewLine
            End If
            Return sResult
        End Function

        ''' <summary>
        ''' The generated constructor takes the collection and asks it for its base enumerator
        ''' through IEnumerable, or through IDictionary in the dictionary form, storing it in the
        ''' field named by sBase.
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String
            Dim sSMConst As String = ""
            Dim sSParameterName As String = ""
            If m_GenerateXMLComments Then
                sSMConst = GetXMLComment("The enumerator constructor.")
            End If

            ' The constructor parameter is named from the base name Mappings with the collection
            ' class as its type.
            sSParameterName = GetStdParamName("Mappings", m_CollectionName)

            If m_bCollectionBased Then
                sSMConst = sSMConst & _
                            "Public Sub New(" & sSParameterName & " As " & m_CollectionName & ")" & Environment.NewLine & _
                            "    MyBase.New()" & Environment.NewLine & _
                            "    Me." & sBase & " = CType(" & sSParameterName & ", System.Collections.IEnumerable).GetEnumerator" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine
            Else
                sSMConst = sSMConst & _
                            "Public Sub New(" & sSParameterName & " As " & m_CollectionName & ")" & Environment.NewLine & _
                            "    MyBase.New()" & Environment.NewLine & _
                            "    Me." & sBase & " = CType(" & sSParameterName & ", System.Collections.IDictionary).GetEnumerator" & Environment.NewLine & _
                            "End Sub" & Environment.NewLine
            End If

            Return sSMConst
        End Function

        ''' <summary>
        ''' Emits a typed Current that casts to the item type, plus a separate member that
        ''' implements IEnumerator.Current and returns the object unchanged.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String
            Dim sSCurrent As String = ""
            If m_GenerateXMLComments Then
                sSCurrent = sSCurrent & GetXMLComment("Gets the current element from the collection.")
            End If
            sSCurrent = sSCurrent & _
                        "Public ReadOnly Property Current() As " & m_BaseName & Environment.NewLine & _
                        "    Get" & Environment.NewLine & _
                        "        Return CType(" & sBase & ".Current, " & m_BaseName & ")" & Environment.NewLine & _
                        "    End Get" & Environment.NewLine & _
                        "End Property" & Environment.NewLine & _
                        Environment.NewLine & _
                        "ReadOnly Property IEnumerator_Current() As Object Implements System.Collections.IEnumerator.Current" & Environment.NewLine & _
                        "    Get" & Environment.NewLine & _
                        "        Return " & sBase & ".Current" & Environment.NewLine & _
                        "    End Get" & Environment.NewLine & _
                        "End Property" & Environment.NewLine
            Return sSCurrent
        End Function

        ''' <summary>
        ''' The public MoveNext and the member implementing IEnumerator.MoveNext both forward to the
        ''' base enumerator, so the two stay in step.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String

            Dim sSMoveNext As String = ""
            If m_GenerateXMLComments Then
                sSMoveNext = sSMoveNext & GetXMLComment("Advances the enumerator to the next element of the collection")
            End If
            sSMoveNext = sSMoveNext & _
                        "Public Function MoveNext() As Boolean" & Environment.NewLine & _
                        "    Return " & sBase & ".MoveNext" & Environment.NewLine & _
                        "End Function" & Environment.NewLine & _
                        Environment.NewLine & _
                        "Function IEnumerator_MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext" & Environment.NewLine & _
                        "    Return " & sBase & ".MoveNext" & Environment.NewLine & _
                        "End Function" & Environment.NewLine

            Return sSMoveNext
        End Function

        ''' <summary>
        ''' Both Reset members forward to the base enumerator.
        ''' </summary>
        Private Function EnumClass_Reset(ByVal sBase As String) As String
            Dim sSReset As String = ""
            If m_GenerateXMLComments Then
                sSReset = sSReset & GetXMLComment("Sets the enumerator to the first element in the collection")
            End If
            sSReset = sSReset & _
                      "Public Sub Reset()" & Environment.NewLine & _
                      "    " & sBase & ".Reset" & Environment.NewLine & _
                      "End Sub" & Environment.NewLine & _
                      Environment.NewLine & _
                      "Sub IEnumerator_Reset() Implements System.Collections.IEnumerator.Reset" & Environment.NewLine & _
                      "    " & sBase & ".Reset" & Environment.NewLine & _
                      "End Sub" & Environment.NewLine

            Return sSReset
        End Function

        ''' <summary>
        ''' Key, Value and Entry forward to the base dictionary enumerator; each of these builders
        ''' returns an empty string for list collections.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the key of the current dictionary entry.")
                End If
                sResult &= "ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key" & Environment.NewLine & _
                           "    Get" & Environment.NewLine & _
                           "        Return " & sBase & ".Key" & Environment.NewLine & _
                           "    End Get" & Environment.NewLine & _
                           "End Property" & Environment.NewLine
            End If

            Return sResult
        End Function

        Private Function EnumClass_Value(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the value of the current dictionary entry.")
                End If
                sResult &= "ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value" & Environment.NewLine & _
                           "    Get" & Environment.NewLine & _
                           "        Return " & sBase & ".Value" & Environment.NewLine & _
                           "    End Get" & Environment.NewLine & _
                           "End Property" & Environment.NewLine
            End If

            Return sResult
        End Function

        Private Function EnumClass_Entry(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If
                sResult &= "ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry" & Environment.NewLine & _
                           "    Get" & Environment.NewLine & _
                           "        Return " & sBase & ".Entry" & Environment.NewLine & _
                           "    End Get" & Environment.NewLine & _
                           "End Property" & Environment.NewLine
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' Returns the standard argument name for a base name and type from the naming object,
        ''' asking for a Basic file. It falls back to the base name when there is no naming object
        ''' or the object returns a blank name, so 'Value' comes back as 'Value' in both cases.
        ''' </summary>
        Private Function GetStdParamName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sTemp As String = Name
            GetStdParamName = sTemp
            If m_oStdNames IsNot Nothing Then
                sTemp = m_oStdNames.GetStdArgumentName(Name, TypeName, EFileType.EFile_Basic)
            End If
            If sTemp.Trim.Length > 0 Then
                GetStdParamName = sTemp
            End If
        End Function

        ''' <summary>
        ''' Same fallback rule as GetStdParamName, but for local variable names.
        ''' </summary>
        Private Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sTemp As String = Name
            GetStdVariableName = sTemp
            If m_oStdNames IsNot Nothing Then
                sTemp = m_oStdNames.GetStdVariableName(Name, TypeName, 0, EFileType.EFile_Basic)
            End If
            If sTemp.Trim.Length > 0 Then
                GetStdVariableName = sTemp
            End If
        End Function

        ''' <summary>
        ''' XML summary comment for the VB output; the C# generator calls the same utility with the
        ''' last argument False.
        ''' </summary>
        Private Function GetXMLComment(ByVal SummaryComment As String) As String
            Return Utils.GetXmlComment(SummaryComment, "", True)
        End Function

    End Class

    ''' <summary>
    ''' Emits the C# version of the same collection: the same members in the same order, with
    ''' braces, parameters written as 'type name' by NewParameter, explicit interface members in the
    ''' enumerator, and a using and namespace header in new-file mode.
    ''' </summary>
    Private Class CGenerateCSCode

        Private m_oStdNames As CNameBuilder
        Private m_BaseName As String = ""
        Private m_CollectionName As String = ""
        Private m_CollectionModifier As String = ""
        Private m_InheritsBase As String = "System.Collections.CollectionBase"
        Private m_GenerateEnumAsNested As Boolean = True
        Private m_AddValidation As Boolean = False
        Private m_OnSet As Boolean = False
        Private m_OnInsert As Boolean = False
        Private m_OnRemove As Boolean = False
        Private m_OnClear As Boolean = False
        Private m_OnValidate As Boolean = False
        Private m_OnGet As Boolean = False
        Private m_GenerateXMLComments As Boolean = True
        Private m_EncloseInRegion As Boolean = True
        Private m_Serializable As Boolean = True
        Private m_ListName As String = ""
        Private m_EnumeratorClassName As String = ""
        Private m_CodeInNewFile As Boolean = False
        Private m_NamespaceName As String = ""
        Private m_bCollectionBased As Boolean = True

        Public Sub New(ByVal StdNamesObject As CNameBuilder, ByVal BaseName As String, ByVal CollectionName As String, _
           ByVal CollectionModifier As String, ByVal InheritsBase As String, ByVal GenerateEnumAsNested As Boolean, _
           ByVal AddValidation As Boolean, ByVal OnSet As Boolean, ByVal OnInsert As Boolean, ByVal OnClear As Boolean, _
           ByVal OnRemove As Boolean, ByVal OnValidate As Boolean, ByVal OnGet As Boolean, _
           ByVal GenerateXMLComments As Boolean, ByVal EncloseInRegion As Boolean, ByVal Serializable As Boolean, _
           ByVal ListName As String, ByVal CodeInNewFile As Boolean, ByVal NamespaceName As String)

            m_oStdNames = StdNamesObject
            m_BaseName = BaseName
            m_CollectionName = CollectionName
            m_CollectionModifier = CollectionModifier
            m_InheritsBase = InheritsBase
            m_GenerateEnumAsNested = GenerateEnumAsNested
            m_AddValidation = AddValidation
            m_OnSet = OnSet
            m_OnInsert = OnInsert
            m_OnClear = OnClear
            m_OnRemove = OnRemove
            m_OnValidate = OnValidate
            m_OnGet = OnGet
            m_GenerateXMLComments = GenerateXMLComments
            m_EncloseInRegion = EncloseInRegion
            m_Serializable = Serializable
            m_ListName = ListName
            m_CodeInNewFile = CodeInNewFile
            m_NamespaceName = NamespaceName

            ' Derived exactly as in the VB generator: enumerator name from the item name, list
            ' form only for the exact CollectionBase text.
            m_EnumeratorClassName = m_BaseName & "Enumerator"

            m_bCollectionBased = m_InheritsBase = "System.Collections.CollectionBase"
        End Sub

        ''' <summary>
        ''' Same assembly order as the VB GetCode; the class header uses the colon form for the base
        ''' class, and the class body is closed by a brace before or after the enumerator depending
        ''' on nesting.
        ''' </summary>
        Public Function GetCode() As String
            Dim sResult As String = Environment.NewLine
            If m_GenerateXMLComments Then
                sResult &= GetXMLComment("A collection that stores '" & m_BaseName & "' objects.")
            End If

            If m_Serializable Then
                ' The attribute sits on its own line directly above the class declaration.
                sResult &= "[Serializable()]" & Environment.NewLine
            End If
            sResult &= m_CollectionModifier & " class " & m_CollectionName & " : " & m_InheritsBase & Environment.NewLine & _
                       "{" & Environment.NewLine & Environment.NewLine & _
                       StdConstructor_Simple() & Environment.NewLine & _
                       StdConstructor_Collection() & Environment.NewLine & _
                       AddRange_Collection() & Environment.NewLine & _
                       StdConstructor_Array() & Environment.NewLine & _
                       AddRange_Array() & Environment.NewLine & _
                       ParameterfullProperty() & Environment.NewLine & _
                       ImplementedProperties() & _
                       RegularMethods() & Environment.NewLine & _
                       OverridenMethods() & Environment.NewLine & _
                       EnumeratorMethod() & Environment.NewLine & _
            IIf(m_GenerateEnumAsNested, _
                 EnumeratorClass() & Environment.NewLine & _
                 "}" & Environment.NewLine, _
                 "}" & Environment.NewLine & Environment.NewLine & _
                 EnumeratorClass() & Environment.NewLine).ToString

            If m_EncloseInRegion Then
                sResult = Globals_Local.ApplyRegion(sResult, "'" & m_CollectionName & "' strongly typed collection class", ELanguageType.eltCSharp, "") & Environment.NewLine
            Else
                sResult &= Environment.NewLine
            End If

            ' The namespace body is wrapped in braces; with no namespace only the using line is
            ' prepended.
            If m_CodeInNewFile Then
                If m_NamespaceName.Length > 0 Then
                    sResult = "using System;" & Environment.NewLine & Environment.NewLine & _
                              "namespace " & m_NamespaceName & Environment.NewLine & _
                              "{" & Environment.NewLine & _
                              sResult & Environment.NewLine & _
                              "}"
                Else
                    sResult = "using System;" & Environment.NewLine & Environment.NewLine & sResult
                End If
            End If

            Return sResult
        End Function

        Private Function StdConstructor_Simple() As String

            Dim sResult As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "'.")
            End If

            ' Parameterless constructor with an empty body.
            sResult &= "public " & m_CollectionName & "()" & Environment.NewLine & "{" & Environment.NewLine & "}" & Environment.NewLine

            Return sResult
        End Function

        Private Function StdConstructor_Collection() As String

            Dim sResult As String = ""
            Dim sParam As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' based on an already existing instance.")
            End If

            sParam = GetStdParamName("Value", m_CollectionName)

            ' The colon base() call makes the base constructor call explicit before AddRange
            ' copies the other instance.
            sResult &= "public " & m_CollectionName & "(" & NewParameter(sParam, m_CollectionName) & ") : base()" & Environment.NewLine & _
                       "{" & Environment.NewLine & _
                       "    this.AddRange(" & sParam & ");" & Environment.NewLine & _
                       "}" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' C# AddRange over another collection of the same class. The dictionary form copies Keys
        ''' and Values into arrays of Count elements and adds pairs by position, casting each value
        ''' to the item type on the way in.
        ''' </summary>
        Private Function AddRange_Collection() As String
            Dim sResult As String = ""

            Dim sSParamName As String = ""
            Dim sSLocVarIndexName As String = ""
            Dim sSLocVarKeysName As String = ""
            Dim sSLocVarValuesName As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Adds the contents of another '" & m_CollectionName & "' at the end of this instance.")
            End If

            sSParamName = GetStdParamName("Value", m_CollectionName)
            sSLocVarIndexName = GetStdVariableName("Counter", "System.Int32")

            If m_bCollectionBased Then
                sResult &= "public void AddRange(" & NewParameter(sSParamName, m_CollectionName) & ")" & Environment.NewLine & _
                           "{" & Environment.NewLine & _
                           "    for (int " & sSLocVarIndexName & " = 0; " & sSLocVarIndexName & " < " & sSParamName & ".Count; " & sSLocVarIndexName & "++)" & Environment.NewLine & _
                           "    {" & Environment.NewLine & _
                           "        this.Add(" & sSParamName & "[" & sSLocVarIndexName & "]);" & Environment.NewLine & _
                           "    }" & Environment.NewLine & _
                           "}" & Environment.NewLine

            Else

                sSLocVarKeysName = GetStdVariableName("LocalKeys", "System.Object")
                sSLocVarValuesName = GetStdVariableName("LocalValues", m_BaseName)

                sResult &= "public void AddRange(" & NewParameter(sSParamName, m_CollectionName) & ")" & Environment.NewLine & _
                           "{" & Environment.NewLine & _
                           "    object[] " & sSLocVarKeysName & " = new object[" & sSParamName & ".Count];" & Environment.NewLine & _
                           "    " & m_BaseName & "[] " & sSLocVarValuesName & " = new " & m_BaseName & "[" & sSParamName & ".Count];" & Environment.NewLine & _
                           Environment.NewLine & _
                           "    " & sSParamName & ".Keys.CopyTo(" & sSLocVarKeysName & ", 0);" & Environment.NewLine & _
                           "    " & sSParamName & ".Values.CopyTo(" & sSLocVarValuesName & ", 0);" & Environment.NewLine & _
                           Environment.NewLine & _
                           "    for (int " & sSLocVarIndexName & " = 0; " & sSLocVarIndexName & " < " & sSParamName & ".Count; " & sSLocVarIndexName & "++)" & Environment.NewLine & _
                           "    {" & Environment.NewLine & _
                           "        this.Add(" & sSLocVarKeysName & "[" & sSLocVarIndexName & "], (" & m_BaseName & ") " & sSLocVarValuesName & "[" & sSLocVarIndexName & "]);" & Environment.NewLine & _
                           "    }" & Environment.NewLine & _
                           "}" & Environment.NewLine

            End If
            Return sResult
        End Function

        ''' <summary>
        ''' C# array constructor: one item array for lists, a key array plus a value array for
        ''' dictionaries, both passed on to AddRange.
        ''' </summary>
        Private Function StdConstructor_Array() As String
            Dim sResult As String = ""
            Dim sParam As String = ""
            Dim sParamKeys As String = ""


            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Initializes a new instance of '" & m_CollectionName & "' with an array of '" & m_BaseName & "' objects.")
            End If

            sParam = GetStdParamName("Value", m_BaseName)

            If m_bCollectionBased Then
                sResult &= "public " & m_CollectionName & "(" & NewParameter(sParam, m_BaseName & "[]") & ") : base()" & Environment.NewLine & _
                           "{" & Environment.NewLine & _
                           "    this.AddRange(" & sParam & ");" & Environment.NewLine & _
                           "}" & Environment.NewLine
            Else
                sParamKeys = GetStdParamName("Keys", "System.Object")

                sResult &= "public " & m_CollectionName & "(" & NewParameter(sParamKeys, "object[]") & ", " & NewParameter(sParam, m_BaseName & "[]") & ") : base()" & Environment.NewLine & _
                           "{" & Environment.NewLine & _
                           "    this.AddRange(" & sParamKeys & ", " & sParam & ");" & Environment.NewLine & _
                           "}" & Environment.NewLine
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' Array AddRange; as in the VB version, the dictionary loop length comes from the value
        ''' array and each value is paired with the key at the same position.
        ''' </summary>
        Private Function AddRange_Array() As String

            Dim sResult As String = ""
            Dim sSParamName As String = ""
            Dim sSLocVarIndexName As String = ""
            Dim sSParamNameKeys As String = ""
            Dim sSParamNameValues As String = ""


            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Copies the elements of an array at the end of this instance of '" & m_CollectionName & "'.")
            End If
            sSLocVarIndexName = GetStdVariableName("Counter", "System.Int32")

            If m_bCollectionBased Then
                sSParamName = GetStdParamName("Value", m_BaseName)
                sResult &= "public void AddRange(" & NewParameter(sSParamName, m_BaseName & "[]") & ")" & Environment.NewLine & _
                           "{" & Environment.NewLine & _
                           "    for (int " & sSLocVarIndexName & " = 0; " & sSLocVarIndexName & " < " & sSParamName & ".Length; " & sSLocVarIndexName & "++)" & Environment.NewLine & _
                           "    {" & Environment.NewLine & _
                           "        this.Add(" & sSParamName & "[" & sSLocVarIndexName & "]);" & Environment.NewLine & _
                           "    }" & Environment.NewLine & _
                           "}" & Environment.NewLine
            Else
                sSParamNameKeys = GetStdVariableName("Keys", "System.Object")
                sSParamNameValues = GetStdVariableName("Values", m_BaseName)

                sResult &= "public void AddRange(" & NewParameter(sSParamNameKeys, "object[]") & ", " & NewParameter(sSParamNameValues, m_BaseName & "[]") & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    for (int " & sSLocVarIndexName & " = 0; " & sSLocVarIndexName & " < " & sSParamNameValues & ".Length; " & sSLocVarIndexName & "++)" & Environment.NewLine & _
                            "    {" & Environment.NewLine & _
                            "        this.Add(" & sSParamNameKeys & "[" & sSLocVarIndexName & "], " & sSParamNameValues & "[" & sSLocVarIndexName & "]);" & Environment.NewLine & _
                            "    }" & Environment.NewLine & _
                            "}" & Environment.NewLine
            End If

            Return sResult
        End Function

        ''' <summary>
        ''' C# indexer with an int index for lists or an object key for dictionaries; get casts to
        ''' the item type and set stores value directly.
        ''' </summary>
        Private Function ParameterfullProperty() As String
            Dim sResult As String = ""
            Dim sSIndexName As String = ""
            Dim sParameter As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Represents the '" & m_BaseName & "' item at the specified index position.")
            End If
            If m_bCollectionBased Then
                sSIndexName = GetStdParamName("Index", "System.Int32")
                sParameter = NewParameter(sSIndexName, "int")
            Else
                sSIndexName = GetStdParamName("Key", "System.Object")
                sParameter = NewParameter(sSIndexName, "object")
            End If
            sResult &= "public " & m_BaseName & " this[" & sParameter & "]" & Environment.NewLine & _
               "{" & Environment.NewLine & _
               "    get" & Environment.NewLine & _
               "    {" & Environment.NewLine & _
               "        return ((" & m_BaseName & ") " & m_ListName & "[" & sSIndexName & "]);" & Environment.NewLine & _
               "    }" & Environment.NewLine & _
               "    set" & Environment.NewLine & _
               "    {" & Environment.NewLine & _
               "       " & m_ListName & "[" & sSIndexName & "] = value;" & Environment.NewLine & _
               "    }" & Environment.NewLine & _
               "}" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' Keys and Values properties for dictionary collections only; list collections get an
        ''' empty string.
        ''' </summary>
        Private Function ImplementedProperties() As String
            Dim sResult As String = ""
            Dim sKeyComment As String = ""
            Dim sValueComment As String = ""

            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sKeyComment = GetXMLComment("Returns the Keys collection of the '" & m_CollectionName & "' collection class.")
                    sValueComment = GetXMLComment("Returns the Values collection of the '" & m_CollectionName & "' collection class.")
                End If
                sResult = sKeyComment & _
                          "public System.Collections.ICollection Keys" & Environment.NewLine & _
                          "{" & Environment.NewLine & _
                          "    get" & Environment.NewLine & _
                          "    {" & Environment.NewLine & _
                          "        return " & m_ListName & ".Keys;" & Environment.NewLine & _
                          "    }" & Environment.NewLine & _
                          "}" & Environment.NewLine & _
                          Environment.NewLine & _
                          sValueComment & _
                          "public System.Collections.ICollection Values" & Environment.NewLine & _
                          "{" & Environment.NewLine & _
                          "    get" & Environment.NewLine & _
                          "    {" & Environment.NewLine & _
                          "        return " & m_ListName & ".Values;" & Environment.NewLine & _
                          "    }" & Environment.NewLine & _
                          "}" & Environment.NewLine & Environment.NewLine
            Else
                sResult = ""
            End If
            Return sResult
        End Function

        ''' <summary>
        ''' C# wrappers matching the VB set: list members Add, Contains, CopyTo, IndexOf, Insert and
        ''' Remove by value, dictionary members Add, Contains and Remove by key plus CopyTo over the
        ''' values.
        ''' </summary>
        Private Function RegularMethods() As String
            Dim sSParameterName1 As String = ""
            Dim sSParameterName2 As String = ""
            Dim sSMethodAdd As String = ""
            Dim sSMethodContains As String = ""
            Dim sSMethodCopyTo As String = ""
            Dim sSMethodIndexOf As String = ""
            Dim sSMethodInsert As String = ""
            Dim sSMethodRemove As String = ""

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                sSParameterName1 = GetStdParamName("Value", m_BaseName)
                sSMethodAdd &= "public int Add(" & NewParameter(sSParameterName1, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    return " & m_ListName & ".Add(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodAdd = GetXMLComment("Adds a '" & m_BaseName & "' item with the specified value to the '" & m_CollectionName & "' collection.")
                End If
                sSParameterName1 = GetStdParamName("Key", "System.Object")
                sSParameterName2 = GetStdParamName("Value", m_BaseName)
                sSMethodAdd &= "public void Add(" & NewParameter(sSParameterName1, "object") & ", " & NewParameter(sSParameterName2, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    " & m_ListName & ".Add(" & sSParameterName1 & ", " & sSParameterName2 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                sSParameterName1 = GetStdParamName("Value", m_BaseName)
                sSMethodContains &= "public bool Contains(" & NewParameter(sSParameterName1, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    return " & m_ListName & ".Contains(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodContains = GetXMLComment("Gets a value indicating whether the '" & m_CollectionName & "' contains the specified value.")
                End If
                sSParameterName1 = GetStdParamName("Key", "System.Object")
                sSMethodContains &= "public bool Contains(" & NewParameter(sSParameterName1, "object") & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    return " & m_ListName & ".Contains(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If m_GenerateXMLComments Then
                sSMethodCopyTo = GetXMLComment("Copies the '" & m_CollectionName & "' values to a one-dimensional System.Array" & Environment.NewLine & _
                                               "instance starting at the specified array index.")
            End If
            sSParameterName1 = GetStdParamName("Array", m_BaseName)
            sSParameterName2 = GetStdParamName("Index", "System.Int32")
            ' Unlike the VB version, this CopyTo carries no extra modifier in either form.
            sSMethodCopyTo &= "public void CopyTo(" & NewParameter(sSParameterName1, m_BaseName & "[]") & ", " & NewParameter(sSParameterName2, "int") & ")" & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "    " & m_ListName & IIf(m_bCollectionBased, "", ".Values").ToString() & ".CopyTo(" & sSParameterName1 & ", " & sSParameterName2 & ");" & Environment.NewLine & _
                        "}" & Environment.NewLine & _
                        Environment.NewLine

            If (m_bCollectionBased) Then
                If m_GenerateXMLComments Then
                    sSMethodIndexOf = GetXMLComment("Returns the index of a '" & m_BaseName & "' object in the collection.")
                End If
                sSParameterName1 = GetStdParamName("Value", m_BaseName)
                sSMethodIndexOf &= "public int IndexOf(" & NewParameter(sSParameterName1, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    return " & m_ListName & ".IndexOf(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If (m_bCollectionBased) Then
                If m_GenerateXMLComments Then
                    sSMethodInsert = GetXMLComment("Inserts an existing '" & m_BaseName & "' into the collection at the specified index.")
                End If
                sSParameterName1 = GetStdParamName("Index", "System.Int32")
                sSParameterName2 = GetStdParamName("Value", m_BaseName)
                sSMethodInsert &= "public void Insert(" & NewParameter(sSParameterName1, "int") & ", " & NewParameter(sSParameterName2, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    " & m_ListName & ".Insert(" & sSParameterName1 & ", " & sSParameterName2 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            End If

            If m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sSMethodRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                sSParameterName1 = GetStdParamName("Value", m_BaseName)
                sSMethodRemove &= "public void Remove(" & NewParameter(sSParameterName1, m_BaseName) & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            Else
                If m_GenerateXMLComments Then
                    sSMethodRemove = GetXMLComment("Removes a specific item from the '" & m_CollectionName & "'.")
                End If
                sSParameterName1 = GetStdParamName("Key", "System.Object")
                sSMethodRemove &= "public void Remove(" & NewParameter(sSParameterName1, "object") & ")" & Environment.NewLine & _
                            "{" & Environment.NewLine & _
                            "    " & m_ListName & ".Remove(" & sSParameterName1 & ");" & Environment.NewLine & _
                            "}" & Environment.NewLine & _
                            Environment.NewLine
            End If

            Return sSMethodAdd & sSMethodContains & sSMethodCopyTo & sSMethodIndexOf & sSMethodInsert & sSMethodRemove
        End Function

        ''' <summary>
        ''' Same hook stubs as the VB generator, written as protected overrides with C# parameter
        ''' lists and only when validations are requested.
        ''' </summary>
        Private Function OverridenMethods() As String
            Dim sResult As String = ""
            Dim sSParamIdxKey As String = ""
            Dim sSParamOldNew As String = ""
            Dim sSParamNewVal As String = ""
            Dim sVal As String = ""
            Dim sSMSet As String = ""
            Dim sSMInsert As String = ""
            Dim sSMClear As String = ""
            Dim sSMRemove As String = ""
            Dim sSMValidate As String = ""
            Dim sOnGet As String = ""

            If m_AddValidation Then
                If m_OnSet Then
                    If m_GenerateXMLComments Then
                        sSMSet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                               "before setting an item in the collection.")
                    End If
                    If m_bCollectionBased Then
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "int")
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "object")
                    End If
                    sSParamOldNew = GetStdParamName("OldValue", "System.Object")
                    sSParamNewVal = GetStdParamName("NewValue", "System.Object")
                    sSMSet &= "protected override void OnSet(" & sSParamIdxKey & ", " & NewParameter(sSParamOldNew, "object") & ", " & NewParameter(sSParamNewVal, "object") & ")" & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                "    // TODO : Add code here to handle an existing value within" & Environment.NewLine & _
                                "    // the collection be replaced with a new value." & Environment.NewLine & _
                                "}" & Environment.NewLine & _
                                Environment.NewLine
                End If
                If m_OnInsert Then
                    If m_GenerateXMLComments Then
                        sSMInsert = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                  "before inserting an item in the collection.")
                    End If
                    If m_bCollectionBased Then
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "int")
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "object")
                    End If
                    sVal = GetStdParamName("Value", "System.Object")
                    sSMInsert &= "protected override void OnInsert(" & sSParamIdxKey & ", " & NewParameter(sVal, "object") & ")" & Environment.NewLine & _
                                 "{" & Environment.NewLine & _
                                 "    // TODO : Add code here to handle inserting a new item into the collection." & Environment.NewLine & _
                                 "}" & Environment.NewLine & _
                                 Environment.NewLine
                End If
                If m_OnClear Then
                    If m_GenerateXMLComments Then
                        sSMClear = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                 "before clearing the collection's contents.")
                    End If
                    sSMClear &= "protected override void OnClear()" & Environment.NewLine & _
                                "{" & Environment.NewLine & _
                                "    // TODO : Add code here to handle clearing the collection contents." & Environment.NewLine & _
                                "}" & Environment.NewLine & _
                                Environment.NewLine
                End If
                If m_OnRemove Then
                    If m_GenerateXMLComments Then
                        sSMRemove = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                  "before removing an item from the collection.")
                    End If
                    If m_bCollectionBased Then
                        sSParamIdxKey = GetStdParamName("Index", "System.Int32")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "int")
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamIdxKey = NewParameter(sSParamIdxKey, "object")
                    End If
                    sVal = GetStdParamName("Value", "System.Object")
                    sSMRemove &= "protected override void OnRemove(" & sSParamIdxKey & ", " & NewParameter(sVal, "object") & ")" & Environment.NewLine & _
                                 "{" & Environment.NewLine & _
                                 "    // TODO : Add code here to handle removing an item from the collection." & Environment.NewLine & _
                                 "}" & Environment.NewLine & _
                                 Environment.NewLine
                End If
                If m_OnValidate Then
                    If m_GenerateXMLComments Then
                        sSMValidate = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                                    "when validating an item.")
                    End If
                    If m_bCollectionBased Then
                        sVal = GetStdParamName("Value", "System.Object")
                        sSMValidate &= "protected override void OnValidate(" & NewParameter(sVal, "object") & ")" & Environment.NewLine & _
                                       "{" & Environment.NewLine & _
                                       "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                       "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                       "}" & Environment.NewLine & _
                                       Environment.NewLine
                    Else
                        sSParamIdxKey = GetStdParamName("Key", "System.Object")
                        sSParamOldNew = GetStdParamName("Value", "System.Object")
                        sSMValidate &= "protected override void OnValidate(" & NewParameter(sSParamIdxKey, "object") & ", " & NewParameter(sSParamOldNew, "object") & ")" & Environment.NewLine & _
                                       "{" & Environment.NewLine & _
                                       "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                       "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                       "}" & Environment.NewLine & _
                                       Environment.NewLine
                    End If
                End If

                ' As in VB, OnGet is emitted only for the dictionary base, returning the current
                ' value unchanged.
                If (m_OnGet = True) And (Not m_bCollectionBased) Then
                    If m_GenerateXMLComments Then
                        sOnGet = GetXMLComment("TODO: Describe what custom processing this method does" & Environment.NewLine & _
                                               "before retrieving the specified collection item.")
                    End If
                    sSParamIdxKey = GetStdParamName("Key", "System.Object")
                    sSParamOldNew = GetStdParamName("CurrentValue", "System.Object")
                    sOnGet &= "protected override object OnGet(" & NewParameter(sSParamIdxKey, "object") & ", " & NewParameter(sSParamOldNew, "object") & ")" & Environment.NewLine & _
                                   "{" & Environment.NewLine & _
                                   "    // TODO : You can add code here to impose restrictions on the type of objects." & Environment.NewLine & _
                                   "    // that are accepted into the collection or perform other validations." & Environment.NewLine & _
                                   "    return " & sSParamOldNew & ";" & Environment.NewLine & _
                                   "}" & Environment.NewLine & _
                                   Environment.NewLine
                End If
            End If
            sResult = sSMSet & sSMInsert & sSMClear & sSMRemove & sSMValidate & sOnGet
            Return sResult
        End Function

        ''' <summary>
        ''' 'new' hides the base GetEnumerator, so foreach over the collection uses the typed
        ''' enumerator and its typed Current.
        ''' </summary>
        Private Function EnumeratorMethod() As String
            Dim sResult As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("Returns an enumerator that can be used to iterate through" & Environment.NewLine & _
                                        "the '" & m_CollectionName & "' collection.")
            End If

            sResult &= "public new " & m_EnumeratorClassName & " GetEnumerator()" & Environment.NewLine & _
                       "{" & Environment.NewLine & _
                       "    return new " & m_EnumeratorClassName & "(this);" & Environment.NewLine & _
                       "}" & Environment.NewLine

            Return sResult
        End Function

        ''' <summary>
        ''' Nested enumerators are public, otherwise the collection's modifier is used; the
        ''' dictionary form lists both interfaces in the base list.
        ''' </summary>
        Private Function EnumeratorClass() As String

            Dim sResult As String = ""
            Dim sBaseEnumName As String = ""
            Dim sAccesModifier As String = ""

            If m_GenerateXMLComments Then
                sResult = GetXMLComment("A strongly typed enumerator for '" & m_CollectionName & "'.")
            End If

            If m_GenerateEnumAsNested Then
                sAccesModifier = "public"
            Else
                sAccesModifier = m_CollectionModifier
            End If

            If m_bCollectionBased Then
                sBaseEnumName = GetStdVariableName("BaseEnumerator", "System.Collections.IEnumerator")
                sResult = sResult & _
                           sAccesModifier & " class " & m_EnumeratorClassName & " : System.Collections.IEnumerator" & Environment.NewLine & _
                           "{" & Environment.NewLine & Environment.NewLine & _
                           "    private System.Collections.IEnumerator " & sBaseEnumName & ";" & Environment.NewLine & Environment.NewLine & _
                           EnumClass_Constructor(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Current(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_MoveNext(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Reset(sBaseEnumName) & Environment.NewLine & _
                           "}" & Environment.NewLine
            Else
                sBaseEnumName = GetStdVariableName("BaseEnumerator", "System.Collections.IDictionaryEnumerator")

                sResult = sResult & _
                           sAccesModifier & " class " & m_EnumeratorClassName & " : System.Collections.IDictionaryEnumerator, System.Collections.IEnumerator" & Environment.NewLine & _
                           "{" & Environment.NewLine & Environment.NewLine & _
                           "    private System.Collections.IDictionaryEnumerator " & sBaseEnumName & ";" & Environment.NewLine & Environment.NewLine & _
                           EnumClass_Constructor(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Key(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Value(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Entry(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Current(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_MoveNext(sBaseEnumName) & Environment.NewLine & _
                           EnumClass_Reset(sBaseEnumName) & Environment.NewLine & _
                           "}" & Environment.NewLine
            End If
            Return sResult
        End Function

        ''' <summary>
        ''' The enumerator constructor gets the base enumerator by casting the collection to
        ''' IEnumerable, or to IDictionary in the dictionary form.
        ''' </summary>
        Private Function EnumClass_Constructor(ByVal sBase As String) As String

            Dim sSMConst As String = ""
            Dim sSParameterName As String = ""
            If m_GenerateXMLComments Then
                sSMConst = GetXMLComment("The enumerator constructor.")
            End If

            sSParameterName = GetStdParamName("Mappings", m_CollectionName)

            If m_bCollectionBased Then
                sSMConst &= "public " & m_EnumeratorClassName & "(" & NewParameter(sSParameterName, m_CollectionName) & ") : base()" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "    this." & sBase & " = ((System.Collections.IEnumerable) " & sSParameterName & ").GetEnumerator();" & Environment.NewLine & _
                    "}" & Environment.NewLine
            Else
                sSMConst &= "public " & m_EnumeratorClassName & "(" & NewParameter(sSParameterName, m_CollectionName) & ") : base()" & Environment.NewLine & _
                "{" & Environment.NewLine & _
                "    this." & sBase & " = ((System.Collections.IDictionary) " & sSParameterName & ").GetEnumerator();" & Environment.NewLine & _
                "}" & Environment.NewLine
            End If

            Return sSMConst
        End Function

        ''' <summary>
        ''' The typed Current is public; the IEnumerator one is an explicit interface member that
        ''' returns the plain object.
        ''' </summary>
        Private Function EnumClass_Current(ByVal sBase As String) As String
            Dim sSCurrent As String = ""
            If m_GenerateXMLComments Then
                sSCurrent &= GetXMLComment("Gets the current element from the collection.")
            End If
            sSCurrent &= "public " & m_BaseName & " Current{" & Environment.NewLine & _
                       "    get" & Environment.NewLine & _
                       "    {" & Environment.NewLine & _
                       "        return ((" & m_BaseName & ")(" & sBase & ".Current));" & Environment.NewLine & _
                       "    }" & Environment.NewLine & _
                       "}" & Environment.NewLine & _
                       Environment.NewLine & _
                       "object System.Collections.IEnumerator.Current{" & Environment.NewLine & _
                       "    get" & Environment.NewLine & _
                       "    {" & Environment.NewLine & _
                       "        return " & sBase & ".Current;" & Environment.NewLine & _
                       "    }" & Environment.NewLine & _
                       "}" & Environment.NewLine

            Return sSCurrent
        End Function

        ''' <summary>
        ''' The public MoveNext and the explicit interface member both forward to the base
        ''' enumerator.
        ''' </summary>
        Private Function EnumClass_MoveNext(ByVal sBase As String) As String

            Dim sSMoveNext As String = ""
            If m_GenerateXMLComments Then
                sSMoveNext &= GetXMLComment("Advances the enumerator to the next element of the collection")
            End If
            sSMoveNext &= "public bool MoveNext(){" & Environment.NewLine & _
                       "    return " & sBase & ".MoveNext();" & Environment.NewLine & _
                       "}" & Environment.NewLine & _
                       Environment.NewLine & _
                       "bool System.Collections.IEnumerator.MoveNext(){" & Environment.NewLine & _
                       "    return " & sBase & ".MoveNext();" & Environment.NewLine & _
                       "}" & Environment.NewLine

            Return sSMoveNext
        End Function

        Private Function EnumClass_Reset(ByVal sBase As String) As String
            Dim sSReset As String = ""
            If m_GenerateXMLComments Then
                sSReset &= GetXMLComment("Sets the enumerator to the first element in the collection")
            End If
            sSReset &= "public void Reset(){" & Environment.NewLine & _
                       "    " & sBase & ".Reset();" & Environment.NewLine & _
                       "}" & Environment.NewLine & _
                       Environment.NewLine & _
                       "void System.Collections.IEnumerator.Reset(){" & Environment.NewLine & _
                       "    " & sBase & ".Reset();" & Environment.NewLine & _
                       "}" & Environment.NewLine

            Return sSReset
        End Function

        ''' <summary>
        ''' Key, Value and Entry are emitted as explicit IDictionaryEnumerator members, so callers
        ''' reach them only through the interface.
        ''' </summary>
        Private Function EnumClass_Key(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the key of the current dictionary entry.")
                End If
                sResult &= "object System.Collections.IDictionaryEnumerator.Key{" & Environment.NewLine & _
                           "    get" & Environment.NewLine & _
                           "    {" & Environment.NewLine & _
                           "        return " & sBase & ".Key;" & Environment.NewLine & _
                           "    }" & Environment.NewLine & _
                           "}" & Environment.NewLine
            End If

            Return sResult
        End Function

        Private Function EnumClass_Value(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the value of the current dictionary entry.")
                End If
                sResult &= "object System.Collections.IDictionaryEnumerator.Value{" & Environment.NewLine & _
            "    get" & Environment.NewLine & _
            "    {" & Environment.NewLine & _
            "        return " & sBase & ".Value;" & Environment.NewLine & _
            "    }" & Environment.NewLine & _
            "}" & Environment.NewLine
            End If
            Return sResult
        End Function

        Private Function EnumClass_Entry(ByVal sBase As String) As String
            Dim sResult As String = ""
            If Not m_bCollectionBased Then
                If m_GenerateXMLComments Then
                    sResult &= GetXMLComment("Gets the DictionaryEntry object containing both the key and the value.")
                End If
                sResult &= "System.Collections.DictionaryEntry System.Collections.IDictionaryEnumerator.Entry{" & Environment.NewLine & _
            "    get" & Environment.NewLine & _
            "    {" & Environment.NewLine & _
            "        return " & sBase & ".Entry;" & Environment.NewLine & _
            "    }" & Environment.NewLine & _
            "}" & Environment.NewLine
            End If
            Return sResult
        End Function

        ''' <summary>
        ''' As in the VB generator, but requesting names for a C# file.
        ''' </summary>
        Private Function GetStdParamName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sTemp As String = Name
            GetStdParamName = sTemp
            If m_oStdNames IsNot Nothing Then
                sTemp = m_oStdNames.GetStdArgumentName(Name, TypeName, EFileType.EFile_CSharp)
            End If
            If sTemp.Trim.Length > 0 Then
                GetStdParamName = sTemp
            End If
        End Function

        Private Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sTemp As String = Name
            GetStdVariableName = sTemp
            If m_oStdNames IsNot Nothing Then
                sTemp = m_oStdNames.GetStdVariableName(Name, TypeName, 0, EFileType.EFile_CSharp)
            End If
            If sTemp.Trim.Length > 0 Then
                GetStdVariableName = sTemp
            End If
        End Function

        Private Function GetXMLComment(ByVal SummaryComment As String) As String
            Return Utils.GetXmlComment(SummaryComment, "", False)
        End Function

        ''' <summary>
        ''' Formats a C# parameter in declaration order, so NewParameter('value', 'int') gives 'int
        ''' value'.
        ''' </summary>
        Private Function NewParameter(ByVal ParamName As String, ByVal ParamType As String) As String
            Return ParamType & " " & ParamName
        End Function

    End Class

#End Region


#Region "Members display"

    ' ==================================================================================================================================
    ' On mouse over default text 
    ' ==================================================================================================================================
    Private sHinttxtCollectionName As String, sHinttxtBaseName As String, sHintcmbModifiers As String, sHintcmbBaseClass As String
    ''' <summary>
    ''' Hint texts for each control, filled by SetHintVariables when the form loads and shown in
    ''' lblHint either at once on focus or after a pause on mouse movement.
    ''' </summary>
    Private sHintchkNestedEnumerator As String, sHintchkImplementValidations As String, sHintchkSerializable As String, sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String, sHintcmdClose As String, sHintcmdHelp As String, sHintcmdInsert As String
    Private sHintbtnStandards As String, sHintchkNew As String, sHintchkOnValidationMethods As String
    ' ==================================================================================================================================
    ' Delayed hint highlight
    ' ==================================================================================================================================
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting to be shown when the timer fires; compared in SetDelayedHint so the same
    ''' pending text does not restart the wait.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' Each mouse move over a control schedules that control's hint through SetDelayedHint.
    ''' </summary>
    Private Sub txtCollectionName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCollectionName.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHinttxtCollectionName)
    End Sub

    Private Sub txtBaseName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtBaseName.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHinttxtBaseName)
    End Sub

    Private Sub cmbModifiers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifiers.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintcmbModifiers)
    End Sub
    Private Sub cmbBaseClass_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbBaseClass.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintcmbBaseClass)
    End Sub
    Private Sub chkNestedEnumerator_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNestedEnumerator.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkNestedEnumerator)
    End Sub
    Private Sub chkImplementValidations_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkImplementValidations.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkImplementValidations)
    End Sub

    ''' <summary>
    ''' One handler covers all six override check boxes, which share a single hint.
    ''' </summary>
    Private Sub chkOnValidationMethods_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
    chkOnSet.MouseMove, chkOnInsert.MouseMove, chkOnRemove.MouseMove, chkOnClear.MouseMove, chkOnValidate.MouseMove, chkOnGet.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkOnValidationMethods)
    End Sub

    Private Sub chkSerializable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSerializable.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkSerializable)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdClose.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintcmdClose)
    End Sub
    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub
    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        ' Just display help for this control
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Schedules the default hint text; the form's own MouseMove uses it when the pointer is over
    ''' no control.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Schedules a hint after a 500 ms pause. It does nothing when the pointer has not moved since
    ''' the last call, as reported by ShowDescription, or when the same hint is already pending, so
    ''' a stream of moves over one control does not keep restarting the wait. The timer is created
    ''' on first use with the form as synchronizing object, so Elapsed runs on the form's thread and
    ''' may update lblHint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        If Not ShowDescription(X, Y) Then
            Return ' no delay
        End If
        If sHint = sDelayedHint Then Return ' same text already pending
        sDelayedHint = sHint
        If Me.oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            oTmrDelayedHint.Interval = 500.0
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop followed by Start restarts the 500 ms wait from now.
        oTmrDelayedHint.Stop() ' Reset
        oTmrDelayedHint.Start()
    End Sub

    ''' <summary>
    ''' Shows the pending hint once and stops the timer so it does not fire again; an empty pending
    ''' text shows the default prompt instead.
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
    ''' Reports whether the pointer position differs from the previous call, remembering it in
    ''' static variables. The pair (-1, -1) always returns True without being stored, which lets
    ''' OnLoad force the default hint. A move to (10, 5) followed by another report at (10, 5)
    ''' returns False the second time.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static m_X As Integer, m_Y As Integer
        If X = -1 And Y = -1 Then
            ShowDescription = True
            GoTo LReturn
        End If
        If m_X = X And m_Y = Y Then
            ShowDescription = False
            GoTo LReturn
        End If
        m_X = X
        m_Y = Y
        ShowDescription = True
LReturn:
    End Function

    ''' <summary>
    ''' Fills the hint texts; called from OnLoad after the Load handler has run.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtCollectionName = "Enter here a valid name for the collection class or use the generated name (the 'Collection' suffix is proposed by CodeSMART)."
        sHinttxtBaseName = "Enter here the type name of the new collection item (the type item's existence is not required at this point)."
        sHintcmbModifiers = "Select an appropriate modifier for the new strongly typed collection class."
        sHintcmbBaseClass = "Select the strongly type collection's base, that is, it can be collection-based (a.k.a. indexed list) or dictionary-based (a.k.a. item-key pair list)."
        sHintchkNestedEnumerator = "Check this option to include the enumerator class within the new collection class."
        sHintchkImplementValidations = "Check this option to additionally override base class methods used in validation operations."
        sHintchkOnValidationMethods = "Check to implement the corresponding overridable validation method."
        sHintchkSerializable = "Check this option to add the 'Serializable' attribute to the collection class (makes possible collection serialization)."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."

        sHintcmdClose = "Click to cancel changes and close this dialog."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
        sHintchkNew = "Check this option if you want to add the generated code into a new file with the same name as the collection name."
    End Sub

    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so the window position is restored before the hints are
    ''' set; ClearDescription(-1, -1) then schedules the default hint, which appears after the
    ''' timer's pause.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

#End Region


    ''' <summary>
    ''' Clean-up before the form closes, each step guarded so one failure cannot stop the next: stop
    ''' and drop the hint timer, save the settings, save the window position, then let the base
    ''' class raise Closing.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As System.ComponentModel.CancelEventArgs)
        If oTmrDelayedHint IsNot Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        Try
            SaveUserSettings()
        Catch
        End Try

        Try
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies the OnGet rule when the base class changes; only the dictionary base at index 1
    ''' can offer OnGet.
    ''' </summary>
    Private Sub cmbBaseClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbBaseClass.SelectedIndexChanged
        On Error Resume Next
        chkOnGet.Enabled = chkImplementValidations.Checked And cmbBaseClass.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Opens the naming standards manager with the environment objects stored by Init; failures are
    ''' reported in a message box.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Click
        Try
            Dim mgr As SyvoRix.CodeSMART10.Standards.StandardsManager = New SyvoRix.CodeSMART10.Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            mgr.ShowManager()
        Catch exc As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", exc)
        End Try

    End Sub


    ''' <summary>
    ''' Focus handlers show their control's hint at once, bypassing the delay timer.
    ''' </summary>
    Private Sub cmbModifiers_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbModifiers.Enter
        lblHint.Text = sHintcmbModifiers
    End Sub

    Private Sub cmbBaseClass_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbBaseClass.Enter
        lblHint.Text = sHintcmbBaseClass
    End Sub

    Private Sub chkNestedEnumerator_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkNestedEnumerator.Enter
        lblHint.Text = sHintchkNestedEnumerator
    End Sub

    Private Sub chkImplementValidations_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkImplementValidations.Enter
        lblHint.Text = sHintchkImplementValidations
    End Sub

    Private Sub chkOnValidationMethods_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles _
    chkOnSet.Enter, chkOnInsert.Enter, chkOnRemove.Enter, chkOnClear.Enter, chkOnValidate.Enter, chkOnGet.Enter
        lblHint.Text = sHintchkOnValidationMethods
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    Private Sub chkSerializable_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkSerializable.Enter
        lblHint.Text = sHintchkSerializable
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdClose_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Enter
        lblHint.Text = sHintcmdClose
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    ''' <summary>
    ''' Creates the position store from the settings and environment stored by Init and restores the
    ''' window's saved position; OnClosing saves it again.
    ''' </summary>
    Private Sub StronglyTypedCollection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Mouse movement over the form's background schedules the default hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub chkNewFile_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkNewFile.Enter
        lblHint.Text = sHintchkNew
    End Sub

    ''' <summary>
    ''' Mouse moves over the new-file option schedule its hint like the other controls.
    ''' </summary>
    Private Sub chkNewFile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkNewFile.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkNew)
    End Sub


End Class
