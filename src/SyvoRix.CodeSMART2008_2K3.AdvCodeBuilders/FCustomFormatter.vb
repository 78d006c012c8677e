' Drives a modal dialog that generates a VB or C# class implementing IFormatProvider and
' ICustomFormatter and inserts it into the active code document. Init must run first: it stores
' the host objects, loads saved settings, checks the insertion point and creates the type
' collection. GenerateCode then fills the modifier and type lists for the chosen language, shows
' the dialog, and builds code from the user's choices if the dialog closed through Insert. The
' private builder classes turn the chosen type names into source text. The ElemTypeCollection
' keyed by type name is the state the list-moving handlers share. OnClosing writes the settings
' and user-defined types back through CAppSettings.
Option Strict On

#Region "Imports"
Imports System.Environment
Imports System.Timers
Imports System.Runtime.InteropServices

Imports EnvDTE

Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K3.Globals
#End Region

Partial Friend Class FCustomFormatter
    Inherits Form

#Region "Constants Declaration"
    Private Const S_PROVIDE_YOUR_FORMAT1 As String = "Provide your own format implementation for the '"
    Private Const S_PROVIDE_YOUR_FORMAT2 As String = "' type here"
    ''' <summary>
    ''' Each chosen type's block in the generated Format method gets this text plus the quoted type
    ''' name as its heading comment.
    ''' </summary>
    Private Const S_CUSTOM_FORMAT_FOR_TYPE As String = "Custom format implementation for type: "
    Private Const S_ICUSTOMFORMATTER_FORMAT_SUMMARY As String = "Inherited from ICustomFormatter"
    ''' <summary>
    ''' This text and the GetFormat one below are written into the generated class. They become
    ''' either an XML comment or a plain comment, depending on the comments check box.
    ''' </summary>
    Private Const S_ICUSTOMFORMATTER_FORMAT As String = "This method is inherited from the ICustomFormatter interface and is called" & vbCrLf & _
        "by StringBuilder's AppendFormat whenever this one needs to obtain the string" & vbCrLf & _
        "representation of an object."
    Private Const S_IFORMATPROVIDER_GETFORMAT_SUMMARY As String = "Inherited from IFormatProvider"
    Private Const S_IFORMATPROVIDER_GETFORMAT As String = "This method is inherited from the IFormatProvider interface and returns an" & vbCrLf & _
        "object that provides formatting services for the specified type"
    ''' <summary>
    ''' Settings subkey under CAppSettings. CUserTypes appends "\UserTypes" to it for the saved
    ''' custom type names.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomFormatter"

    ''' <summary>
    ''' Must stay a prefix of S_TEXTBOX_DEFAULT. Its length of 8 selects "MyCustom" in
    ''' "MyCustomFormatter", so typing replaces that part and keeps the "Formatter" suffix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomFormatter"
#End Region

