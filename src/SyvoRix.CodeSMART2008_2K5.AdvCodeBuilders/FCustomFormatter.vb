' Shows a dialog in which the user picks a class name, an access modifier and a set of data types,
' then builds the source of a custom formatter class implementing IFormatProvider and
' ICustomFormatter in Visual Basic or C# and inserts it into the active Visual Studio document.
' Init must run first: it stores the DTE and settings objects, checks the insertion point and
' creates the ElemTypeCollection. GenerateCode then fills the lists for the chosen language, shows
' the form modally and, after an Insert click, passes the chosen types to CGenerateVBCode or
' CGenerateCSCode and writes their text inside one undo context. The keyed collection mirrors both
' list boxes and records which types are built in and which the user added; user-added names
' persist through CUserTypes under the HKCU settings key. Closing the form saves the modifier,
' checkbox states and user types, and hints reach lblHint at once on focus or 500 ms after mouse
' movement.
Imports EnvDTE
Imports System.Runtime.InteropServices

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Globals.Utils

''' <summary>
''' Every handler below shares the fields that Init fills in. GenerateCode sets m_oFormCollection to
''' Nothing once the dialog returns, so each use of the form needs a fresh Init followed by one
''' GenerateCode call.
''' </summary>
Friend Class FCustomFormatter
    Inherits System.Windows.Forms.Form

    'constants
    Const S_PROVIDE_YOUR_FORMAT1 As String = "Provide your own format implementation for the '"
    Const S_PROVIDE_YOUR_FORMAT2 As String = "' type here"
    ''' <summary>
    ''' Prefix of the plain comment that is placed above each generated per-type If block, followed
    ''' by the type name in single quotes.
    ''' </summary>
    Const S_CUSTOM_FORMAT_FOR_TYPE As String = "Custom format implementation for type: "

    ''' <summary>
    ''' Each summary/body pair below goes to GetXmlComment when XML comments are wanted, and only
    ''' the body goes to GetStdComment otherwise. The vbCrLf breaks make the body span several
    ''' comment lines.
    ''' </summary>
    Const S_ICUSTOMFORMATTER_FORMAT_SUMMARY As String = "Inherited from ICustomFormatter"
    Const S_ICUSTOMFORMATTER_FORMAT As String = "This method is inherited from the ICustomFormatter interface and is called" & vbCrLf & _
                                                "by StringBuilder's AppendFormat whenever this one needs to obtain the string" & vbCrLf & _
                                                "representation of an object."
    Const S_IFORMATPROVIDER_GETFORMAT_SUMMARY As String = "Inherited from IFormatProvider"
    Const S_IFORMATPROVIDER_GETFORMAT As String = "This method is inherited from the IFormatProvider interface and returns an" & vbCrLf & _
                                    "object that provides formatting services for the specified type"

    ''' <summary>
    ''' Subkey for every setting this dialog reads and writes; CUserTypes appends "\UserTypes" to it
    ''' for the stored user type names.
    ''' </summary>
    Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomFormatter"
    ''' <summary>
    ''' Only its length matters here: 8 characters. The default name "MyCustomFormatter" is shown
    ''' with characters 0 to 8 selected, so typing "Date" replaces "MyCustom" and leaves
    ''' "DateFormatter".
    ''' </summary>
    Const S_TYPE_HERE As String = "MyCustom"
    Const S_TEXTBOX_DEFAULT As String = "MyCustomFormatter"

    ''' <summary>
    ''' The DTE, add-in, both settings objects, the DbServer and the workspace are kept so they can
    ''' be handed on unchanged to the naming standards manager; m_dteMain also drives undo, fonts
    ''' and insertion.
    ''' </summary>
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings
    Private m_oDBServer As DbServer
    Private m_Workspace As DAO.Workspace

    ''' <summary>
    ''' Created in the Load handler rather than in Init, and saved and released in OnClosing.
    ''' </summary>
    Private m_oFormRestore As FormRestore 'used to manage last form dims

    ''' <summary>
    ''' Maps each type name, with its case kept exactly, to its ElemType. Contains and Item only
    ''' match a key spelled the same way.
    ''' </summary>
    Private m_oFormCollection As ElemTypeCollection

    'vars
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Enclosing class found by CheckInsertionPoint, or Nothing when the caret is not inside one.
    ''' Together with m_CodeNamespace it decides where the generated class lands.
    ''' </summary>
    Private m_CodeType As CodeType
    Private m_CodeNamespace As CodeNamespace
    ''' <summary>
    ''' Set to True only by the Insert button. GenerateCode reads it after ShowDialog returns to
    ''' decide whether anything is inserted.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' A count passed in by the caller; any value above zero makes Insert show a warning before the
    ''' dialog closes.
    ''' </summary>
    Private m_iTimes As Integer

    ''' <summary>
    ''' Fixed by GenerateCode. It chooses which duplicate test btnAdd_Click runs and which modifier
    ''' setting OnClosing saves.
    ''' </summary>
    Private m_eLanguageType As ELanguageType

    ''' <summary>
    ''' Holds the HTML help object that Init prepares and cmdHelp_Click uses.
    ''' </summary>
    Private m_oSupp As New CyvaTor.CSuppGlobal

    'user types
    Private oUserTypes As CUserTypes

#Region "form init"

    ''' <summary>
    ''' Builds only the designer controls. Lists, settings and the insertion target come later from
    ''' Init and GenerateCode.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns True when the active document has a usable insertion point and False otherwise. The
    ''' final Return Nothing converts to False in a Boolean function, and an enum or structure
    ''' target is refused with a message.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, ByVal oDBServer As DbServer, ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean
        'vars
        Dim oCodeType As CodeType = Nothing

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace
        ' Cleared here so a True value left over from an earlier showing cannot trigger an
        ' insertion.
        m_bOK = False

        'init help file
        m_oSupp.InitHtmlHelp()

        'get settings
        With m_oAppSettings_HKCU
            ' Both checkboxes default to checked when nothing is stored yet; OnClosing writes them
            ' back as 1 or 0.
            Me.chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            Me.chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With

        'instantiate user types
        oUserTypes = New CUserTypes(10, m_oAppSettings_HKCU, S_REG_KEY)

        'check that a code window is open and that the insertion point is valid
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, m_CodeNamespace, True, False, True) Then

            ' When the caret is outside any type, oCodeType stays Nothing and m_CodeType is left
            ' empty, so insertion falls back to the namespace end or the caret line.
            If Not oCodeType Is Nothing Then
                Select Case oCodeType.Kind
                    ' Enum and structure bodies are refused because a nested class cannot be
                    ' placed there.
                    Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                        Return False
                End Select

                m_CodeType = oCodeType
            End If

            'set button status
            Me.btnRemove.Enabled = (Me.lstTypes.Items.Count > 0)

            'create new formatting list
            m_oFormCollection = New ElemTypeCollection()

            ' The collection must exist before GenerateCode runs, because that method adds entries
            ' to it without creating it.
            Return True
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Prepares the lists for one language, runs the dialog modally, then generates and inserts the
    ''' code. Form controls can still be read after ShowDialog returns, because a modal form that
    ''' closes is hidden, not disposed.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
        'inits
        m_eLanguageType = eeLanguageType

        Select Case m_eLanguageType
            Case ELanguageType.eltVBasic

                'set up modifier list
                With Me.cmbModifier.Items
                    .Clear()
                    .Add("Private")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Public")
                    .Add("NotInheritable")
                End With
                ' Restores the saved modifier index. The default 3 selects "Public" here and
                ' "public" in the C# list, since both lists keep the same order.
                Me.cmbModifier.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 3)

                'set up types list
                With Me.lstAvailableTypes.Items
                    ' Each built-in type goes into the list and also into the collection with
                    ' CanDelete False, which keeps llbDel disabled while it is selected.
                    .Clear()
                    .Add("Boolean")
                    Dim oBooleanElemType As New ElemType
                    oBooleanElemType.Name = "Boolean" : oBooleanElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Boolean", oBooleanElemType)
                    .Add("Byte")
                    Dim oByteElemType As New ElemType
                    oByteElemType.Name = "Byte" : oByteElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Byte", oByteElemType)
                    .Add("Char")
                    Dim oCharElemType As New ElemType
                    oCharElemType.Name = "Char" : oCharElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Char", oCharElemType)
                    .Add("Date")
                    Dim oDateElemType As New ElemType
                    oDateElemType.Name = "Date" : oDateElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Date", oDateElemType)
                    .Add("Decimal")
                    Dim oDecimalElemType As New ElemType
                    oDecimalElemType.Name = "Decimal" : oDecimalElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Decimal", oDecimalElemType)
                    .Add("Double")
                    Dim oDoubleElemType As New ElemType
                    oDoubleElemType.Name = "Double" : oDoubleElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Double", oDoubleElemType)
                    .Add("Integer")
                    Dim oIntegerElemType As New ElemType
                    oIntegerElemType.Name = "Integer" : oIntegerElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Integer", oIntegerElemType)
                    .Add("Long")
                    Dim oLongElemType As New ElemType
                    oLongElemType.Name = "Long" : oLongElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Long", oLongElemType)
                    .Add("Object")
                    Dim oObjElemType As New ElemType
                    oObjElemType.Name = "Object" : oObjElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Object", oObjElemType)
                    .Add("Single")
                    Dim oSingleElemType As New ElemType
                    oSingleElemType.Name = "Single" : oSingleElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Single", oSingleElemType)
                    .Add("Short")
                    Dim oShortElemType As New ElemType
                    oShortElemType.Name = "Short" : oShortElemType.CanDelete = False
                    Me.m_oFormCollection.Add("Short", oShortElemType)
                    .Add("String")
                    Dim oStringElemType As New ElemType
                    oStringElemType.Name = "String" : oStringElemType.CanDelete = False
                    Me.m_oFormCollection.Add("String", oStringElemType)

                    'add user types
                    oUserTypes.GetFromRegistry()
                    ' Adds the stored user types from slots 1 to 10, skipping empty slots and
                    ' names already present as keys. For example, a stored "Point" is added but a
                    ' stored "Integer" is skipped. A stored "integer" would still be added,
                    ' because key matching is case-sensitive.
                    For iIndex As Integer = 1 To 10
                        If oUserTypes.Item(iIndex).Length > 0 AndAlso Not Me.m_oFormCollection.Contains(oUserTypes.Item(iIndex)) Then
                            Me.lstAvailableTypes.Items.Add(oUserTypes.Item(iIndex))
                            Dim oElemType As New ElemType
                            oElemType.Name = oUserTypes.Item(iIndex)
                            oElemType.CanDelete = True
                            Me.m_oFormCollection.Add(oUserTypes.Item(iIndex), oElemType)
                        End If
                    Next
                    ' Preselecting Object raises SelectedIndexChanged, which sets llbDel for that
                    ' built-in entry.
                    Me.lstAvailableTypes.SelectedIndex = .IndexOf("Object")
                End With

                'update checkbox labels
                Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"

            ' Mirrors the Visual Basic branch with C# keywords, including the unsigned and
            ' signed-byte keywords that have no entry in the list above.
            Case ELanguageType.eltCSharp
                'set up modifier list
                With Me.cmbModifier.Items
                    .Clear()
                    .Add("private")
                    .Add("internal")
                    .Add("protected")
                    .Add("public")
                    .Add("sealed")
                End With
                ' The C# modifier index is stored under its own value name, so each language keeps
                ' its own default.
                Me.cmbModifier.SelectedIndex = m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 3)

                'set up types lists
                With Me.lstAvailableTypes.Items
                    .Clear()
                    .Add("bool")
                    Dim oBooleanElemType As New ElemType
                    oBooleanElemType.Name = "bool" : oBooleanElemType.CanDelete = False
                    Me.m_oFormCollection.Add("bool", oBooleanElemType)
                    .Add("byte")
                    Dim oByteElemType As New ElemType
                    oByteElemType.Name = "byte" : oByteElemType.CanDelete = False
                    Me.m_oFormCollection.Add("byte", oByteElemType)
                    .Add("char")
                    Dim oCharElemType As New ElemType
                    oCharElemType.Name = "char" : oCharElemType.CanDelete = False
                    Me.m_oFormCollection.Add("char", oCharElemType)
                    .Add("decimal")
                    Dim oDecimalElemType As New ElemType
                    oDecimalElemType.Name = "decimal" : oDecimalElemType.CanDelete = False
                    Me.m_oFormCollection.Add("decimal", oDecimalElemType)
                    .Add("double")
                    Dim oDoubleElemType As New ElemType
                    oDoubleElemType.Name = "double" : oDoubleElemType.CanDelete = False
                    Me.m_oFormCollection.Add("double", oDoubleElemType)
                    .Add("float")
                    Dim oSingleElemType As New ElemType
                    oSingleElemType.Name = "float" : oSingleElemType.CanDelete = False
                    Me.m_oFormCollection.Add("float", oSingleElemType)
                    .Add("int")
                    Dim oIntegerElemType As New ElemType
                    oIntegerElemType.Name = "int" : oIntegerElemType.CanDelete = False
                    Me.m_oFormCollection.Add("int", oIntegerElemType)
                    .Add("long")
                    Dim oLongElemType As New ElemType
                    oLongElemType.Name = "long" : oLongElemType.CanDelete = False
                    Me.m_oFormCollection.Add("long", oLongElemType)
                    .Add("object")
                    Dim oObjElemType As New ElemType
                    oObjElemType.Name = "object" : oObjElemType.CanDelete = False
                    Me.m_oFormCollection.Add("object", oObjElemType)
                    .Add("sbyte")
                    Dim oSByteElemType As New ElemType
                    oSByteElemType.Name = "sbyte" : oSByteElemType.CanDelete = False
                    Me.m_oFormCollection.Add("sbyte", oSByteElemType)
                    .Add("short")
                    Dim oShortElemType As New ElemType
                    oShortElemType.Name = "short" : oShortElemType.CanDelete = False
                    Me.m_oFormCollection.Add("short", oShortElemType)
                    .Add("string")
                    Dim oStringElemType As New ElemType
                    oStringElemType.Name = "string" : oStringElemType.CanDelete = False
                    Me.m_oFormCollection.Add("string", oStringElemType)
                    .Add("uint")
                    Dim oUintElemType As New ElemType
                    oUintElemType.Name = "uint" : oUintElemType.CanDelete = False
                    Me.m_oFormCollection.Add("uint", oUintElemType)
                    .Add("ulong")
                    Dim oUlongElemType As New ElemType
                    oUlongElemType.Name = "ulong" : oUlongElemType.CanDelete = False
                    Me.m_oFormCollection.Add("ulong", oUlongElemType)
                    .Add("ushort")
                    Dim oUshortElemType As New ElemType
                    oUshortElemType.Name = "ushort" : oUshortElemType.CanDelete = False
                    Me.m_oFormCollection.Add("ushort", oUshortElemType)

                    'add user types
                    oUserTypes.GetFromRegistry()
                    For iIndex As Integer = 1 To 10
                        If oUserTypes.Item(iIndex).Length > 0 AndAlso Not Me.m_oFormCollection.Contains(oUserTypes.Item(iIndex)) Then
                            Me.lstAvailableTypes.Items.Add(oUserTypes.Item(iIndex))
                            Dim oElemType As New ElemType
                            oElemType.Name = oUserTypes.Item(iIndex)
                            oElemType.CanDelete = True
                            Me.m_oFormCollection.Add(oUserTypes.Item(iIndex), oElemType)
                        End If
                    Next

                    ' The C# list is searched for the lower-case "object" keyword that was added
                    ' above.
                    Me.lstAvailableTypes.SelectedIndex = .IndexOf("object")
                End With

                'update checkbox labels
                Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"

            ' For other languages both lists keep whatever they held, and the code generated after
            ' the dialog is an empty string.
            Case ELanguageType.eltOther
                'unsupported

        End Select

        'clear types to format list
        Me.lstTypes.Items.Clear()

        'show dialog
        Me.ShowDialog()

        'clear collection
        Me.m_oFormCollection.Clear()
        ' After this line no handler can reach the collection. Any list click that arrives now
        ' fails inside its own Try block.
        Me.m_oFormCollection = Nothing

        ' Cancel, or closing the window without Insert, leaves the document untouched.
        If Not Me.m_bOK Then Exit Sub

        'generate code
        Dim sCode As String = ""
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                ' The generator keeps a reference to lstTypes.Items, so the list order becomes the
                ' order of the generated per-type blocks.
                Dim oGV As New CGenerateVBCode(Me.cmbModifier.Text, Me.txtClassName.Text, Me.lstTypes.Items)
                sCode = oGV.GetCode(Me.chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked, GetDataTypeForComment())

            Case ELanguageType.eltCSharp
                ' Only the C# generator gets the indent from GetCSIndent, which it uses for the
                ' region lines around the class.
                Dim oGC As New CGenerateCSCode(Me.cmbModifier.Text, Me.txtClassName.Text, Me.lstTypes.Items, GetCSIndent(Me.m_CodeType, Me.m_CodeNamespace))
                sCode = oGC.GetCode(Me.chkEncloseTheInsertedTextInARegion.Checked, Me.chkGenerateComments.Checked, GetDataTypeForComment())

            Case ELanguageType.eltOther
                sCode = ""
        End Select

        'do insertion
        Try
            ' All edits between Open and the Close in Finally form one undo step named after the
            ' class. Any failure during insertion is reported, and the context is still closed.
            m_dteMain.UndoContext.Open("Insert custom formatter class: " & Me.txtClassName.Text, False)

            Dim epEditPtNew As EditPoint
            Dim epEditPtRestore As EditPoint
            Dim iOriginalLine As Integer

            ' The anchor is the end of the enclosing type body if there is one, otherwise the end
            ' of the namespace, otherwise the start of the caret line.
            If Not m_CodeType Is Nothing Then
                epEditPtRestore = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ElseIf Not m_CodeNamespace Is Nothing Then
                epEditPtRestore = m_CodeNamespace.EndPoint.CreateEditPoint
            Else
                epEditPtRestore = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                epEditPtRestore.StartOfLine()
            End If
            ' Remembers the anchor line so the restore point can be put back at the first line of
            ' the inserted block after the insert.
            iOriginalLine = epEditPtRestore.Line

            ' A separate edit point advances through the insertion and ends after the new text,
            ' while the restore point is reset to the start.
            epEditPtNew = epEditPtRestore.CreateEditPoint 'create insertion point

            ' Both languages insert the same way at the start of the anchor line; for other
            ' languages nothing is inserted.
            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    epEditPtNew.StartOfLine()
                    epEditPtNew.Insert(sCode)

                Case ELanguageType.eltVBasic
                    epEditPtNew.StartOfLine()
                    epEditPtNew.Insert(sCode)

                Case ELanguageType.eltOther
                    'unsupported

            End Select

            'restore insertion point
            epEditPtRestore.MoveToLineAndOffset(iOriginalLine, 1)
            ' The generated text has no indentation of its own, so SmartFormat over the span from
            ' the block start to the end point applies the editor's formatting.
            epEditPtRestore.SmartFormat(epEditPtNew)

            'make sure that the current line is visible

            Dim tsTextSel As TextSelection = Me.m_TextDoc.Selection
            ' Moves the caret to the first inserted line and centres it in the pane.
            tsTextSel.MoveToLineAndOffset(iOriginalLine, 1, False)
            tsTextSel.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

        Catch ex As Exception
            ' Any failure during the edits is shown to the user, and the Finally block still
            ' closes the undo context.
            ExceptionMessage("Exception while inserting the custom formatter class.", ex)
        Finally
            m_dteMain.UndoContext.Close()
        End Try
    End Sub