#Region "Module level variables"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' Shared, so each Init call replaces these for every instance. They are only passed on to the
    ''' naming standards manager.
    ''' </summary>
    Private Shared m_DBPers, m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Maps each type name shown in either list box to its ElemType, keyed by the exact list text.
    ''' Init creates it, GenerateCode fills it, and GenerateCode clears and releases it once the
    ''' dialog closes, so each GenerateCode call needs a fresh Init.
    ''' </summary>
    Private m_oFormCollection As ElemTypeCollection

    Private m_TextDoc As TextDocument
    Private m_CodeType As CodeType
    Private m_CodeNamespace As CodeNamespace
    ''' <summary>
    ''' Set True only by cmdInsert_Click. GenerateCode reads it after ShowDialog returns to decide
    ''' whether any code is generated.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Counter from the caller. Any value above zero makes Insert show the evaluation notice before
    ''' the dialog closes.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_eLanguageType As ELanguageType
    Private m_oSupp As New CSuppGlobal

    ''' <summary>
    ''' Holds up to ten user-defined type names, most recent first, loaded from and saved to the
    ''' settings store.
    ''' </summary>
    Private oUserTypes As CUserTypes
#End Region

#Region " Windows Form Designer generated code "

#Region " Hint variables "
    Private sDelayedHint As String
    Private sHinttxtClassName As String
    Private sHintcmbModifier As String
    Private sHintlstAvailableTypes As String
    Private sHintlstTypes As String
    Private sHintbtnAdd As String
    Private sHintbtnRemove As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintllbNew As String
    Private sHintllbDel As String
    Private sHintbtnStandards As String

#End Region
    ''' <summary>
    ''' Created lazily by SetDelayedHint and released in OnClosing. Its Elapsed event writes the
    ''' pending hint into lblHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "       PUBLIC METHODS"
    ''' <summary>
    ''' Returns True only when the active document offers a usable insertion point. On any False
    ''' return m_oFormCollection is left unset, so GenerateCode must not follow a failed Init.
    ''' </summary>
    Public Function Init( _
     ByVal DteObject As DTE, _
     ByVal AddinObject As AddIn, _
     ByVal AppSettingsObject_HKCU As CAppSettings, _
     ByVal AppSettingsObject_HKLM As CAppSettings, _
     ByVal oDBPers As DAO.Database, _
     ByVal oDBTeam As DAO.Database, _
     ByVal oWorkspace As DAO.Workspace, _
     ByVal iTimes As Integer) As Boolean
        Dim oCodeType As CodeType

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        ' Cleared here so that an Insert from an earlier use of this form cannot carry over.
        m_bOK = False

        m_oSupp.InitHtmlHelp()

        With m_oAppSettings_HKCU
            ' Default 1 turns into True through CBool, so both options start checked when nothing
            ' has been saved yet.
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With

        oUserTypes = New CUserTypes(10, m_oAppSettings_HKCU, S_REG_KEY)

        ' The flags passed here are part of CheckInsertionPoint's own contract. When it rejects
        ' the caret position, Init ends and returns False without a message from this code.
        If Not CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, m_CodeNamespace, True, False, True) Then Exit Function

        ' Nothing here means there is no enclosing type. GenerateCode then inserts at the end of
        ' the namespace, or at the caret line.
        If Not (oCodeType Is Nothing) Then
            ' Only enums and structures are refused. Any other enclosing element is kept as
            ' m_CodeType, and the new class is inserted at the end of its body.
            Select Case oCodeType.Kind
                Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "CodeSMART")
                    Exit Function
            End Select

            m_CodeType = oCodeType
        End If

        btnRemove.Enabled = (lstTypes.Items.Count > 0)
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        m_oFormCollection = New ElemTypeCollection
        Init = True
    End Function

    ''' <summary>
    ''' Order inside is fixed. The lists are filled, the dialog is shown modally, the shared
    ''' collection is released, and only after an Insert is code built and put into the document as
    ''' one undo unit. eltOther fills no lists and produces an empty string.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)
        m_eLanguageType = eeLanguageType
        Select Case m_eLanguageType
            Case ELanguageType.eltVBasic
                With cmbModifier.Items
                    .Clear()
                    .Add("Private")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Public")
                    .Add("NotInheritable")
                End With
                With cmbModifier
                    ' The saved index defaults to 3, which is "Public" here and "public" in the C#
                    ' list. The index is stored per language, under VBModifier or CSModifier.
                    .SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 3))
                End With

                With lstAvailableTypes.Items
                    Dim Elem As ElemType

                    ' Built-in types get CanDelete False. That keeps llbDel disabled for them and
                    ' makes llbDel_LinkClicked refuse to remove them.
                    .Clear()
                    .Add("Boolean")
                    Elem = New ElemType
                    Elem.Name = "Boolean"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Boolean", Elem)
                    .Add("Byte")
                    Elem = New ElemType
                    Elem.Name = "Byte"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Byte", Elem)
                    .Add("Char")
                    Elem = New ElemType
                    Elem.Name = "Char"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Char", Elem)
                    .Add("Date")
                    Elem = New ElemType
                    Elem.Name = "Date"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Date", Elem)
                    .Add("Decimal")
                    Elem = New ElemType
                    Elem.Name = "Decimal"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Decimal", Elem)
                    .Add("Double")
                    Elem = New ElemType
                    Elem.Name = "Double"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Double", Elem)
                    .Add("Integer")
                    Elem = New ElemType
                    Elem.Name = "Integer"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Integer", Elem)
                    .Add("Long")
                    Elem = New ElemType
                    Elem.Name = "Long"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Long", Elem)
                    .Add("Object")
                    Elem = New ElemType
                    Elem.Name = "Object"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Object", Elem)
                    .Add("Single")
                    Elem = New ElemType
                    Elem.Name = "Single"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Single", Elem)
                    .Add("Short")
                    Elem = New ElemType
                    Elem.Name = "Short"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("Short", Elem)
                    .Add("String")
                    Elem = New ElemType
                    Elem.Name = "String"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("String", Elem)

                    Dim i As Integer

                    ' The ten saved slots are read, and empty slots are skipped. Names already
                    ' present as a collection key are skipped too, because the collection's Add
                    ' rejects a duplicate key with an exception.
                    oUserTypes.GetFromRegistry()
                    For i = 1 To 10
                        If oUserTypes.Item(i).Length > 0 AndAlso Not m_oFormCollection.Contains(oUserTypes.Item(i)) Then
                            lstAvailableTypes.Items.Add(oUserTypes.Item(i))
                            Elem = New ElemType
                            Elem.Name = oUserTypes.Item(i)
                            Elem.CanDelete = True
                            m_oFormCollection.Add(oUserTypes.Item(i), Elem)
                        End If
                    Next i
                    ' "Object" starts selected, so Add works at once without a click in the list.
                    lstAvailableTypes.SelectedIndex = .IndexOf("Object")
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp
                With cmbModifier.Items
                    .Clear()
                    .Add("private")
                    .Add("internal")
                    .Add("protected")
                    .Add("public")
                    .Add("sealed")
                End With
                With cmbModifier
                    .SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 3))
                End With

                With lstAvailableTypes.Items
                    Dim Elem As ElemType

                    .Clear()
                    .Add("bool")
                    Elem = New ElemType
                    Elem.Name = "bool"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("bool", Elem)
                    .Add("byte")
                    Elem = New ElemType
                    Elem.Name = "byte"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("byte", Elem)
                    .Add("char")
                    Elem = New ElemType
                    Elem.Name = "char"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("char", Elem)
                    .Add("decimal")
                    Elem = New ElemType
                    Elem.Name = "decimal"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("decimal", Elem)
                    .Add("double")
                    Elem = New ElemType
                    Elem.Name = "double"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("double", Elem)
                    .Add("float")
                    Elem = New ElemType
                    Elem.Name = "float"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("float", Elem)
                    .Add("int")
                    Elem = New ElemType
                    Elem.Name = "int"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("int", Elem)
                    .Add("long")
                    Elem = New ElemType
                    Elem.Name = "long"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("long", Elem)
                    .Add("object")
                    Elem = New ElemType
                    Elem.Name = "object"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("object", Elem)
                    .Add("sbyte")
                    Elem = New ElemType
                    Elem.Name = "sbyte"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("sbyte", Elem)
                    .Add("short")
                    Elem = New ElemType
                    Elem.Name = "short"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("short", Elem)
                    .Add("string")
                    Elem = New ElemType
                    Elem.Name = "string"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("string", Elem)
                    .Add("uint")
                    Elem = New ElemType
                    Elem.Name = "uint"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("uint", Elem)
                    .Add("ulong")
                    Elem = New ElemType
                    Elem.Name = "ulong"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("ulong", Elem)
                    .Add("ushort")
                    Elem = New ElemType
                    Elem.Name = "ushort"
                    Elem.CanDelete = False
                    m_oFormCollection.Add("ushort", Elem)

                    ' Same user-type merge as the VB branch. Only names that do not already exist
                    ' as an exact key are added.
                    Dim i As Integer

                    oUserTypes.GetFromRegistry()
                    For i = 1 To 10
                        If oUserTypes.Item(i).Length > 0 AndAlso Not m_oFormCollection.Contains(oUserTypes.Item(i)) Then
                            lstAvailableTypes.Items.Add(oUserTypes.Item(i))
                            Elem = New ElemType
                            Elem.Name = oUserTypes.Item(i)
                            Elem.CanDelete = True
                            m_oFormCollection.Add(oUserTypes.Item(i), Elem)
                        End If
                    Next i
                    lstAvailableTypes.SelectedIndex = .IndexOf("object")
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
            ' No lists are filled, yet the dialog is still shown. The code built afterwards is an
            ' empty string.
            Case ELanguageType.eltOther
        End Select
        lstTypes.Items.Clear()
        ' Blocks until the form closes through Insert, Cancel or the window frame. m_bOK tells
        ' these cases apart.
        ShowDialog()
        ' Released before the m_bOK check, so a cancelled dialog also leaves no collection behind.
        ' The builders read the list box items, not this collection.
        m_oFormCollection.Clear()
        m_oFormCollection = Nothing

        If Not m_bOK Then Exit Sub

        Dim sCode As String = String.Empty
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                ' The modifier, class name and lstTypes items are read from the closed form's
                ' controls, so they still hold what the user chose.
                Dim oGen As New CGenerateVBCode(cmbModifier.Text, txtClassName.Text, lstTypes.Items)
                sCode = oGen.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetDataTypeForComment())
            Case ELanguageType.eltCSharp
                ' The C# builder also takes an indent string derived from the enclosing type or
                ' namespace, which it passes to ApplyRegion.
                Dim oGen As New CGenerateCSCode(cmbModifier.Text, txtClassName.Text, lstTypes.Items, GetCSIndent(m_CodeType, m_CodeNamespace))
                sCode = oGen.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetDataTypeForComment())
            Case ELanguageType.eltOther
                sCode = String.Empty
        End Select

        Try
            ' The whole insertion becomes one undo step. Finally always closes the context.
            ' A failed insertion is reported to the user by the Catch.
            m_dteMain.UndoContext.Open("Insert custom formatter class: " & txtClassName.Text, False)

            Dim ep As EditPoint
            Dim selEndPoint As EditPoint
            Dim iTargetLine As Integer

            ' Target precedence is: end of the enclosing type's body, then end of the namespace,
            ' then the start of the caret's line in the document.
            If Not (m_CodeType Is Nothing) Then
                selEndPoint = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
            ElseIf Not m_CodeNamespace Is Nothing Then
                selEndPoint = m_CodeNamespace.EndPoint.CreateEditPoint
            Else
                selEndPoint = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                selEndPoint.StartOfLine()
            End If

            ' The target line number is saved before inserting, because the later formatting range
            ' and the caret both start from it.
            iTargetLine = selEndPoint.Line
            ep = selEndPoint.CreateEditPoint

            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    ' Inserting at the start of the line puts the generated block above whatever
                    ' text that line already held, such as the type's closing statement.
                    ep.StartOfLine()
                    ep.Insert(sCode)
                Case ELanguageType.eltVBasic
                    ep.StartOfLine()
                    ep.Insert(sCode)
                Case ELanguageType.eltOther
            End Select

            ' The generated lines carry no indentation of their own. SmartFormat over the range
            ' from the start of the target line to ep is left to lay them out for the surrounding
            ' code.
            selEndPoint.MoveToLineAndOffset(iTargetLine, 1)
            selEndPoint.SmartFormat(ep)

            Dim oSel As TextSelection

            oSel = m_TextDoc.Selection
            ' The caret goes to the first inserted line, and the view is centered on it so the
            ' user sees the new class.
            oSel.MoveToLineAndOffset(iTargetLine, 1, False)
            oSel.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered, System.Reflection.Missing.Value)
        Catch ex As Exception
            ExceptionMessage("Exception while inserting the generated code.", ex)
        Finally
            m_dteMain.UndoContext.Close()
        End Try
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Any exception from the name check is swallowed, and the dialog then closes as if the name
    ''' were valid. An invalid name keeps the dialog open and puts focus back in the text box.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Try
            If Not ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Exit Sub
            End If
        Catch
        End Try

        Dim oSupp As New CSuppGlobal

        ' This only shows a notice. Insert still proceeds whatever the counter holds.
        If m_iTimes > 0 Then oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")

        ' Closing the form makes ShowDialog in GenerateCode return. With m_bOK True, code
        ' generation follows.
        m_bOK = True
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    Private Sub txtClassName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        ' Insert needs a non-blank name and at least one chosen type. Add needs a name and at
        ' least one type still available to move.
        cmdInsert.Enabled = (txtClassName.Text.Trim.Length > 0) And (lstTypes.Items.Count > 0)
        btnAdd.Enabled = (txtClassName.Text.Trim.Length > 0) And (lstAvailableTypes.Items.Count > 0)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_FormatterClass.htm")
        Catch ex As Exception
            ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected available type into lstTypes and marks its ElemType as chosen. It then
    ''' recomputes the selection and the enabled state of the buttons.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            Dim t As Integer = 0

            ' Names are compared trimmed and case-insensitively. A type already in lstTypes makes
            ' the handler return without changes.
            For t = 0 To lstTypes.Items.Count - 1
                If (m_eLanguageType = ELanguageType.eltVBasic) AndAlso _
                     (CStr(lstTypes.Items.Item(t)).Trim.ToLower.Equals(lstAvailableTypes.Text.Trim.ToLower)) Then _
                            Exit Sub
                If (m_eLanguageType = ELanguageType.eltCSharp) AndAlso _
                     (CStr(lstTypes.Items.Item(t)).Trim.ToLower.Equals(lstAvailableTypes.Text.Trim.ToLower)) Then _
                            Exit Sub
            Next t

            Dim iSelIndex, iCount, iSelIndexNew As Integer

            iSelIndex = lstAvailableTypes.SelectedIndex
            iCount = lstAvailableTypes.Items.Count

            ' The new selection index is computed before removal. Example: with 5 items and index
            ' 2 selected, index 2 stays selected and the next item slides into it. With index 4,
            ' the last item, the selection becomes 3.
            If iSelIndex >= 0 Then
                If (iSelIndex >= 0) And (iSelIndex < iCount - 1) Then
                    iSelIndexNew = iSelIndex
                ElseIf iSelIndex = iCount - 1 Then
                    iSelIndexNew = iSelIndex - 1
                End If

                Dim elem As New ElemType

                ' The lookup uses the list text as the key, so the list entries and the collection
                ' keys must match exactly.
                elem = m_oFormCollection.Item(lstAvailableTypes.Text)
                elem.ToFormat = True

                lstTypes.Items.Add(lstAvailableTypes.Text)
                lstAvailableTypes.Items.RemoveAt(iSelIndex)
            End If

            iCount = lstAvailableTypes.Items.Count
            If iCount > 0 Then
                If (iSelIndexNew >= 0) AndAlso (iSelIndexNew < iCount) Then
                    lstAvailableTypes.SelectedIndex = iSelIndexNew
                Else
                    lstAvailableTypes.SelectedIndex = 0
                End If
            Else
                ' With nothing left to select, llbDel would have no target, so it is disabled.
                llbDel.Enabled = False
            End If

            btnRemove.Enabled = lstTypes.Items.Count > 0
            btnAdd.Enabled = ( _
             (txtClassName.Text.Trim.Length > 0) And _
             (lstAvailableTypes.Items.Count > 0))
            cmdInsert.Enabled = ( _
             (txtClassName.Text.Trim.Length > 0) And _
             (lstTypes.Items.Count > 0))

            ' Focus goes to whichever list still has entries, so keyboard users can continue
            ' without clicking.
            If lstAvailableTypes.Items.Count > 0 Then
                lstAvailableTypes.Focus()
            Else
                lstTypes.Focus()
            End If
        Catch ex As Exception
            ExceptionMessage("Exception while setting new types to format.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' This is the reverse of btnAdd_Click. The type goes back to lstAvailableTypes and its
    ''' ToFormat flag is cleared. Items.Add appends it at the end of the list, so the original order
    ''' of the list is not restored.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim iSelIndex, iCount As Integer
        Dim iSelIndexNew As Integer
        Dim s As String = ""

        Try
            iSelIndex = lstTypes.SelectedIndex
            iCount = lstTypes.Items.Count

            ' The name is read before RemoveAt, because the list text changes once the item is
            ' gone.
            s = lstTypes.Text
            If iSelIndex >= 0 Then
                If (iSelIndex >= 0) And (iSelIndex < iCount - 1) Then
                    iSelIndexNew = iSelIndex
                ElseIf iSelIndex = iCount - 1 Then
                    iSelIndexNew = iSelIndex - 1
                End If

                Dim elem As New ElemType

                elem = m_oFormCollection.Item(s)
                elem.ToFormat = False

                lstTypes.Items.RemoveAt(iSelIndex)
                lstAvailableTypes.Items.Add(elem.Name)
            End If

            iCount = lstTypes.Items.Count
            If iCount > 0 Then
                If (iSelIndexNew >= 0) AndAlso (iSelIndexNew < iCount) Then
                    lstTypes.SelectedIndex = iSelIndexNew
                Else
                    lstTypes.SelectedIndex = 0
                End If
            End If

            ' Uses the count after removal. When the list is now empty, Remove is disabled.
            btnRemove.Enabled = ( _
             (iCount > 0) AndAlso (lstTypes.SelectedIndex >= 0))
            btnAdd.Enabled = ( _
             (txtClassName.Text.Trim.Length > 0) And _
             (lstAvailableTypes.Items.Count > 0))
            cmdInsert.Enabled = ( _
             (txtClassName.Text.Trim.Length > 0) And _
             (lstTypes.Items.Count > 0))

            If lstTypes.Items.Count > 0 Then
                lstTypes.Focus()
            Else
                lstAvailableTypes.Focus()
            End If
        Catch ex As Exception
            ExceptionMessage("Exception while removing types from formatting list.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The default name gets only its "MyCustom" prefix selected, so typing replaces it and keeps
    ''' "Formatter". Any other text is selected whole.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClassName.Enter
        lblHint.Text = sHinttxtClassName
        With txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub lstAvailableTypes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.DoubleClick
        btnAdd_Click(sender, e)
    End Sub

    Private Sub lstTypes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.DoubleClick
        btnRemove_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Each cleanup step is wrapped separately, so a failure in one does not stop the later ones
    ''' from running. The steps are stopping the hint timer, saving the position, saving the
    ''' settings, saving the user types, and calling the base class.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        Try
            ' m_oFormRestore is created in Init. Any error here, including a form closed without
            ' Init, is ignored.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        If Not m_oAppSettings_HKCU Is Nothing Then
            With m_oAppSettings_HKCU
                Try
                    ' Only the current language's modifier index is stored. The other language
                    ' keeps its saved value.
                    Select Case m_eLanguageType
                        Case ELanguageType.eltVBasic
                            .SaveSetting(S_REG_KEY, "VBModifier", CObj(cmbModifier.SelectedIndex))
                        Case ELanguageType.eltCSharp
                            .SaveSetting(S_REG_KEY, "CSModifier", CObj(cmbModifier.SelectedIndex))
                    End Select
                    ' The check boxes are stored as 1 or 0, the same form Init reads back through
                    ' CBool.
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))
                Catch
                End Try
            End With
        End If

        Try
            ' Writes all ten slots, empty ones included, so user types deleted this session are
            ' also cleared from storage.
            oUserTypes.SaveToRegistry()
        Catch
        End Try

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

    Private Sub lstTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.SelectedIndexChanged
        On Error Resume Next
        btnRemove.Enabled = ( _
        (lstTypes.Items.Count) > 0 AndAlso (lstTypes.SelectedIndex >= 0))
    End Sub

    ''' <summary>
    ''' Starts the name box at the default with its "MyCustom" prefix selected, the same selection
    ''' rule as txtClassName_Enter.
    ''' </summary>
    Private Sub FCustomFormatter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0 : .SelectionLength = S_TYPE_HERE.Length
        End With
    End Sub

    Private Function GetDataTypeForComment() As String
        Dim t As Integer
        GetDataTypeForComment = ""
        GetDataTypeForComment = GetDataTypeForComment & "Data types this class formats:" & vbCrLf
        For t = 0 To lstTypes.Items.Count - 1
            GetDataTypeForComment = GetDataTypeForComment & _
                "    TODO: Detail how this class formats the '" & CStr(lstTypes.Items.Item(t)).Trim & _
                "' data type here" & vbCrLf
        Next
    End Function

    Private Sub cmbModifier_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbModifier.Enter
        lblHint.Text = sHintcmbModifier
    End Sub

    Private Sub lstAvailableTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.Enter
        lblHint.Text = sHintlstAvailableTypes
    End Sub

    Private Sub lstTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.Enter
        lblHint.Text = sHintlstTypes
    End Sub

    Private Sub btnAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Enter
        lblHint.Text = sHintbtnAdd
    End Sub

    Private Sub btnRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Enter
        lblHint.Text = sHintbtnRemove
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string when the user cancels, and that path is ended by the length
    ''' check. A new type goes into the available list, into the collection as deletable, and to the
    ''' front of the saved user types.
    ''' </summary>
    Private Sub llbNew_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbNew.LinkClicked
        Dim sEntry As String = ""
        Try
            sEntry = InputBox("Add new type:", "CodeSMART")
            If sEntry.Length = 0 Then Exit Sub

            ' An exact-text check against the types of both lists, which the collection holds.
            If m_oFormCollection.Contains(sEntry) Then
                MsgBox("Type already exists.")
                Exit Sub
            End If

            Dim newElem As New ElemType

            newElem.Name = sEntry
            newElem.CanDelete = True
            m_oFormCollection.Add(sEntry, newElem)

            lstAvailableTypes.Items.Add(sEntry)
            lstAvailableTypes.SelectedIndex = lstAvailableTypes.Items.IndexOf(sEntry)

            oUserTypes.Add(sEntry)
        Catch ex As Exception
            ExceptionMessage("Exception while adding types to list.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works on the selected available type. After confirmation and the CanDelete check, it removes
    ''' the type from the list, the collection and the saved user types, and then recomputes the
    ''' selection the same way btnAdd_Click does.
    ''' </summary>
    Private Sub llbDel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbDel.LinkClicked
        Dim iSelIndex, iCount As Integer
        Dim iSelIndexNew As Integer
        Dim s As String = ""

        Try
            iSelIndex = lstAvailableTypes.SelectedIndex
            iCount = lstAvailableTypes.Items.Count

            s = lstAvailableTypes.Text
            If s.Length = 0 Then Exit Sub

            If iSelIndex >= 0 Then
                If (iSelIndex >= 0) And (iSelIndex < iCount - 1) Then
                    iSelIndexNew = iSelIndex
                ElseIf iSelIndex = iCount - 1 Then
                    iSelIndexNew = iSelIndex - 1
                End If

                If MsgBox("Do you want to delete the '" & s & "' item?", MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Ok Then
                    Dim elem As New ElemType

                    elem = m_oFormCollection.Item(s)

                    ' Built-in types have CanDelete False and are never removed, even after
                    ' the user confirms. Deleted records the removal, and the collection
                    ' entry is dropped so the same name can be added again.
                    If elem.CanDelete Then
                        elem.Deleted = True
                        m_oFormCollection.Remove(s)
                        lstAvailableTypes.Items.RemoveAt(lstAvailableTypes.SelectedIndex)

                        oUserTypes.Remove(s)
                    End If
                End If
            End If

            iCount = lstAvailableTypes.Items.Count
            If iCount > 0 Then
                If (iSelIndexNew >= 0) AndAlso (iSelIndexNew < iCount) Then
                    lstAvailableTypes.SelectedIndex = iSelIndexNew
                Else
                    lstAvailableTypes.SelectedIndex = 0
                End If
            End If

            lstAvailableTypes.Focus()
        Catch ex As Exception
            ExceptionMessage("Exception while removing types from list.", ex)
        End Try
    End Sub

    Private Sub llbNew_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbNew.Enter
        lblHint.Text = sHintllbNew
    End Sub

    Private Sub llbDel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDel.Enter
        lblHint.Text = sHintllbDel
    End Sub

    ''' <summary>
    ''' Enables llbDel only for user-added types. Errors, such as a name missing from the
    ''' collection, are ignored and leave llbDel in its previous state.
    ''' </summary>
    Private Sub lstAvailableTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.SelectedIndexChanged
        Dim s As String = ""

        On Error Resume Next
        s = lstAvailableTypes.Text
        If s.Length = 0 Then Exit Sub

        With m_oFormCollection.Item(s)
            If Not .CanDelete Then
                llbDel.Enabled = False
            Else
                llbDel.Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Errors are ignored so that a failure in font or hint setup does not stop the form from
    ''' loading. SetHintVariables must run here, because the hint fields are empty until then.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)

        SetControlFont(txtClassName, m_dteMain)
        SetControlFont(lstAvailableTypes, m_dteMain)
        SetControlFont(lstTypes, m_dteMain)
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Opens the naming standards manager with the same host objects and databases that Init
    ''' received.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oNsm As New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)
            oNsm.ShowManager()
            oNsm = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    Private Sub SetHintVariables()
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

    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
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

    ''' <summary>
    ''' An empty hint makes the timer handler show the general prompt instead of a control's text.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Delays hint changes. Each call with a new hint restarts a 500 ms countdown, so while the
    ''' mouse crosses several controls only the last one's hint appears. Repeated coordinates and an
    ''' unchanged hint return early without touching the timer.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) Then Exit Sub
        If sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            ' SynchronizingObject makes the System.Timers.Timer raise Elapsed on the form's UI
            ' thread, so the handler can set lblHint.Text directly.
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop then Start restarts the full interval even if a countdown was already running.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' System.Timers.Timer repeats by default, so it is stopped here to make each countdown
        ' fire only once.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Filters repeated mouse-move events. The Static locals keep the last coordinates between
    ''' calls. Example: two moves both reported at (10, 20) give True and then False. The pair (-1,
    ''' -1) always gives True and leaves the stored coordinates unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static sX As Integer
        Static sY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf sX = X And sY = Y Then
            ShowDescription = False
        Else
            sX = X
            sY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' Moving over the bare form, outside any control, requests the general prompt in place of a
    ''' control's hint.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

#Region "Private Classes"
    ''' <summary>
    ''' Builds the VB source of the formatter class from the modifier, the class name and the chosen
    ''' types. It keeps a reference to the list box's item collection, so it reads the items when
    ''' GetCode runs.
    ''' </summary>
    Private Class CGenerateVBCode
        Dim sModifier As String = ""
        Dim sClassName As String = ""
        Dim ListItems As ListBox.ObjectCollection

        Public Sub New( _
         ByVal Modifier As String, _
         ByVal ClassName As String, _
         ByVal colItems As ListBox.ObjectCollection)

            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
        End Sub


        Public Function GetCode( _
         ByVal EncloseInRegion As Boolean, _
         ByVal GenerateXmlComments As Boolean, _
         ByVal DataTypeForComment As String) As String
            ' Concatenates the class line, GetFormat and Format. GetFormat returns Me when asked
            ' for ICustomFormatter and otherwise defers to the current culture. With comments off,
            ' the class header has no comment, but both methods still get the plain form of their
            ' text.
            GetCode = _
            Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, True), ""), String) & _
            sModifier & " " & "Class " & sClassName & _
            Environment.NewLine & _
            "Implements IFormatProvider, ICustomFormatter" & _
            Environment.NewLine & Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, True), _
             GetStdComment(S_IFORMATPROVIDER_GETFORMAT, True)), String) & _
            "Public Function GetFormat (ByVal formatType as Type) as Object _" & Environment.NewLine & _
            "       Implements IFormatProvider.GetFormat" & Environment.NewLine & Environment.NewLine & _
            "If formatType Is GetType(ICustomFormatter) Then return Me" & Environment.NewLine & _
            Environment.NewLine & _
            "Return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType)" & Environment.NewLine & Environment.NewLine & _
            "End Function" & Environment.NewLine & Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, True), _
             GetStdComment(S_ICUSTOMFORMATTER_FORMAT, True)), String) & _
            "Public Function Format(ByVal formatString as String, ByVal arg as Object, ByVal formatProvider as IFormatProvider) as String _" & Environment.NewLine & _
            "       Implements ICustomFormatter.Format" & Environment.NewLine & Environment.NewLine & _
            "Dim s As String" & Environment.NewLine & Environment.NewLine & _
            "If TypeOf arg Is IFormattable Then" & Environment.NewLine & _
            "s = DirectCast(arg, IFormattable).ToString(formatString, formatProvider)" & Environment.NewLine & _
            "Else" & Environment.NewLine & _
            "s = arg.ToString()" & Environment.NewLine & _
            "End If" & Environment.NewLine & _
            GetDataTypeCode() & Environment.NewLine & _
            "End Function" & Environment.NewLine & Environment.NewLine & _
            "End Class" & Environment.NewLine

            ' With the region option, ApplyRegion wraps the class, titled with the quoted class
            ' name and an empty indent for VB. In either case the result ends with an extra line
            ' break.
            If EncloseInRegion Then
                GetCode = ApplyRegion(GetCode, "'" & sClassName & "' custom formatter class", _
                 ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                GetCode &= Environment.NewLine
            End If
        End Function

        ''' <summary>
        ''' Emits one type test per chosen type, in list order. Example: items "Date" and "Long"
        ''' give two blocks, testing GetType(Date) and then GetType(Long), and each block returns s.
        ''' </summary>
        Private Function GetDataTypeCode() As String
            Dim t As Integer
            Dim s As String = ""
            Dim sTypeToFormat As String = ""

            GetDataTypeCode = ""
            For t = 0 To ListItems.Count - 1
                sTypeToFormat = CStr(ListItems.Item(t)).Trim
                s &= Environment.NewLine & GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sTypeToFormat & "'", True) & _
                "If (arg.GetType() is GetType(" & sTypeToFormat & ")) Then" & Environment.NewLine & Environment.NewLine & _
                "' TODO: Provide your own format implementation for the '" & sTypeToFormat & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                "Return s" & Environment.NewLine & Environment.NewLine & _
                "End If" & Environment.NewLine
            Next
            GetDataTypeCode = s
        End Function
    End Class

    ''' <summary>
    ''' C# version of the VB builder. It also holds the indent string, which is used only when the
    ''' class is wrapped in a region.
    ''' </summary>
    Private Class CGenerateCSCode
        Dim sModifier As String = ""
        Dim sClassName As String = ""
        Dim ListItems As ListBox.ObjectCollection
        Dim sCSIndent As String = ""

        Public Sub New( _
         ByVal Modifier As String, _
         ByVal ClassName As String, _
         ByVal colItems As ListBox.ObjectCollection, _
         ByVal CSIndent As String)

            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
            sCSIndent = CSIndent
        End Sub

        Public Function GetCode( _
         ByVal EncloseInRegion As Boolean, _
         ByVal GenerateXmlComments As Boolean, _
         ByVal DataTypeForComment As String) As String
            ' Same structure as the VB builder, with braces instead of End statements. Format
            ' falls back to arg.ToString() when arg is not IFormattable, runs the per-type checks,
            ' and then returns s.
            GetCode = _
            Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, False), ""), String) & _
            sModifier & " class " & sClassName & " : IFormatProvider, ICustomFormatter" & Environment.NewLine & _
            "{" & Environment.NewLine & Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, False), _
             GetStdComment(S_IFORMATPROVIDER_GETFORMAT, False)), String) & _
            "public object GetFormat(Type formatType)" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "if (formatType == typeof(ICustomFormatter)) return this;" & Environment.NewLine & Environment.NewLine & _
            "return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType);" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine & _
            CType(IIf(GenerateXmlComments, _
             GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, False), _
             GetStdComment(S_ICUSTOMFORMATTER_FORMAT, False)), String) & _
            "public string Format(string formatString, object arg, IFormatProvider formatProvider)" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "string s;" & Environment.NewLine & _
            "IFormattable formattable = arg as IFormattable;" & Environment.NewLine & Environment.NewLine & _
            "if (formattable == null) s = arg.ToString();" & Environment.NewLine & _
            "else s = formattable.ToString(formatString, formatProvider);" & Environment.NewLine & _
            GetDataTypeCode() & Environment.NewLine & _
            "return s;" & Environment.NewLine & _
            "}" & Environment.NewLine & Environment.NewLine & _
            "}" & Environment.NewLine

            If EncloseInRegion Then
                GetCode = ApplyRegion(GetCode, "'" & sClassName & "' custom formatter class", _
                 ELanguageType.eltCSharp, sCSIndent) & Environment.NewLine
            Else
                GetCode &= Environment.NewLine
            End If
        End Function

        ''' <summary>
        ''' Emits one typeof comparison block per chosen type. The type names are written exactly as
        ''' listed, so the C# keywords in the list, such as int and string, appear as they are.
        ''' </summary>
        Private Function GetDataTypeCode() As String
            Dim t As Integer
            Dim s As String = ""
            Dim sTypeToFormat As String = ""

            GetDataTypeCode = ""
            For t = 0 To ListItems.Count - 1
                sTypeToFormat = CStr(ListItems.Item(t)).Trim
                s &= Environment.NewLine & GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sTypeToFormat & "'", False) & _
                "if (arg.GetType() == typeof(" & sTypeToFormat & ")) " & _
                Environment.NewLine & "{" & Environment.NewLine & _
                "// TODO: Provide your own format implementation for the '" & sTypeToFormat & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                "return s;" & Environment.NewLine & _
                "}" & Environment.NewLine
            Next
            GetDataTypeCode = s
        End Function
    End Class
#End Region

#Region "Structure Declarations"
    ''' <summary>
    ''' Per-type record held in ElemTypeCollection. ToFormat is True while the type sits in
    ''' lstTypes, and CanDelete separates user-added types from the fixed built-in ones.
    ''' </summary>
    Private Class ElemType
        Private m_bToFormat As Boolean = False
        Private m_bCanDelete As Boolean
        Private m_bDeleted As Boolean = False

        Private m_strName As String = ""

        Public Sub New()
        End Sub

        Public Property Name() As String
            Get
                Name = m_strName
            End Get
            Set(ByVal Value As String)
                m_strName = Value
            End Set
        End Property

        Public Property Deleted() As Boolean
            Get
                Deleted = m_bDeleted
            End Get
            Set(ByVal Value As Boolean)
                m_bDeleted = Value
            End Set
        End Property

        Public Property CanDelete() As Boolean
            Get
                CanDelete = m_bCanDelete
            End Get
            Set(ByVal Value As Boolean)
                m_bCanDelete = Value
            End Set
        End Property

        Public Property ToFormat() As Boolean
            Get
                ToFormat = m_bToFormat
            End Get
            Set(ByVal Value As Boolean)
                m_bToFormat = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Keeps up to m_iMaxUserTypes custom names in slots 1 to m_iMaxUserTypes of a 100-slot array.
    ''' Slot 0 is not used, and the names are stored as UserType1, UserType2 and so on under the
    ''' given key.
    ''' </summary>
    Private Class CUserTypes
        Dim S_KEY As String = ""
        Dim m_iMaxUserTypes As Integer
        Dim m_aUserTypes(99) As String
        Dim m_oApp As CAppSettings
        Public Sub New(ByVal MaxUserTypes As Integer, ByVal AppObject As CAppSettings, ByVal sRegKey As String)
            m_iMaxUserTypes = MaxUserTypes
            m_oApp = AppObject
            S_KEY = sRegKey & "\UserTypes"
        End Sub

        ''' <summary>
        ''' Read errors are swallowed, so slots that were not read keep their earlier contents.
        ''' </summary>
        Public Sub GetFromRegistry()
            Dim i As Integer
            Try
                For i = 1 To m_iMaxUserTypes
                    m_aUserTypes(i) = CStr(m_oApp.GetSetting(S_KEY, "UserType" & CStr(i), ""))
                Next i
            Catch ex As Exception
            End Try
        End Sub

        Public Sub SaveToRegistry()
            Dim i As Integer
            For i = 1 To m_iMaxUserTypes
                m_oApp.SaveSetting(S_KEY, "UserType" & CStr(i), CObj(m_aUserTypes(i)))
            Next i
        End Sub

        ''' <summary>
        ''' Finds the first slot whose name matches trimmed and case-insensitively, shifts the later
        ''' slots up one, and blanks the last slot. Example: with slots A, B, C and the rest empty,
        ''' removing "b" leaves A, C, and then empties. An iIndex of 0 means no match.
        ''' </summary>
        Public Sub Remove(ByVal Name As String)
            Dim i As Integer
            Dim iIndex As Integer
            For i = 1 To m_iMaxUserTypes
                If m_aUserTypes(i).Trim.ToLower.Equals(Name.Trim.ToLower) Then
                    iIndex = i
                    Exit For
                End If
            Next
            If iIndex = 0 Then Exit Sub
            If iIndex = m_iMaxUserTypes Then
                m_aUserTypes(iIndex) = ""
            Else
                For i = iIndex To m_iMaxUserTypes - 1
                    m_aUserTypes(i) = m_aUserTypes(i + 1)
                Next i
                m_aUserTypes(m_iMaxUserTypes) = ""
            End If
        End Sub

        ''' <summary>
        ''' Pushes the new name in at slot 1 and shifts the others down one. Example: with ten names
        ''' filled, the old slot 10 is overwritten and lost.
        ''' </summary>
        Public Sub Add(ByVal Item As String)
            Dim i As Integer
            For i = m_iMaxUserTypes To 2 Step -1
                m_aUserTypes(i) = m_aUserTypes(i - 1)
            Next i
            m_aUserTypes(1) = Item
        End Sub

        ''' <summary>
        ''' Callers pass 1 to 10. Before GetFromRegistry has run, the slots hold Nothing rather than
        ''' empty strings.
        ''' </summary>
        Public ReadOnly Property Item(ByVal i As Integer) As String
            Get
                Item = m_aUserTypes(i)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Typed wrapper over DictionaryBase that maps type names to ElemType. The underlying hashtable
    ''' compares keys exactly, so "Object" and "object" are distinct keys.
    ''' </summary>
    <Serializable()> Private Class ElemTypeCollection
        Inherits DictionaryBase

        Public Sub New()
            'Default constructor explicit declaration
        End Sub

#Region "Method for copying from a ElemTypeCollection object (ElemTypeCollection)"

        Public Sub New(ByVal eleValue As ElemTypeCollection)
            Me.AddRange(eleValue)
        End Sub

        ''' <summary>
        ''' Copies the source's keys and values into arrays and adds them pair by pair. Add throws
        ''' on a key this collection already holds, which stops the copy partway.
        ''' </summary>
        Public Sub AddRange(ByVal eleValue As ElemTypeCollection)
            ' This method adds a group of items to the current collection
            Dim iIndex As Integer = 0
            Dim objArr(eleValue.Keys.Count) As Object
            Dim elemArr(eleValue.Values.Count) As ElemType
            eleValue.Keys.CopyTo(objArr, iIndex)
            eleValue.Values.CopyTo(elemArr, iIndex)
            Do While iIndex < eleValue.Count
                Me.Add(objArr(iIndex), CType(elemArr(iIndex), ElemType))
                iIndex = iIndex + 1
            Loop
        End Sub
#End Region

#Region "Method for copying from an arrays of objects and ElemTypeCollection objects (object(), ElemTypeCollection() )"

        Public Sub New(ByVal objKeys As Object(), ByVal eleValue As ElemType())
            Me.AddRange(objKeys, eleValue)
        End Sub

        ''' <summary>
        ''' Pairs objKeys with eleValues by index. The loop length comes from eleValues, so objKeys
        ''' needs at least as many entries.
        ''' </summary>
        Public Sub AddRange(ByVal objKeys As Object(), ByVal eleValues As ElemType())
            ' This method adds a group of items to the current collection
            Dim iIndex As Integer
            For iIndex = 0 To eleValues.Length - 1
                Me.Add(objKeys(iIndex), CType(eleValues(iIndex), ElemType))
            Next iIndex
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Reading a missing key returns Nothing, as the dictionary indexer does. Callers that use
        ''' the result straight away, such as btnAdd_Click, depend on the key being present.
        ''' </summary>
        Default Public Property Item(ByVal objKey As Object) As ElemType
            ' This Property represents a indexer sub-type member for keyed access to object
            ' members in the Dictionary instance.
            Get
                Return CType(Dictionary.Item(objKey), ElemType)
            End Get
            Set(ByVal Value As ElemType)
                Dictionary.Item(objKey) = Value
            End Set
        End Property

        Public ReadOnly Property Keys() As System.Collections.ICollection
            ' This property represents the keys in the Dictionary instance
            ' It's read-only property
            Get
                Return Dictionary.Keys
            End Get
        End Property


        Public ReadOnly Property Values() As System.Collections.ICollection
            ' This property represents the values array in the Dictionary instance
            ' It's a read-only property
            Get
                Return Dictionary.Values
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Throws on a duplicate key. This is why the form checks Contains before every Add of a
        ''' type name.
        ''' </summary>
        Public Sub Add(ByVal objKey As Object, ByVal eleValue As ElemType)
            ' This method adds a member in the current instance
            ' using a new key and value pair
            Dictionary.Add(objKey, eleValue)
        End Sub

        Public Function Contains(ByVal objKey As Object) As Boolean
            ' This method determines whether the Dictionary instance contains a specific key
            Return (Dictionary.Contains(objKey))
        End Function


        Public Sub CopyTo(ByVal eleArray As ElemType(), ByVal intIndex As Integer)
            Dictionary.CopyTo(eleArray, intIndex)
        End Sub


        Public Sub Remove(ByVal objKey As Object)
            ' This method removes a member from its specific key
            Dictionary.Remove(objKey)
        End Sub


#End Region

        ''' <summary>
        ''' Returns a typed enumerator. Each item it yields is a DictionaryEntry whose Value is an
        ''' ElemType.
        ''' </summary>
        Public Function GetEnumerator() As ElemTypeEnumerator
            Return New ElemTypeEnumerator(Me)
        End Function


        ''' <summary>
        ''' Forwards every member to the DictionaryBase enumerator taken at construction, so it
        ''' follows that enumerator's rules for position and changes to the collection.
        ''' </summary>
        Public Class ElemTypeEnumerator : Implements System.Collections.IDictionaryEnumerator
            Implements System.Collections.IEnumerator

            Private iDiBaseEnumerator As System.Collections.IDictionaryEnumerator

            Public Sub New(ByVal eleMappings As ElemTypeCollection)
                iDiBaseEnumerator = DirectCast(eleMappings, DictionaryBase).GetEnumerator()
            End Sub

            Public ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key
                ' This Property represents the keys in the Dictionary.
                Get
                    Return iDiBaseEnumerator.Key
                End Get
            End Property

            Public ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value
                ' This property represents the values in the Dictionary.
                Get
                    Return iDiBaseEnumerator.Value
                End Get
            End Property

            Public ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry
                ' This property represents the items in the Dictionary.
                Get
                    Return iDiBaseEnumerator.Entry
                End Get
            End Property

            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
                ' This read-only property represents the current elements in the 
                '  collection.
                Get
                    Return iDiBaseEnumerator.Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
                ' This method advances the enumerator to the next element of the collection.
                Return iDiBaseEnumerator.MoveNext()
            End Function

            Public Sub Reset() Implements System.Collections.IEnumerator.Reset
                ' This method sets the enumerator to the first element of the collection.
                iDiBaseEnumerator.Reset()
            End Sub
        End Class
    End Class
#End Region

End Class