#End Region

#Region "action - insert"
    ''' <summary>
    ''' Closes the dialog with m_bOK set to True once the class name passes validation; GenerateCode
    ''' does the actual insertion afterwards.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Try
            ' An invalid name puts focus back in the text box and keeps the dialog open. An
            ' exception raised during validation is ignored, and the insertion goes ahead.
            If Not ControlTextIsValid(Me.txtClassName.Text, True) Then Me.txtClassName.Focus() : Exit Sub
        Catch
        End Try

        Dim oSupp As New CyvaTor.CSuppGlobal

        'Evaluation
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Me.m_bOK = True
        Me.Close()
    End Sub
#End Region

#Region "action - cancel"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Keeps m_bOK False so GenerateCode returns without editing the document.
        Me.m_bOK = False
        Me.Close()
    End Sub
#End Region

#Region "enable insert button if valid"
    Private Sub txtClassName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        ' Insert needs a non-blank name and at least one chosen type, and Add needs a non-blank
        ' name and at least one available type. These same rules are repeated after every add and
        ' remove.
        Me.cmdInsert.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstTypes.Items.Count > 0))
        Me.btnAdd.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstAvailableTypes.Items.Count > 0))
    End Sub
#End Region

#Region "action - help"
    ''' <summary>
    ''' Shows the topic for this dialog through the help object prepared in Init; errors are
    ''' reported, not raised.
    ''' </summary>
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_FormatterClass.htm")
        Catch w As Exception
            ExceptionMessage("Exception while looking for help.", w)
        End Try
    End Sub
#End Region

#Region "add, remove types from formatting list"
    ''' <summary>
    ''' Moves the selected available type into lstTypes, marks its ElemType as ToFormat, and then
    ''' reselects a neighbour in the list it left.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            'inits
            Dim iCtr As Integer
            Dim iNewSel As Integer
            Dim oElemType As ElemType

            'check for duplicates
            For iCtr = 0 To lstTypes.Items.Count - 1
                'standard format string also available in VB since we used the same .NET methods
                If Me.m_eLanguageType = ELanguageType.eltVBasic Then
                    ' The comparison trims and lower-cases both sides, so "Date " and "date" count
                    ' as the same type; a duplicate ends the handler without any message. For
                    ' other languages no duplicate test runs.
                    If CType(lstTypes.Items(iCtr), String).Trim.ToLower.Equals(lstAvailableTypes.Text.Trim.ToLower) Then
                        Exit Sub
                    End If
                End If
                If Me.m_eLanguageType = ELanguageType.eltCSharp Then
                    If CType(lstTypes.Items(iCtr), String).Trim.ToLower.Equals(lstAvailableTypes.Text.Trim.ToLower) Then
                        Exit Sub
                    End If
                End If
            Next

            'get current selection index
            Dim iSelIdx As Integer = Me.lstAvailableTypes.SelectedIndex
            Dim iItemCount As Integer = Me.lstAvailableTypes.Items.Count

            ' Picks the next selection before removal. With 5 items and index 4 (the last)
            ' selected, the new index is 3; with index 2 selected it stays 2, which then points at
            ' the item that followed. With no selection, iNewSel keeps its default of 0.
            If iSelIdx >= 0 Then
                If (iSelIdx >= 0) And (iSelIdx < (iItemCount - 1)) Then
                    iNewSel = iSelIdx
                ElseIf iSelIdx = (iItemCount - 1) Then
                    iNewSel = iSelIdx - 1
                End If

                oElemType = New ElemType

                'update formatting list
                oElemType = m_oFormCollection.Item(Me.lstAvailableTypes.Text)
                ' The flag is set on the ElemType stored in the collection, so the change is seen
                ' through every later lookup of that name.
                oElemType.ToFormat = True

                'update types listbox
                Me.lstTypes.Items.Add(Me.lstAvailableTypes.Text)

                'update available types listbox
                Me.lstAvailableTypes.Items.RemoveAt(iSelIdx)

            End If

            ' If the new index is out of range the first item is selected. An empty list disables
            ' llbDel because nothing remains to delete.
            iItemCount = Me.lstAvailableTypes.Items.Count
            If iItemCount > 0 Then
                If (iNewSel >= 0) AndAlso (iNewSel < iItemCount) Then
                    Me.lstAvailableTypes.SelectedIndex = iNewSel
                Else
                    Me.lstAvailableTypes.SelectedIndex = 0
                End If
            Else
                Me.llbDel.Enabled = False
            End If

            Me.btnRemove.Enabled = (Me.lstTypes.Items.Count > 0)
            Me.btnAdd.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstAvailableTypes.Items.Count > 0))
            Me.cmdInsert.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstTypes.Items.Count > 0))

            ' Focus stays on the available list while it has items, so repeated Enter or
            ' double-click keeps adding types.
            If Me.lstAvailableTypes.Items.Count > 0 Then
                Me.lstAvailableTypes.Focus()
            Else
                Me.lstTypes.Focus()
            End If

            oElemType = Nothing

        Catch ex As Exception
            ExceptionMessage("Exception while setting new types to format.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected chosen type to the available list and clears its ToFormat flag. The
    ''' type is appended at the end of that list, not put back in its former position.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim oElemType As ElemType
        Dim sSelectedType As String = ""

        Try
            Dim iSelDel As Integer
            Dim iNewSelection As Integer
            Dim iItemCount As Integer = Me.lstTypes.Items.Count
            ' The selected text is the lookup key, so it must match the collection key exactly.
            sSelectedType = Me.lstTypes.Text

            'get current selection index
            iSelDel = lstTypes.SelectedIndex

            If iSelDel >= 0 Then
                'select after deletion
                If (iSelDel >= 0) And (iSelDel < iItemCount - 1) Then
                    iNewSelection = iSelDel
                ElseIf iSelDel = (iItemCount - 1) Then
                    iNewSelection = iSelDel - 1
                End If

                oElemType = New ElemType
                ' The name added back comes from ElemType.Name, which for every entry equals its
                ' key.
                oElemType = m_oFormCollection.Item(sSelectedType)
                oElemType.ToFormat = False

                'update formatting list
                Me.lstTypes.Items.RemoveAt(iSelDel)

                'update list of available types
                Me.lstAvailableTypes.Items.Add(oElemType.Name)
            End If

            iItemCount = lstTypes.Items.Count
            If iItemCount > 0 Then
                'select new item after deletion
                If (iNewSelection >= 0) AndAlso (iNewSelection < iItemCount) Then
                    Me.lstTypes.SelectedIndex = iNewSelection
                Else
                    Me.lstTypes.SelectedIndex = 0
                End If
            End If

            ' Remove stays enabled only while something is both present and selected.
            Me.btnRemove.Enabled = ((iItemCount > 0) AndAlso (Me.lstTypes.SelectedIndex >= 0))
            Me.btnAdd.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstAvailableTypes.Items.Count > 0))
            Me.cmdInsert.Enabled = ((Me.txtClassName.Text.Trim.Length > 0) And (Me.lstTypes.Items.Count > 0))

            ' Focus stays on the chosen list while it has items, so repeated double-clicks keep
            ' removing types.
            If Me.lstTypes.Items.Count > 0 Then
                Me.lstTypes.Focus()
            Else
                Me.lstAvailableTypes.Focus()
            End If

            oElemType = Nothing

        Catch ex As Exception
            ExceptionMessage("Exception while removing types from formatting list.", ex)
        End Try

    End Sub
#End Region

#Region "get name for generated item and header for XML comments"
    ''' <summary>
    ''' On focus the hint is shown at once, without the timer delay. The selection rule matches the
    ''' Load handler: only "MyCustom" is selected while the default name is unchanged, and the whole
    ''' text otherwise.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClassName.Enter
        Me.lblHint.Text = sHinttxtClassName

        With Me.txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub
#End Region

#Region " DoubleClick events "
    Private Sub lstAvailableTypes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.DoubleClick
        ' Double-clicking an available type acts like the Add button.
        Me.btnAdd_Click(sender, e)
    End Sub

    Private Sub lstTypes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.DoubleClick
        ' Double-clicking a chosen type acts like the Remove button.
        Me.btnRemove_Click(sender, e)
    End Sub
#End Region

#Region "save settings on close"
    ''' <summary>
    ''' Runs on every close, whether from Insert, Cancel or the window's close box. Each save step
    ''' has its own Try block, so one failure does not skip the later ones.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        'dispose of hint timer
        If Not Me.oTmrDelayedHint Is Nothing Then
            Try
                Me.oTmrDelayedHint.Stop()
            Catch
            End Try
            ' The timer is stopped and dropped first so a pending Elapsed cannot update lblHint
            ' while the form closes.
            Me.oTmrDelayedHint = Nothing
        End If

        Try
            Me.m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        ' Released here; the Load handler creates a new one if the form is shown again.
        Me.m_oFormRestore = Nothing

        If Not Me.m_oAppSettings_HKCU Is Nothing Then
            Try
                With Me.m_oAppSettings_HKCU
                    ' The modifier index is stored under the name for the current language; for
                    ' other languages no modifier is saved.
                    Select Case Me.m_eLanguageType
                        Case ELanguageType.eltVBasic
                            .SaveSetting(S_REG_KEY, "VBModifier", Me.cmbModifier.SelectedIndex)
                        Case ELanguageType.eltCSharp
                            .SaveSetting(S_REG_KEY, "CSModifier", Me.cmbModifier.SelectedIndex)
                    End Select
                    ' Stored as 1 or 0, which Init reads back into the checkboxes.
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
                End With
            Catch
            End Try
        End If

        Try
            'save user types
            oUserTypes.SaveToRegistry()
        Catch
        End Try

        'call inherited event
        Try
            ' The base call comes last, so every save runs before the CancelEventArgs is handled
            ' further.
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub
#End Region

#Region "adjust controls when selection changes"
    Private Sub lstTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.SelectedIndexChanged
        ' Errors are ignored here so a selection change can never raise an exception to the user.
        On Error Resume Next
        Me.btnRemove.Enabled = ((Me.lstTypes.Items.Count > 0) AndAlso (Me.lstTypes.SelectedIndex >= 0))
    End Sub
#End Region

#Region "form proper"
    ''' <summary>
    ''' Restores the form's saved position before setting the default class name and selecting its
    ''' "MyCustom" prefix.
    ''' </summary>
    Private Sub FCustomFormatter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'inits
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)

        'get last dims
        m_oFormRestore.GetPosition(Me)

        With Me.txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With

    End Sub
#End Region

#Region "get type to create comment for"
    Private Function GetDataTypeForComment() As String
        'inits
        Dim i As Integer
        Dim sTypes As String = ""

        sTypes &= "Data types this class formats:" & vbCrLf

        For i = 0 To Me.lstTypes.Items.Count - 1
            sTypes &= "    TODO: Detail how this class formats the '" & CType(Me.lstTypes.Items(i), String).Trim & "' data type here" & vbCrLf
        Next

        Return sTypes

    End Function
#End Region

#Region "common property settings"
#Region "get"
#Region "modifier"
    ''' <summary>
    ''' Focus handlers like this one write their hint straight to lblHint. The MouseMove handlers in
    ''' the tooltip region go through the delayed timer instead.
    ''' </summary>
    Private Sub cmbModifier_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbModifier.Enter
        Me.lblHint.Text = sHintcmbModifier
    End Sub
#End Region

#Region "available types list"
    Private Sub lstAvailableTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.Enter
        Me.lblHint.Text = sHintlstAvailableTypes
    End Sub
#End Region

#Region "types to format list"
    Private Sub lstTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.Enter
        Me.lblHint.Text = sHintlstTypes
    End Sub
#End Region

#Region "Add"
    Private Sub btnAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Enter
        Me.lblHint.Text = sHintbtnAdd
    End Sub
#End Region

#Region "Remove"
    Private Sub btnRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Enter
        Me.lblHint.Text = sHintbtnRemove
    End Sub
#End Region

#Region "generate comments"
    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        Me.lblHint.Text = sHintchkGenerateComments
    End Sub
#End Region

#Region "enclose insertion text in region"
    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        Me.lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub
#End Region

#Region "help"
    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        Me.lblHint.Text = sHintcmdHelp
    End Sub
#End Region

#Region "cancel"
    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        Me.lblHint.Text = sHintcmdCancel
    End Sub
#End Region

#Region "insert"
    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        Me.lblHint.Text = sHintcmdInsert
    End Sub
#End Region

#End Region
#End Region

#Region "add, remove user types"
    ''' <summary>
    ''' Asks for a new type name and adds it to the available list, the collection and the front of
    ''' the user type slots.
    ''' </summary>
    Private Sub llbNew_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbNew.LinkClicked
        Dim sType As String = ""

        Try
            sType = InputBox("Add new type:", "CodeSMART", "")

            ' InputBox returns an empty string when cancelled, so cancelling changes nothing.
            If sType.Length = 0 Then Return

            ' The duplicate test matches case exactly and covers the types in both lists.
            If m_oFormCollection.Contains(sType) Then
                MsgBox("Type already exists.")
                Return
            End If

            ' Marked as deletable so llbDel is enabled while this entry is selected.
            Dim oElemType As New ElemType
            oElemType.Name = sType
            oElemType.CanDelete = True
            m_oFormCollection.Add(sType, oElemType)

            Me.lstAvailableTypes.Items.Add(sType)
            Me.lstAvailableTypes.SelectedIndex = Me.lstAvailableTypes.Items.IndexOf(sType)
            ' The name goes to slot 1. If all slots are full, the oldest stored name drops out of
            ' slot 10, although it stays in the current lists until the dialog closes.
            oUserTypes.Add(sType)
        Catch ex As Exception
            ExceptionMessage("Exception while adding types to list.", ex)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, removes the selected user type from the available list, the collection
    ''' and the user type slots. A built-in type passes the confirmation but is left in place.
    ''' </summary>
    Private Sub llbDel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbDel.LinkClicked
        Dim oElemType As ElemType
        Dim sSelectedType As String = ""

        Try
            Dim iSelDel As Integer
            Dim iNewSelection As Integer
            Dim iItemCount As Integer = Me.lstAvailableTypes.Items.Count
            sSelectedType = Me.lstAvailableTypes.Text

            ' Empty text means nothing is selected in the available list.
            If sSelectedType.Length = 0 Then Return

            'get current selection index
            iSelDel = lstAvailableTypes.SelectedIndex

            If iSelDel >= 0 Then
                'select after deletion
                If (iSelDel >= 0) And (iSelDel < iItemCount - 1) Then
                    iNewSelection = iSelDel
                ElseIf iSelDel = (iItemCount - 1) Then
                    iNewSelection = iSelDel - 1
                End If

                'confirm delete
                If MsgBox("Do you want to delete the '" + sSelectedType + "' item?", MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Ok Then
                    oElemType = New ElemType
                    oElemType = m_oFormCollection.Item(sSelectedType)
                    If oElemType.CanDelete = True Then
                        oElemType.Deleted = True
                        ' Removing the key lets a type with the same name be added again through
                        ' llbNew.
                        m_oFormCollection.Remove(sSelectedType)

                        'update formatting list
                        Me.lstAvailableTypes.Items.RemoveAt(Me.lstAvailableTypes.SelectedIndex)

                        'remove from user types
                        oUserTypes.Remove(sSelectedType)
                    End If
                End If

            End If

            ' Reselects a neighbour using the same rule as the Add and Remove buttons, then
            ' returns focus to the available list.
            iItemCount = lstAvailableTypes.Items.Count
            If iItemCount > 0 Then
                If (iNewSelection >= 0) AndAlso (iNewSelection < iItemCount) Then
                    Me.lstAvailableTypes.SelectedIndex = iNewSelection
                Else
                    Me.lstAvailableTypes.SelectedIndex = 0
                End If
            End If


            Me.lstAvailableTypes.Focus()

            oElemType = Nothing

        Catch ex As Exception
            ExceptionMessage("Exception while removing types from list.", ex)
        End Try

    End Sub

#Region "hints for add - delete links"
    Private Sub llbNew_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbNew.Enter
        Me.lblHint.Text = sHintllbNew
    End Sub

    Private Sub llbDel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDel.Enter
        Me.lblHint.Text = sHintllbDel
    End Sub
#End Region

#End Region

#Region "adjust delete button availability when available types selection changes"

    ''' <summary>
    ''' Enables llbDel only when the selected entry is a user type. Any error during the lookup is
    ''' ignored by On Error Resume Next.
    ''' </summary>
    Private Sub lstAvailableTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.SelectedIndexChanged
        Dim oElemType As ElemType
        Dim sSelectedType As String = ""

        On Error Resume Next
        sSelectedType = Me.lstAvailableTypes.Text

        If sSelectedType.Length = 0 Then Return

        oElemType = New ElemType
        oElemType = m_oFormCollection.Item(sSelectedType)

        If Not oElemType.CanDelete Then
            Me.llbDel.Enabled = False
        Else
            Me.llbDel.Enabled = True
        End If

        oElemType = Nothing

    End Sub

#End Region

#Region "class init"
    ''' <summary>
    ''' MyBase.OnLoad raises Load first, so position and default name are set before fonts and
    ''' hints.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        'call inherited event
        MyBase.OnLoad(e)

        SetControlFont(Me.txtClassName, m_dteMain)
        SetControlFont(Me.lstAvailableTypes, m_dteMain)
        SetControlFont(Me.lstTypes, m_dteMain)

        ' Hint texts exist only from here on; focus or mouse events before this point would show
        ' Nothing.
        SetHintVariables()
        ' Passing -1 for both coordinates always passes ShowDescription, so the default hint is
        ' scheduled to appear after the timer delay.
        ClearDescription(-1, -1)
    End Sub
#End Region


#Region " naming standards support "
    '----------------------------------------------------------------------
    ' Opens the naming standards dialog.
    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            ' The manager receives the same DTE, settings, server and workspace objects that Init
            ' stored.
            Dim oSM As New Standards.StandardsManager(Me.m_dteMain, Me.m_addinMain, Me.m_oAppSettings_HKCU, _
                                                                           Me.m_oAppSettings_HKLM, Me.m_oDBServer, Me.m_Workspace)
            oSM.ShowManager()
            oSM = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        Me.lblHint.Text = sHintbtnStandards
    End Sub
#End Region


#Region "helper class to generate code for C#"
    ''' <summary>
    ''' Produces the C# text of the formatter class without indentation. Only the optional region
    ''' lines use the caller's indent, and SmartFormat indents the rest after insertion.
    ''' </summary>
    Private Class CGenerateCSCode

        'storage
        Private sModifier As String = ""
        Private sClassName As String = ""
        Private ListItems As ListBox.ObjectCollection
        ''' <summary>
        ''' Indent for the region directives, obtained by GenerateCode from GetCSIndent for the
        ''' target type or namespace.
        ''' </summary>
        Private sCSIndent As String = ""

        'class init
        Public Sub New(ByVal Modifier As String, ByVal ClassName As String, ByVal colItems As ListBox.ObjectCollection, ByVal CSIndent As String)
            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
            sCSIndent = CSIndent
        End Sub

        'get the code
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, ByVal DataTypeForComment As String) As String
            'inits
            Dim s As String = ""

            ' The generated GetFormat returns the formatter itself when asked for ICustomFormatter
            ' and otherwise defers to the current thread's culture. Format first sets s from
            ' IFormattable.ToString or plain ToString, then appends the per-type blocks, which can
            ' return their own text. IIf evaluates both of its arguments, so both comment helpers
            ' run each time and only one result is used.
            s = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, False), "")) & _
                    "" & sModifier & " class " & sClassName & " : IFormatProvider, ICustomFormatter" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, False), GetStdComment(S_IFORMATPROVIDER_GETFORMAT, False))) & _
                    "public object GetFormat(Type formatType)" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "if (formatType == typeof(ICustomFormatter)) return this;" & Environment.NewLine & _
                    Environment.NewLine & _
                    "return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType);" & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, False), GetStdComment(S_ICUSTOMFORMATTER_FORMAT, False))) & _
                    "public string Format(string formatString, object arg, IFormatProvider formatProvider)" & Environment.NewLine & _
                    "{" & Environment.NewLine & _
                    "string s;" & Environment.NewLine & _
                    "IFormattable formattable = arg as IFormattable;" & Environment.NewLine & _
                    Environment.NewLine & _
                    "if (formattable == null) s = arg.ToString();" & Environment.NewLine & _
                    "else s = formattable.ToString(formatString, formatProvider);" & Environment.NewLine & _
                    GetDataTypeCode() & Environment.NewLine & _
                    "return s;" & Environment.NewLine & _
                    "}" & Environment.NewLine & _
                    Environment.NewLine & _
                    "}" & Environment.NewLine
            ' Wraps the whole class in a region named after it, using the C# indent.
            If EncloseInRegion = True Then
                s = ApplyRegion(s, "'" & sClassName & "' custom formatter class", ELanguageType.eltCSharp, sCSIndent) & _
                    Environment.NewLine
            Else
                s &= Environment.NewLine
            End If

            Return s
        End Function

        'helper function: get standard function to format type(s)
        Private Function GetDataTypeCode() As String
            'inits
            Dim iCtr As Integer
            Dim sRet As String = ""
            Dim sAct As String = ""
            Dim sDataType As String = ""
            Dim s As String = ""

            For iCtr = 0 To Me.ListItems.Count - 1
                sDataType = CType(ListItems(iCtr), String).Trim

                sAct = Environment.NewLine & _
                        GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sDataType & "'", False) & _
                        "if (arg.GetType() == typeof(" & sDataType & ")) " & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "// TODO: Provide your own format implementation for the '" & sDataType & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                        "return s;" & Environment.NewLine & _
                        "}" & Environment.NewLine

                'append text
                sRet &= sAct
            Next
            s = sRet

            Return s
        End Function

    End Class

#End Region

#Region "helper class to generate code for VB.NET"

    ''' <summary>
    ''' Produces the Visual Basic text of the same formatter class as CGenerateCSCode. The VB text
    ''' needs no indent argument, because ApplyRegion gets an empty indent here.
    ''' </summary>
    Private Class CGenerateVBCode

        'storage
        Private sModifier As String = ""
        Private sClassName As String = ""
        Private ListItems As ListBox.ObjectCollection

        'class init
        Public Sub New(ByVal Modifier As String, ByVal ClassName As String, ByVal colItems As ListBox.ObjectCollection)
            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
        End Sub

        'get the code
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean, ByVal DataTypeForComment As String) As String
            'inits
            Dim s As String

            ' Mirrors the C# layout with Implements clauses and line continuations. The
            ' class-level XML comment appears only when requested, while both methods always get
            ' an XML comment or a plain one.
            s = Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, True), "")) & _
                    "" & sModifier & " Class " & sClassName & Environment.NewLine & _
                    "Implements IFormatProvider, ICustomFormatter" & Environment.NewLine & _
                    Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, True), GetStdComment(S_IFORMATPROVIDER_GETFORMAT, True))) & _
                    "Public Function GetFormat (ByVal formatType as Type) as Object _" & Environment.NewLine & _
                    "       Implements IFormatProvider.GetFormat" & Environment.NewLine & _
                    Environment.NewLine & _
                    "If formatType Is GetType(ICustomFormatter) Then return Me" & Environment.NewLine & _
                    Environment.NewLine & _
                    "Return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType)" & Environment.NewLine & _
                    Environment.NewLine & _
                    "End Function" & Environment.NewLine & _
                    Environment.NewLine & _
                    CStr(IIf(GenerateXmlComments, GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, True), GetStdComment(S_ICUSTOMFORMATTER_FORMAT, True))) & _
                    "Public Function Format(ByVal formatString as String, ByVal arg as Object, ByVal formatProvider as IFormatProvider) as String _" & Environment.NewLine & _
                    "       Implements ICustomFormatter.Format" & Environment.NewLine & _
                    Environment.NewLine & _
                    "Dim s As String" & Environment.NewLine & _
                    Environment.NewLine & _
                    "If TypeOf arg Is IFormattable Then" & Environment.NewLine & _
                    "s = DirectCast(arg, IFormattable).ToString(formatString, formatProvider)" & Environment.NewLine & _
                    "Else" & Environment.NewLine & _
                    "s = arg.ToString()" & Environment.NewLine & _
                    "End If" & Environment.NewLine & _
                    GetDataTypeCode() & Environment.NewLine & _
                    "End Function" & Environment.NewLine & _
                    Environment.NewLine & _
                    "End Class" & Environment.NewLine
            ' The region indent is empty for Visual Basic; SmartFormat indents the block after
            ' insertion.
            If EncloseInRegion = True Then
                s = ApplyRegion(s, "'" & sClassName & "' custom formatter class", ELanguageType.eltVBasic, "") & _
                    Environment.NewLine
            Else
                s &= Environment.NewLine
            End If

            Return s
        End Function

        'helper function: get standard function to format type(s)
        Private Function GetDataTypeCode() As String
            'inits
            Dim iCtr As Integer
            Dim sRet As String = ""
            Dim sAct As String = ""
            Dim sDataType As String = ""
            Dim s As String = ""

            For iCtr = 0 To Me.ListItems.Count - 1
                sDataType = CType(ListItems(iCtr), String).Trim

                sAct = Environment.NewLine & _
                        GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sDataType & "'", True) & _
                        "If (arg.GetType() is GetType(" & sDataType & ")) Then" & Environment.NewLine & _
                        Environment.NewLine & _
                        "' TODO: Provide your own format implementation for the '" & sDataType & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                        "Return s" & Environment.NewLine & _
                        Environment.NewLine & _
                        "End If" & Environment.NewLine

                'append text
                sRet &= sAct
            Next
            s = sRet

            Return s
        End Function


    End Class

#End Region

#Region "help class for formatting list"

    ''' <summary>
    ''' A mutable record shared by reference with the collection. Add and Remove update ToFormat,
    ''' and CanDelete decides whether llbDel may delete the entry.
    ''' </summary>
    Private Class ElemType

        '***
        'Attribute values
        '***
        Private m_bToFormat As Boolean = False
        ''' <summary>
        ''' Left False unless set, so an entry counts as built in unless it is marked deletable.
        ''' </summary>
        Private m_bCanDelete As Boolean
        Private m_bDeleted As Boolean = False
        Private m_strName As String = ""

        '***
        'name of this ElemType
        '***
        Public Property Name() As String
            Get
                Return m_strName
            End Get
            Set(ByVal Value As String)
                m_strName = Value
            End Set
        End Property

        Public Property Deleted() As Boolean
            Get
                Return m_bDeleted
            End Get
            Set(ByVal Value As Boolean)
                m_bDeleted = Value
            End Set
        End Property

        Public Property CanDelete() As Boolean
            Get
                Return m_bCanDelete
            End Get
            Set(ByVal Value As Boolean)
                m_bCanDelete = Value
            End Set
        End Property

        Public Property ToFormat() As Boolean
            Get
                Return m_bToFormat
            End Get
            Set(ByVal Value As Boolean)
                m_bToFormat = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A typed wrapper over the Hashtable kept by DictionaryBase. Keys are type names and are
    ''' case-sensitive. Add throws on a key that already exists, which is why callers test Contains
    ''' first, and Item returns Nothing for a missing key.
    ''' </summary>
    <Serializable()> _
    Private Class ElemTypeCollection
        Inherits System.Collections.DictionaryBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal eleValue As ElemTypeCollection)
            Me.AddRange(eleValue)
        End Sub

        ''' <summary>
        ''' Copies the source keys and values into two parallel arrays, then adds them pair by pair.
        ''' For an empty source both arrays have no elements and the loop does not run.
        ''' </summary>
        Public Sub AddRange(ByVal eleValue As ElemTypeCollection)
            Dim intI As Integer = 0
            Dim objKeys(eleValue.Count - 1) As Object
            Dim eleColl(eleValue.Count - 1) As ElemType

            eleValue.Keys.CopyTo(objKeys, 0)
            eleValue.Values.CopyTo(eleColl, 0)

            While intI < eleValue.Count
                Me.Add(objKeys(intI), eleColl(intI))
                intI = intI + 1
            End While
        End Sub

        Public Sub New(ByVal objKeys() As Object, ByVal eleValue() As ElemType)
            Me.AddRange(objKeys, eleValue)
        End Sub

        ''' <summary>
        ''' Keys and values pair up by index. The loop runs once per value, so the key array needs
        ''' at least as many entries.
        ''' </summary>
        Public Sub AddRange(ByVal objKeys() As Object, ByVal eleValues() As ElemType)
            Dim intI As Integer
            For intI = 0 To eleValues.Length - 1
                Me.Add(objKeys(intI), eleValues(intI))
            Next
        End Sub

        ''' <summary>
        ''' Reading a missing key gives Nothing; assigning through this property adds a new key or
        ''' replaces the existing value.
        ''' </summary>
        Default Public Property Item(ByVal objKey As Object) As ElemType
            Get
                Return CType(Dictionary(objKey), ElemType)
            End Get
            Set(ByVal Value As ElemType)
                Dictionary(objKey) = Value
            End Set
        End Property

        Public ReadOnly Property Keys() As System.Collections.ICollection
            Get
                Return Dictionary.Keys
            End Get
        End Property

        Public ReadOnly Property Values() As System.Collections.ICollection
            Get
                Return Dictionary.Values
            End Get
        End Property

        Public Sub Add(ByVal objKey As Object, ByVal eleValue As ElemType)
            Dictionary.Add(objKey, eleValue)
        End Sub

        Public Function Contains(ByVal objKey As Object) As Boolean
            Contains = Dictionary.Contains(objKey)
        End Function

        Public Sub CopyTo(ByVal eleArray() As ElemType, ByVal intIndex As Integer)
            Dictionary.CopyTo(eleArray, intIndex)
        End Sub

        Public Sub Remove(ByVal objKey As Object)
            Dictionary.Remove(objKey)
        End Sub

        ''' <summary>
        ''' Forwards every call to the enumerator of the underlying dictionary, so each Current is a
        ''' DictionaryEntry holding a name and its ElemType.
        ''' </summary>
        Public Class ElemTypeEnumerator
            Implements System.Collections.IDictionaryEnumerator
            Implements System.Collections.IEnumerator

            Private iDiBaseEnumerator As System.Collections.IDictionaryEnumerator

            Public Sub New(ByVal eleMappings As ElemTypeCollection)
                iDiBaseEnumerator = CType(eleMappings, System.Collections.IDictionary).GetEnumerator()
            End Sub

            Public ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key
                Get
                    Return iDiBaseEnumerator.Key
                End Get
            End Property

            Public ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value
                Get
                    Return iDiBaseEnumerator.Value
                End Get
            End Property

            Public ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry
                Get
                    Return iDiBaseEnumerator.Entry
                End Get
            End Property

            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                Get
                    Return iDiBaseEnumerator.Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                Return iDiBaseEnumerator.MoveNext()
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                iDiBaseEnumerator.Reset()
            End Sub

        End Class

        '***
        'Returns an enumeration of the current contents.
        '***
        Public Function GetEnumerator() As ElemTypeEnumerator
            ' Returns the typed enumerator over a live view of the dictionary, not a snapshot.
            GetEnumerator = New ElemTypeEnumerator(Me)
        End Function

    End Class
#End Region

#Region "manage custom user types"

    ''' <summary>
    ''' Keeps user type names in slots 1 to m_iMaxUserTypes of a 100-element array, with slot 1 the
    ''' newest. Slot 0 is never used, so the maximum must stay at 99 or below.
    ''' </summary>
    Private Class CUserTypes

        Private S_KEY As String = ""
        Private m_iMaxUserTypes As Integer
        Private m_aUserTypes(99) As String
        Private m_oApp As CyvaTor.CAppSettings

        'Method:    New
        'Purpose:   init base data
        Public Sub New(ByVal MaxUserTypes As Integer, ByVal AppObject As CyvaTor.CAppSettings, ByVal sRegKey As String)
            m_iMaxUserTypes = MaxUserTypes
            m_oApp = AppObject
            ' The names are stored as UserType1, UserType2 and so on under this subkey.
            S_KEY = sRegKey & "\UserTypes"
        End Sub

        'Method:    GetFromRegistry
        'Purpose:   retrieve user types from registry
        Public Sub GetFromRegistry()
            ' A read failure ends the loop quietly; slots read before it keep their new values.
            Try
                For iCtr As Integer = 1 To m_iMaxUserTypes
                    m_aUserTypes(iCtr) = m_oApp.GetSetting(S_KEY, "UserType" + CStr(iCtr), "")
                Next

            Catch
            End Try
        End Sub

        'Method:    SaveToRegistry
        'Purpose:   save user types to registry
        Public Sub SaveToRegistry()
            ' Every slot is written, including empty ones, so a removed name replaces the value
            ' previously stored in its slot.
            For iCtr As Integer = 1 To m_iMaxUserTypes
                m_oApp.SaveSetting(S_KEY, "UserType" + CStr(iCtr), m_aUserTypes(iCtr))
            Next
        End Sub

        'Method:    Remove
        'Purpose:   remove user type from registration list
        Public Sub Remove(ByVal Name As String)
            'inits
            Dim iCtr As Integer
            ' Stays 0 when no match is found; 0 is never a valid slot, so the method returns
            ' without changes.
            Dim iPos As Integer

            'find user type
            For iCtr = 1 To m_iMaxUserTypes
                ' Matches trimmed text without regard to case, and only the first matching slot is
                ' removed.
                If m_aUserTypes(iCtr).Trim.ToLower.Equals(Name.Trim.ToLower) Then
                    iPos = iCtr
                    Exit For
                End If
            Next
            If iPos = 0 Then Exit Sub

            'delete 
            If iPos = m_iMaxUserTypes Then
                m_aUserTypes(iPos) = ""
            Else
                'shift array by one
                For iCtr = iPos To m_iMaxUserTypes - 1
                    ' Closes the gap. Removing B from slots A, B, C gives A, C in slots 1 and 2,
                    ' and the last slot is cleared.
                    m_aUserTypes(iCtr) = m_aUserTypes(iCtr + 1)
                Next
                m_aUserTypes(m_iMaxUserTypes) = ""
            End If
        End Sub

        'Method:    Add
        'Purpose:   add new user type
        Public Sub Add(ByVal Item As String)
            'inits
            Dim iCtr As Integer

            'shift array down one
            For iCtr = m_iMaxUserTypes To 2 Step -1
                ' Shifts each slot down by one, starting from the end. With ten names A to J
                ' stored, adding K drops J and puts K in slot 1. Duplicates are not checked here;
                ' llbNew tests the collection before calling.
                m_aUserTypes(iCtr) = m_aUserTypes(iCtr - 1)
            Next
            m_aUserTypes(1) = Item
        End Sub

        'property get
        Public Function Item(ByVal i As Integer) As String
            ' The index is 1-based and matches the slot numbers used by GetFromRegistry and
            ' SaveToRegistry.
            Item = m_aUserTypes(i)
        End Function

    End Class

#End Region

#Region " tooltips help action : VS std code llanguage documentation"

    ''' <summary>
    ''' Created on first use by SetDelayedHint. SynchronizingObject is set to the form so that
    ''' Elapsed runs on the form's thread, where lblHint may be updated.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The hint waiting to be shown; comparing against it keeps repeated requests for the same text
    ''' from restarting the delay.
    ''' </summary>
    Private sDelayedHint As String

    'hint text variables
    Dim sHinttxtClassName As String
    Dim sHintcmbModifier As String
    Dim sHintlstAvailableTypes As String
    Dim sHintlstTypes As String
    Dim sHintbtnAdd As String
    Dim sHintbtnRemove As String
    Dim sHintchkGenerateComments As String
    Dim sHintchkEncloseTheInsertedTextInARegion As String
    Dim sHintcmdHelp As String
    Dim sHintcmdCancel As String
    Dim sHintcmdInsert As String
    Dim sHintllbNew As String
    Dim sHintllbDel As String
    Dim sHintbtnStandards As String

    'init variables holding texts to show when hovering over controls
    Private Sub SetHintVariables()
        ' Called from OnLoad. The texts are kept in fields so the focus and mouse handlers can
        ' share them.
        sHinttxtClassName = "Enter here a valid name for the custom formatter class. Please note that you should use the 'Formatter' suffix."
        sHintcmbModifier = "Select an appropriate modifier for the new formatter class."
        sHintlstAvailableTypes = "List of available types that can be formatted by the custom formatter class. You may extend this list by adding your own types."
        sHintlstTypes = "List of all the types that will be formatted by the new custom formatter class."
        sHintbtnAdd = "Add the selected type to the list of types that will be formatted by the custom formatter class."
        sHintbtnRemove = "Remove the selected type from the list of types to be formatted by the custom formatter class."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintllbNew = "Add a new custom type to the list of available types."
        sHintllbDel = "Remove the selected custom type from the list of available types."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."
    End Sub

#Region " tooltip references "
    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        ' MouseMove handlers like this one pass control-relative coordinates; ShowDescription
        ' drops events at the same coordinates as the last one, so a still cursor does not
        ' reschedule the hint.
        SetDelayedHint(e.X, e.Y, sHinttxtClassName)
    End Sub

    Private Sub cmbModifier_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifier.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbModifier)
    End Sub

    Private Sub lstAvailableTypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAvailableTypes.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlstAvailableTypes)
    End Sub

    Private Sub lstTypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstTypes.MouseMove
        SetDelayedHint(e.X, e.Y, sHintlstTypes)
    End Sub

    Private Sub btnAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAdd.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnAdd)
    End Sub

    Private Sub btnRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRemove.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRemove)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub

    Private Sub llbNew_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbNew.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbNew)
    End Sub

    Private Sub llbDel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbDel)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub
#End Region

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Uses the optional default text of SetDelayedHint, which brings back the generic prompt.
        SetDelayedHint(X, Y)
    End Sub

    'set up delayed hint
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")
        ' Skips the request when the mouse has not moved since the last event that was accepted.
        If Not ShowDescription(X, Y) Then Return

        ' The timer restarts only when the text changes. Moving within one control keeps the
        ' pending hint, while a new text appears 500 ms after the last change.
        If Not (sHint = Me.sDelayedHint) Then
            Me.sDelayedHint = sHint
            If Me.oTmrDelayedHint Is Nothing Then
                Me.oTmrDelayedHint = New System.Timers.Timer
                ' Delay in milliseconds before a changed hint is shown.
                Me.oTmrDelayedHint.Interval = 500
                Me.oTmrDelayedHint.SynchronizingObject = Me
            End If
            Me.oTmrDelayedHint.Stop()
            Me.oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping makes the timer fire once per request, since a System.Timers.Timer otherwise
        ' keeps firing at each interval.
        Me.oTmrDelayedHint.Stop()
        ' An empty pending hint falls back to the generic prompt.
        If Me.sDelayedHint.Length > 0 Then
            'and show it!
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last accepted coordinates across calls, shared by every control,
        ' and both start at 0.
        Static iLastX, iLastY As Integer
        ' The pair -1, -1 always passes without updating the stored point. Otherwise a second call
        ' at (10, 5) right after one at (10, 5) returns False.
        If X = (-1) And Y = (-1) Then Return True
        If iLastX = X And iLastY = Y Then Return False
        iLastX = X
        iLastY = Y
        Return True
    End Function

    'reset description in case user moves mouse away
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Mouse movement over the form itself, outside any child control, schedules the generic
        ' prompt again.
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class
