' Runs a modal dialog where the user picks data types, then inserts a generated C# or Visual Basic
' class that implements IFormatProvider and ICustomFormatter into the active document. The caller
' must call Init first, which checks the insertion point and creates the type map. It then calls
' GenerateCode, which fills the lists for the language and shows the dialog; if the user accepted,
' it builds the text with CGenerateCSCode or CGenerateVBCode and inserts and formats it as one
' undo step. Every type name shown in either list box is a key in m_oFormCollection, and the add,
' remove, new and delete handlers keep both lists and that map in step. User-added type names, the
' modifier and the check box choices persist in the HKCU settings under S_REG_KEY.
Option Explicit On 
Option Strict On

Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports AxCsNamingStandardsNet10
Imports SyvoRix.CodeSMART10.Globals.Utils
Imports DraraRen

Partial Friend Class FCustomFormatter

    Private m_dteMain As DTE2                           'Global reference to the dte object
    Private m_addinMain As AddIn                        'Global reference to the CodeSMART add-in object.
    Private m_oAppSettings_HKCU As CAppSettings         'HKCU AppSettings object reference
    Private m_oAppSettings_HKLM As CAppSettings         'HKLM AppSettings object reference
    ''' <summary>
    ''' Together with m_Workspace, m_addinMain and the HKLM settings, kept only to be handed to the
    ''' naming standards manager in btnStandards_Click.
    ''' </summary>
    Private m_oDBServer As SyvoRix.CodeSMART10.Globals.DbServer
    Private m_Workspace As DAO.Workspace
    ''' <summary>
    ''' Created in the Load handler from the HKCU settings and DTE, used there to restore the
    ''' position, and saved and released in OnClosing.
    ''' </summary>
    Private m_oFormRestore As SyvoRix.CodeSMART10.Globals.FormRestore       'Form restore helper object reference
    ''' <summary>
    ''' Keys are exact type-name strings. Created in Init, filled in GenerateCode, then cleared and
    ''' set to Nothing once the dialog closes, so the list handlers that read it only work while the
    ''' dialog is showing.
    ''' </summary>
    Private m_oFormCollection As ElemTypeCollection     'Maps Elem type object to the specified item
    ''' <summary>
    ''' Set only by the CheckInsertionPoint call in Init. GenerateCode inserts at its caret line
    ''' when neither a type nor a namespace was found, then moves its selection to the inserted
    ''' code.
    ''' </summary>
    Private m_TextDoc As TextDocument                   'Global reference to the TextDocument object.
    ''' <summary>
    ''' Init leaves this Nothing for enum and structure bodies, because it returns False for those
    ''' before assigning it.
    ''' </summary>
    Private m_CodeType As CodeType                      'Active code type. This property is populated only when the active class is a main type.
    Private m_CodeNamespace As CodeNamespace            'Active namespace. This property is populated only when the active namespace is a main namespace
    ''' <summary>
    ''' GenerateCode reads this after ShowDialog returns; only cmdInsert_Click sets it True.
    ''' </summary>
    Private m_bOK As Boolean                            'Holds True/False depending on how the user exits this form
    Private m_iTimes As Integer

    Private Const S_PROVIDE_YOUR_FORMAT1 As String = "Provide your own format implementation for the '"
    Private Const S_PROVIDE_YOUR_FORMAT2 As String = "' type here"
    Private Const S_CUSTOM_FORMAT_FOR_TYPE As String = "Custom format implementation for type: "
    Private Const S_ICUSTOMFORMATTER_FORMAT_SUMMARY As String = "Inherited from ICustomFormatter"
    ''' <summary>
    ''' Passed with its summary constant to GetXmlComment, or alone to GetStdComment, to make the
    ''' comment above the generated Format method.
    ''' </summary>
    Private Const S_ICUSTOMFORMATTER_FORMAT As String = _
                       "This method is inherited from the ICustomFormatter interface and is called" & vbCrLf & _
                       "by StringBuilder's AppendFormat whenever this one needs to obtain the string" & vbCrLf & _
                       "representation of an object."



    Private Const S_IFORMATPROVIDER_GETFORMAT_SUMMARY As String = "Inherited from IFormatProvider"
    ''' <summary>
    ''' Passed the same way as S_ICUSTOMFORMATTER_FORMAT, for the comment above the generated
    ''' GetFormat method.
    ''' </summary>
    Private Const S_IFORMATPROVIDER_GETFORMAT As String = _
                       "This method is inherited from the IFormatProvider interface and returns an" & vbCrLf & _
                       "object that provides formatting services for the specified type"
    ''' <summary>
    ''' Settings path in the HKCU settings object for the modifier index, both check boxes and, with
    ''' \UserTypes appended by CUserTypes, the stored user type names.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomFormatter"

    ''' <summary>
    ''' Its length, 8, is how many leading characters of the default class name get selected, so
    ''' typing replaces "MyCustom" and keeps the "Formatter" suffix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    ''' <summary>
    ''' Class name put into the text box by the Load handler and recognised again by
    ''' txtClassName_Enter.
    ''' </summary>
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomFormatter"

    ''' <summary>
    ''' Set by GenerateCode. It chooses the list contents, whether btnAdd_Click checks for
    ''' duplicates, and which modifier key OnClosing saves.
    ''' </summary>
    Private m_eLanguageType As Globals.ELanguageType
    Private m_oSupp As CSuppGlobal = New CSuppGlobal
    'Set a reference to the CUserTypes class here.
    Private oUserTypes As CUserTypes

    ''' <summary>
    ''' Created on first use in SetDelayedHint with SynchronizingObject set to the form. OnClosing
    ''' stops it and drops the reference.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting for the timer to fire. SetDelayedHint compares each new hint against it, so an
    ''' unchanged hint does not restart the delay.
    ''' </summary>
    Private sDelayedHint As String

    'Hint variables holding hint strings for controls
    Private sHinttxtClassName As String
    ''' <summary>
    ''' Each hint string is set once in SetHintVariables. It is shown at once when its control gets
    ''' focus, and after the timer delay when the mouse moves over the control.
    ''' </summary>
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

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub


#Region " Code for user control "

    ''' <summary>
    ''' Stores the host objects and checks where code can go. Returns False when CheckInsertionPoint
    ''' rejects the caret position or the caret is inside an enum or structure; the caller should
    ''' not go on to GenerateCode then. Both check boxes read their state from HKCU with 1 as the
    ''' default, so they start checked on first use. m_oFormCollection is created only on the True
    ''' path, and GenerateCode adds to it without checking for Nothing.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE2, _
                         ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, _
                         ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As Globals.DbServer, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean
        Dim oCodeType As CodeType = Nothing

        m_iTimes = iTimes

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        ' Reset so that a dialog closed by anything other than Insert counts as cancelled.
        m_bOK = False
        'Set the Html help file
        m_oSupp.InitHtmlHelp()

        With m_oAppSettings_HKCU
            ' CBool turns the stored 1 or 0 (written by OnClosing) into the check state.
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXmlComments", 1))
        End With

        'Instantiate CUserTypes class here.
        oUserTypes = New CUserTypes(10, m_oAppSettings_HKCU, S_REG_KEY)

        ' m_TextDoc and m_CodeNamespace are read later without being assigned anywhere else, so
        ' this call is where they get their values.
        If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, m_CodeNamespace, True, False, True) = False Then
            Return False
        Else
            ' oCodeType is read after the call, so it is expected to come back filled when the caret
            ' is inside a type.
            If oCodeType Is Nothing = False Then
                ' Enum and structure bodies are refused with a message. Any other kind becomes the
                ' type whose body end receives the generated class.
                Select Case oCodeType.Kind
                    Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                        Return False
                    Case Else
                        m_CodeType = oCodeType
                End Select
            End If

            ' Disables Remove unless lstTypes already holds items; GenerateCode clears that list
            ' before showing the dialog anyway.
            btnRemove.Enabled = lstTypes.Items.Count > 0

            ' Created only after every check passed, so a failed Init leaves the map Nothing.
            m_oFormCollection = New ElemTypeCollection
            Return True
        End If

    End Function

    ''' <summary>
    ''' Must follow an Init that returned True. Fills the modifier list and both type lists for the
    ''' language, shows the form modally and, only if Insert closed it, generates the class and
    ''' inserts it as one undo step. For eltOther the lists are not filled and sCode stays empty. If
    ''' such a dialog is still accepted, the undo context is opened and closed around an empty
    ''' insert.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As Globals.ELanguageType)
        'Set the global language type
        m_eLanguageType = eeLanguageType

        'Initialize here the objects and listbox contents, depending on the language type.
        Select Case m_eLanguageType
            Case Globals.ELanguageType.eltVBasic
                With cmbModifier.Items
                    .Clear()
                    .Add("Private")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Public")
                    .Add("NotInheritable")
                End With
                ' Index 3 is Public in this list. The stored index is whatever OnClosing saved for
                ' VB, so the order of these items must stay in step with values already saved.
                cmbModifier.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                                                                "VBModifier", 3))

                'First fill the listbox with the default data types
                With Me.lstAvailableTypes.Items
                    .Clear()
                    Dim tmpElement As ElemType

                    ' Each built-in name goes into the list box and into the map with CanDelete
                    ' False. That keeps llbDel disabled for it and stops llbDel_LinkClicked from
                    ' removing it.
                    .Add("Boolean")
                    tmpElement = New ElemType
                    tmpElement.Name = "Boolean"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Boolean", tmpElement)

                    .Add("Byte")
                    tmpElement = New ElemType
                    tmpElement.Name = "Byte"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Byte", tmpElement)

                    .Add("Char")
                    tmpElement = New ElemType
                    tmpElement.Name = "Char"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Char", tmpElement)

                    .Add("Date")
                    tmpElement = New ElemType
                    tmpElement.Name = "Date"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Date", tmpElement)

                    .Add("Decimal")
                    tmpElement = New ElemType
                    tmpElement.Name = "Decimal"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Decimal", tmpElement)

                    .Add("Double")
                    tmpElement = New ElemType
                    tmpElement.Name = "Double"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Double", tmpElement)

                    .Add("Integer")
                    tmpElement = New ElemType
                    tmpElement.Name = "Integer"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Integer", tmpElement)

                    .Add("Long")
                    tmpElement = New ElemType
                    tmpElement.Name = "Long"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Long", tmpElement)

                    .Add("Object")
                    tmpElement = New ElemType
                    tmpElement.Name = "Object"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Object", tmpElement)

                    .Add("Single")
                    tmpElement = New ElemType
                    tmpElement.Name = "Single"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Single", tmpElement)

                    .Add("Short")
                    tmpElement = New ElemType
                    tmpElement.Name = "Short"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("Short", tmpElement)

                    .Add("String")
                    tmpElement = New ElemType
                    tmpElement.Name = "String"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("String", tmpElement)

                    'Add here the custom data types
                    Dim i As Integer
                    oUserTypes.GetFromRegistry()
                    ' Slots 1 to 10 match the limit of 10 passed to CUserTypes in Init. Empty
                    ' slots are skipped. GetFromRegistry runs just before, so the slots hold what
                    ' was last saved.
                    For i = 1 To 10
                        If oUserTypes.Item(i).Length > 0 AndAlso Not m_oFormCollection.Contains(oUserTypes.Item(i)) Then
                            lstAvailableTypes.Items.Add(oUserTypes.Item(i))
                            tmpElement = New ElemType
                            tmpElement.Name = oUserTypes.Item(i)
                            tmpElement.CanDelete = True
                            ' ElemTypeCollection.Add throws ArgumentException on a key already
                            ' present. A stored user type spelled exactly like a built-in name in
                            ' this list is therefore skipped above.
                            m_oFormCollection.Add(oUserTypes.Item(i), tmpElement)
                        End If
                    Next

                    ' Pre-selects Object. IndexOf gives -1 if it is missing, and setting
                    ' SelectedIndex to -1 clears the selection.
                    lstAvailableTypes.SelectedIndex = .IndexOf("Object")
                End With
                ' Only the caption changes by language here. The region text itself comes from the
                ' generator's ApplyRegion call, which is told the language.
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
            Case Globals.ELanguageType.eltCSharp
                With cmbModifier.Items
                    .Clear()
                    .Add("private")
                    .Add("internal")
                    .Add("protected")
                    .Add("public")
                    .Add("sealed")
                End With
                ' Same default index 3 (public), kept under its own key so the VB and C# choices
                ' are remembered separately.
                cmbModifier.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                                                                "CSModifier", 3))

                'First fill the listbox with the default data types
                With Me.lstAvailableTypes.Items
                    .Clear()
                    Dim tmpElement As ElemType

                    ' The map is new for each Init, so it holds only one language's built-in names
                    ' at a time, plus the user types.
                    .Add("bool")
                    tmpElement = New ElemType
                    tmpElement.Name = "bool"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("bool", tmpElement)

                    .Add("byte")
                    tmpElement = New ElemType
                    tmpElement.Name = "byte"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("byte", tmpElement)

                    .Add("char")
                    tmpElement = New ElemType
                    tmpElement.Name = "char"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("char", tmpElement)

                    .Add("decimal")
                    tmpElement = New ElemType
                    tmpElement.Name = "decimal"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("decimal", tmpElement)

                    .Add("double")
                    tmpElement = New ElemType
                    tmpElement.Name = "double"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("double", tmpElement)

                    .Add("float")
                    tmpElement = New ElemType
                    tmpElement.Name = "float"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("float", tmpElement)

                    .Add("int")
                    tmpElement = New ElemType
                    tmpElement.Name = "int"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("int", tmpElement)

                    .Add("long")
                    tmpElement = New ElemType
                    tmpElement.Name = "long"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("long", tmpElement)

                    .Add("object")
                    tmpElement = New ElemType
                    tmpElement.Name = "object"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("object", tmpElement)

                    .Add("sbyte")
                    tmpElement = New ElemType
                    tmpElement.Name = "sbyte"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("sbyte", tmpElement)

                    .Add("short")
                    tmpElement = New ElemType
                    tmpElement.Name = "short"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("short", tmpElement)

                    .Add("string")
                    tmpElement = New ElemType
                    tmpElement.Name = "string"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("string", tmpElement)

                    .Add("uint")
                    tmpElement = New ElemType
                    tmpElement.Name = "uint"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("uint", tmpElement)

                    .Add("ulong")
                    tmpElement = New ElemType
                    tmpElement.Name = "ulong"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("ulong", tmpElement)

                    .Add("ushort")
                    tmpElement = New ElemType
                    tmpElement.Name = "ushort"
                    tmpElement.CanDelete = False
                    m_oFormCollection.Add("ushort", tmpElement)

                    'Add here the custom data types
                    Dim i As Integer
                    oUserTypes.GetFromRegistry()
                    ' Same user-type loop as the VB branch. Both languages read the same stored
                    ' names, because CUserTypes uses one settings key.
                    For i = 1 To 10
                        If oUserTypes.Item(i).Length > 0 AndAlso Not m_oFormCollection.Contains(oUserTypes.Item(i)) Then
                            lstAvailableTypes.Items.Add(oUserTypes.Item(i))
                            tmpElement = New ElemType
                            tmpElement.Name = oUserTypes.Item(i)
                            tmpElement.CanDelete = True
                            m_oFormCollection.Add(oUserTypes.Item(i), tmpElement)
                        End If
                    Next

                    lstAvailableTypes.SelectedIndex = .IndexOf("object")
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
            Case Globals.ELanguageType.eltOther
                'Do nothing here.
        End Select
        ' Clears types chosen in an earlier run, so each dialog starts with nothing chosen.
        lstTypes.Items.Clear()

        ' Blocks until Insert, Cancel or the window's own close button closes the form. OnClosing
        ' has saved the settings by the time this returns.
        Me.ShowDialog()
        ' The map is not needed once the dialog is gone. Dropping it means the list handlers can
        ' run again only after a new Init.
        m_oFormCollection.Clear()
        m_oFormCollection = Nothing

        If m_bOK Then
            Dim sCode As String = ""
            Select Case eeLanguageType
                Case Globals.ELanguageType.eltVBasic
                    ' The generator keeps the list box's item collection itself and reads it
                    ' inside GetCode. The form has closed by then, but its items are still there.
                    Dim vbInstance As New CGenerateVBCode(Me.cmbModifier.Text, _
                                                          Me.txtClassName.Text, _
                                                          Me.lstTypes.Items)
                    sCode = vbInstance.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                               chkGenerateComments.Checked, _
                                               GetDataTypeForComment())
                Case Globals.ELanguageType.eltCSharp
                    ' C# also takes an indent string, computed by GetCSIndent from m_CodeType and
                    ' m_CodeNamespace and passed on to ApplyRegion.
                    Dim csInstance As New CGenerateCSCode(Me.cmbModifier.Text, _
                                                          Me.txtClassName.Text, _
                                                          Me.lstTypes.Items, _
                                                          GetCSIndent(m_CodeType, _
                                                                      m_CodeNamespace))
                    sCode = csInstance.GetCode(chkEncloseTheInsertedTextInARegion.Checked, _
                                               chkGenerateComments.Checked, _
                                               GetDataTypeForComment())
                Case Globals.ELanguageType.eltOther
                    'F# code generation does not apply.
                    sCode = ""
            End Select

            Try
                ' The whole insertion is one undo step. Finally closes the context even if a step
                ' throws, and the Catch reports such a throw in a message.
                m_dteMain.UndoContext.Open("Insert custom formatter class: " & txtClassName.Text, False)
                'Now insert the code.
                'First position the text cursor at the end of the active class or namespace.
                Dim oEdtPtInsert As EditPoint
                Dim oEdtPt As EditPoint

                ' Priority order: end of the current type's body, then end of the namespace, then
                ' the start of the caret line.
                If m_CodeType Is Nothing = False Then
                    oEdtPtInsert = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint
                ElseIf m_CodeNamespace Is Nothing = False Then
                    oEdtPtInsert = m_CodeNamespace.EndPoint.CreateEditPoint
                Else
                    'If both are Nothing insert the code in the active document
                    oEdtPtInsert = m_TextDoc.Selection.ActivePoint.CreateEditPoint
                    oEdtPtInsert.StartOfLine()
                End If
                Dim lLineInsert As Integer
                ' Remembered so the first line of the inserted block can be found again for
                ' formatting and caret placement.
                lLineInsert = oEdtPtInsert.Line

                ' A second point does the inserting, so oEdtPtInsert can be brought back to the
                ' start of the block. After Insert, oEdtPt sits after the inserted text, which
                ' gives SmartFormat the end of its range.
                oEdtPt = oEdtPtInsert.CreateEditPoint

                'Now insert the code.
                Select Case m_eLanguageType
                    Case Globals.ELanguageType.eltCSharp
                        oEdtPt.StartOfLine()
                        ' Both languages insert at the start of the chosen point's line, so
                        ' whatever that line held moves below the new class.
                        oEdtPt.Insert(sCode)
                    Case Globals.ELanguageType.eltVBasic
                        oEdtPt.StartOfLine()
                        oEdtPt.Insert(sCode)
                    Case Globals.ELanguageType.eltOther
                        'Can't generate custom formatter class for F# applications.
                    Case Else
                        'Do nothing here.
                End Select
                ' Text inserted at or before this point shifts it, so it is reset to column 1 of
                ' the remembered line before formatting.
                oEdtPtInsert.MoveToLineAndOffset(lLineInsert, 1)
                ' Reformats from the start of the inserted block to the point left by Insert. The
                ' generated lines carry no indentation of their own and get it here.
                oEdtPtInsert.SmartFormat(oEdtPt)

                Dim oTxtSel As TextSelection = m_TextDoc.Selection
                ' Collapses the selection to column 1 of the first inserted line and scrolls it
                ' into view.
                oTxtSel.MoveToLineAndOffset(lLineInsert, 1, False)
                oTxtSel.ActivePoint.TryToShow()
            Catch ex As Exception
                ExceptionMessage("Exception while inserting the custom formatter class.", ex)
            Finally
                m_dteMain.UndoContext.Close()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Accepts only when ControlTextIsValid passes for the class name. If that call throws, the
    ''' empty Catch lets the dialog close as accepted anyway.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles cmdInsert.Click

        Try
            If ControlTextIsValid(txtClassName.Text, True) = False Then
                txtClassName.Focus()
                Exit Sub
            End If
        Catch
        End Try

        m_bOK = True
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cmdCancel.Click

        m_bOK = False
        Me.Close()

    End Sub

    Private Sub txtClassName_TextChanged(ByVal sender As Object, _
                                         ByVal e As System.EventArgs) _
                                         Handles txtClassName.TextChanged

        ' Insert needs a non-blank name and at least one chosen type. Add needs a non-blank name
        ' and something left to pick. The add and remove handlers repeat the same two rules after
        ' they change the lists.
        cmdInsert.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                            (lstTypes.Items.Count > 0)
        btnAdd.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                         (lstAvailableTypes.Items.Count > 0)

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_FormatterClass.htm")
        Catch ex As Exception
            ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected available type into the chosen list and marks its map entry ToFormat. It
    ''' then selects a neighbour, so repeated clicks walk down the list.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim i As Integer
        Dim iNdx As Integer
        Dim iCnt As Integer
        Dim iNextIndex As Integer

        Try

            'First check if the item being added already exists.
            For i = 0 To lstTypes.Items.Count - 1
                ' The comparison ignores case and surrounding spaces, so "Int" is not added when
                ' "int" is already chosen. For eltOther no duplicate check is made.
                If m_eLanguageType = Globals.ELanguageType.eltVBasic Then
                    If CStr(lstTypes.Items(i)).Trim.ToLower.Equals(Me.lstAvailableTypes.Text.Trim.ToLower) Then
                        'Item already added, so nothing left for us to do here.
                        Exit Sub
                    End If
                ElseIf m_eLanguageType = Globals.ELanguageType.eltCSharp Then
                    If CStr(lstTypes.Items(i)).Trim.ToLower.Equals(Me.lstAvailableTypes.Text.Trim.ToLower) Then
                        'Item already added, so nothing left for us to do here.
                        Exit Sub
                    End If
                End If
            Next

            iNdx = lstAvailableTypes.SelectedIndex
            iCnt = lstAvailableTypes.Items.Count
            If iNdx >= 0 Then
                ' Example: with 4 items and index 1 selected, iNextIndex is 1, the item that
                ' slides up after RemoveAt. With index 3 (the last) it becomes 2. With a single
                ' item it becomes -1, and the list ends up empty.
                If (iNdx >= 0 And iNdx < (iCnt - 1)) Then
                    iNextIndex = iNdx
                ElseIf (iNdx = iCnt - 1) Then
                    iNextIndex = iNdx - 1
                End If

                Dim tmpElement As ElemType
                tmpElement = New ElemType
                ' The map is keyed by the shown text. A missing key yields Nothing, and setting
                ' ToFormat on it then throws into the Catch below.
                tmpElement = m_oFormCollection.Item(lstAvailableTypes.Text)
                tmpElement.ToFormat = True
                lstTypes.Items.Add(lstAvailableTypes.Text)
                ' Leaves the available list but stays in the map, so llbNew_LinkClicked still
                ' rejects that name while it is chosen.
                lstAvailableTypes.Items.RemoveAt(iNdx)

            End If
            iCnt = lstAvailableTypes.Items.Count
            If iCnt > 0 Then
                ' When nothing was selected at the start, iNextIndex stays 0, so the first
                ' remaining item gets selected.
                If iNextIndex >= 0 AndAlso iNextIndex < iCnt Then
                    lstAvailableTypes.SelectedIndex = iNextIndex
                Else
                    lstAvailableTypes.SelectedIndex = 0
                End If
            Else
                ' With nothing left to delete the link is turned off;
                ' lstAvailableTypes_SelectedIndexChanged turns it back on for user types.
                llbDel.Enabled = False
            End If

            'Enable/Disable buttons here.
            btnRemove.Enabled = lstTypes.Items.Count > 0
            btnAdd.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                             (lstAvailableTypes.Items.Count > 0)
            cmdInsert.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                                (lstTypes.Items.Count > 0)
            ' Focus goes to whichever list still has items, so the user can keep working from the
            ' keyboard.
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
    ''' Mirrors btnAdd_Click. Moves the chosen type back to the available list, clears its ToFormat
    ''' flag and keeps a neighbouring item selected, using the same next-index rule.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim iNdx As Integer
        Dim iNextIndex As Integer
        Dim iCnt As Integer
        Dim tmpElement As ElemType
        Dim sTemp As String = ""
        Try
            iNdx = lstTypes.SelectedIndex
            iCnt = lstTypes.Items.Count
            ' Read before RemoveAt, because after removal the selection no longer names this item.
            sTemp = lstTypes.Text
            If iNdx >= 0 Then
                If (iNdx >= 0 And iNdx < (iCnt - 1)) Then
                    iNextIndex = iNdx
                ElseIf (iNdx = iCnt - 1) Then
                    iNextIndex = iNdx - 1
                End If

                tmpElement = New ElemType
                tmpElement = m_oFormCollection.Item(sTemp)
                tmpElement.ToFormat = False
                lstTypes.Items.RemoveAt(iNdx)
                ' The name comes from the map entry. Items.Add appends unless the list box is
                ' sorted, so the type need not return to its old position.
                lstAvailableTypes.Items.Add(tmpElement.Name)

            End If
            iCnt = lstTypes.Items.Count
            If iCnt > 0 Then
                If iNextIndex >= 0 AndAlso iNextIndex < iCnt Then
                    lstTypes.SelectedIndex = iNextIndex
                Else
                    lstTypes.SelectedIndex = 0
                End If
            End If
            ' Also requires a selection, matching lstTypes_SelectedIndexChanged.
            btnRemove.Enabled = (iCnt > 0) AndAlso (lstTypes.SelectedIndex >= 0)
            btnAdd.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                             (lstAvailableTypes.Items.Count > 0)
            cmdInsert.Enabled = (txtClassName.Text.Trim.Length > 0) And _
                                (lstTypes.Items.Count > 0)
            If lstTypes.Items.Count > 0 Then
                lstTypes.Focus()
            Else
                lstAvailableTypes.Focus()
            End If
            tmpElement = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception while removing types from formatting list.", ex)

        End Try
    End Sub

    ''' <summary>
    ''' With the default name, only the first 8 characters ("MyCustom") are selected, so typing
    ''' keeps the "Formatter" suffix. Any other text is selected in full.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles txtClassName.Enter
        Me.lblHint.Text = Me.sHinttxtClassName
        With Me.txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

#Region "  DoubleClick Events "

    Private Sub lstAvailableTypes_DoubleClick(ByVal sender As Object, _
                                              ByVal e As System.EventArgs) Handles lstAvailableTypes.DoubleClick

        ' A double-click reuses the button logic, including its duplicate check and selection
        ' move.
        btnAdd_Click(sender, e)

    End Sub

    Private Sub lstTypes_DoubleClick(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles lstTypes.DoubleClick

        btnRemove_Click(sender, e)

    End Sub

#End Region

    ''' <summary>
    ''' Each save step has its own Try, so one failure does not skip the rest. The timer is stopped
    ''' first, so no hint update arrives while the form closes. The base OnClosing runs last.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Me.oTmrDelayedHint Is Nothing = False Then
            Try
                Me.oTmrDelayedHint.Stop()
            Catch
            End Try
            Me.oTmrDelayedHint = Nothing
        End If

        Try
            ' The position is saved here and restored by the Load handler on the next showing.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing

        If m_oAppSettings_HKCU Is Nothing = False Then
            Try
                Select Case m_eLanguageType
                    Case Globals.ELanguageType.eltVBasic
                        ' Saved under the key for the current language; for eltOther no modifier
                        ' is saved.
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                            "VBModifier", CObj(Me.cmbModifier.SelectedIndex))
                    Case Globals.ELanguageType.eltCSharp
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                            "CSModifier", CObj(Me.cmbModifier.SelectedIndex))
                End Select
                ' Stored as 1 or 0, the form that CBool reads back in Init.
                m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                        "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                        "GenerateXmlComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
            Catch
            End Try
        End If

        ' Writes all 10 user-type slots, empty ones included, so names deleted in the dialog do
        ' not come back.
        Try
            'Save user types to registry here
            oUserTypes.SaveToRegistry()
        Catch
        End Try


        'Try to release references here.
        Try
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

    Private Sub lstTypes_SelectedIndexChanged(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles lstTypes.SelectedIndexChanged
        On Error Resume Next

        ' Remove is usable only while an item is actually selected.
        btnRemove.Enabled = (lstTypes.Items.Count > 0) AndAlso (lstTypes.SelectedIndex >= 0)

    End Sub

    ''' <summary>
    ''' Raised from inside MyBase.OnLoad, so it runs before OnLoad sets the fonts and hints. It
    ''' needs the HKCU settings and DTE that Init stored.
    ''' </summary>
    Private Sub FCustomFormatter_Load(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)

        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With
    End Sub

    Private Function GetDataTypeForComment() As String
        Dim i As Integer
        Dim sTemp As String = ""

        sTemp = sTemp & "Data types this class formats:" & vbCrLf

        For i = 0 To lstTypes.Items.Count - 1
            sTemp = sTemp & "    TODO: Detail how this class formats the '" & _
                            CStr(lstTypes.Items(i)).Trim & "' data type here" & _
                            vbCrLf
        Next

        Return sTemp
    End Function

    ''' <summary>
    ''' The Enter handlers set the hint at once, without the timer delay used for mouse moves.
    ''' </summary>
    Private Sub cmbModifier_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbModifier.Enter
        Me.lblHint.Text = Me.sHintcmbModifier
    End Sub

    Private Sub lstAvailableTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.Enter
        Me.lblHint.Text = Me.sHintlstAvailableTypes
    End Sub

    Private Sub lstTypes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTypes.Enter
        Me.lblHint.Text = Me.sHintlstTypes
    End Sub

    Private Sub btnAdd_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Enter
        Me.lblHint.Text = Me.sHintbtnAdd
    End Sub

    Private Sub btnRemove_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Enter
        Me.lblHint.Text = Me.sHintbtnRemove
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        Me.lblHint.Text = Me.sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        Me.lblHint.Text = Me.sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Enter
        Me.lblHint.Text = Me.sHintcmdHelp
    End Sub

    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Enter
        Me.lblHint.Text = Me.sHintcmdCancel
    End Sub

    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsert.Enter
        Me.lblHint.Text = Me.sHintcmdInsert
    End Sub

    ''' <summary>
    ''' Asks for a type name and rejects an empty answer or a name already in the map. Otherwise it
    ''' adds the name as a deletable type to the list, the map and the front of the stored user
    ''' types.
    ''' </summary>
    Private Sub llbNew_LinkClicked(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbNew.LinkClicked
        Dim strTestType As String = ""
        Dim tmpElem As ElemType

        Try
            strTestType = InputBox("Add new type:", "CodeSMART", "")
            ' Cancelling InputBox returns an empty string, which is handled like no input.
            If strTestType.Length = 0 Then Exit Sub
            ' Contains matches exact text, in both lists: m_oFormCollection holds every type shown.
            If m_oFormCollection.Contains(strTestType) Then
                MsgBox("Type already exists.", )
                Exit Sub
            End If


            tmpElem = New ElemType
            tmpElem.Name = strTestType
            tmpElem.CanDelete = True
            m_oFormCollection.Add(strTestType, tmpElem)
            lstAvailableTypes.Items.Add(strTestType)
            lstAvailableTypes.SelectedIndex = lstAvailableTypes.Items.IndexOf(strTestType)
            ' CUserTypes.Add puts the name in slot 1 and shifts the others down. With 10 names
            ' already stored, the one in slot 10 is dropped and will not be loaded next time.
            oUserTypes.Add(strTestType)
        Catch ex As Exception
            ExceptionMessage("Exception while adding types to list.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a user-added type, after confirmation, from the list, the map and the stored user
    ''' types. Built-in names pass the confirmation but are left in place.
    ''' </summary>
    Private Sub llbDel_LinkClicked(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbDel.LinkClicked
        Dim sTemp As String = ""
        Dim iNdx As Integer
        Dim iNextIndex As Integer
        Dim iCnt As Integer
        Dim tmpElement As ElemType

        Try
            iNdx = lstAvailableTypes.SelectedIndex
            iCnt = lstAvailableTypes.Items.Count
            sTemp = lstAvailableTypes.Text
            ' Empty selection text means there is nothing to delete.
            If sTemp.Length = 0 Then Exit Sub

            If iNdx >= 0 Then
                If (iNdx >= 0 And iNdx < (iCnt - 1)) Then
                    iNextIndex = iNdx
                ElseIf (iNdx = iCnt - 1) Then
                    iNextIndex = iNdx - 1
                End If

                If MsgBox("Do you want to delete the '" & sTemp & "' item?", MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Ok Then
                    tmpElement = New ElemType
                    tmpElement = m_oFormCollection.Item(sTemp)
                    ' Built-in types have CanDelete False, so a confirmed delete does nothing for
                    ' them. For a user type, Deleted is set and the ElemType leaves
                    ' m_oFormCollection, so a new type with the same name can be added again.
                    If tmpElement.CanDelete Then
                        tmpElement.Deleted = True
                        m_oFormCollection.Remove(sTemp)
                        lstAvailableTypes.Items.RemoveAt(lstAvailableTypes.SelectedIndex)
                        ' CUserTypes.Remove matches ignoring case and spaces and shifts the later
                        ' slots up.
                        oUserTypes.Remove(sTemp)
                    End If
                End If
            End If
            ' Same next-selection rule as btnAdd_Click. If the delete is cancelled or refused
            ' while the last item is selected, this moves the selection to the item above it.
            iCnt = lstAvailableTypes.Items.Count
            If iCnt > 0 Then
                If iNextIndex >= 0 AndAlso iNextIndex < iCnt Then
                    lstAvailableTypes.SelectedIndex = iNextIndex
                Else
                    lstAvailableTypes.SelectedIndex = 0
                End If
            End If
            lstAvailableTypes.Focus()
            tmpElement = Nothing
        Catch ex As Exception
            ExceptionMessage("Exception while removing types from list.", ex)
        End Try
    End Sub

    Private Sub llbNew_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbNew.Enter
        Me.lblHint.Text = Me.sHintllbNew
    End Sub

    Private Sub llbDel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDel.Enter
        Me.lblHint.Text = Me.sHintllbDel
    End Sub

    ''' <summary>
    ''' Enables the delete link only for entries whose map entry has CanDelete True. Errors here,
    ''' including a missing map entry, are ignored by On Error Resume Next.
    ''' </summary>
    Private Sub lstAvailableTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailableTypes.SelectedIndexChanged
        Dim sTemp As String = ""
        Dim tmpElement As ElemType
        On Error Resume Next
        sTemp = lstAvailableTypes.Text
        If sTemp.Length = 0 Then Exit Sub

        tmpElement = New ElemType
        tmpElement = m_oFormCollection.Item(sTemp)
        If tmpElement.CanDelete = False Then
            llbDel.Enabled = False
        Else
            llbDel.Enabled = True
        End If
        tmpElement = Nothing
    End Sub

    ''' <summary>
    ''' The base OnLoad raises Load first, so the default name and saved position are in place
    ''' before the fonts are applied. ClearDescription(-1, -1) then starts the timer that shows the
    ''' default hint.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)
        ' Fonts are taken from the IDE through m_dteMain.
        SetControlFont(txtClassName, m_dteMain)
        SetControlFont(lstAvailableTypes, m_dteMain)
        SetControlFont(lstTypes, m_dteMain)

        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Opens the naming standards manager with the same host objects Init received, and reports any
    ''' failure in a message.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Dim oNS As SyvoRix.CodeSMART10.Standards.StandardsManager

        Try
            oNS = New SyvoRix.CodeSMART10.Standards.StandardsManager(m_dteMain, m_addinMain, Me.m_oAppSettings_HKCU, Me.m_oAppSettings_HKLM, Me.m_oDBServer, m_Workspace)
            oNS.ShowManager()
        Catch ex As Exception
            ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        Me.lblHint.Text = Me.sHintbtnStandards
    End Sub

    ''' <summary>
    ''' Called once from OnLoad. The Enter and MouseMove handlers only read these strings.
    ''' </summary>
    Private Sub SetHintVariables()
        'Set here the hint variables.
        Me.sHinttxtClassName = "Enter here a valid name for the custom formatter class. Please note that you " & _
                               "should use the 'Formatter' suffix."
        Me.sHintcmbModifier = "Select an appropriate modifier for the new formatter class."
        Me.sHintlstAvailableTypes = "List of available types that can be formatted by the custom formatter " & _
                                    "class. You may extend this list by adding your own types."
        Me.sHintlstTypes = "List of all the types that will be formatted by the new custom formatter " & _
                           "class."
        Me.sHintbtnAdd = "Add the selected type to the list of types that will be formatted by the custom " & _
                         "formatter class."
        Me.sHintbtnRemove = "Remove the selected type from the list of types to be formatted by the custom " & _
                            "formatter class."
        Me.sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments " & _
                                      "generated by CodeSMART."
        Me.sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        Me.sHintcmdHelp = "Click to open this subsystem's online documentation."
        Me.sHintcmdCancel = "Click to cancel changes and close this dialog."
        Me.sHintcmdInsert = "Click to close this dialog and insert the generated code into the active " & _
                            "document window."
        Me.sHintllbNew = "Add a new custom type to the list of available types."
        Me.sHintllbDel = "Remove the selected custom type from the list of available types."
        Me.sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

    ''' <summary>
    ''' Each MouseMove handler passes its control-relative mouse position and its hint to
    ''' SetDelayedHint, which shows the hint 500 ms after it last changed.
    ''' </summary>
    Private Sub txtClassName_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtClassName.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHinttxtClassName)
    End Sub

    Private Sub cmbModifier_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbModifier.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmbModifier)
    End Sub

    Private Sub lstAvailableTypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAvailableTypes.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintlstAvailableTypes)
    End Sub

    Private Sub lstTypes_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstTypes.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintlstTypes)
    End Sub

    Private Sub btnAdd_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnAdd.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnAdd)
    End Sub

    Private Sub btnRemove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRemove.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnRemove)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdHelp)
    End Sub

    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdCancel)
    End Sub

    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintcmdInsert)
    End Sub

    Private Sub llbNew_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbNew.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintllbNew)
    End Sub

    Private Sub llbDel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDel.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintllbDel)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Moving over the form itself, outside any control, brings back the default hint through the
    ''' same delay. OnLoad calls this with (-1, -1) to force the first update.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "Select or move your mouse over a setting to see a quick explanation here.")
    End Sub

    ''' <summary>
    ''' Restarts the 500 ms countdown only when ShowDescription reports a new position and the hint
    ''' differs from the pending one, so the label updates once the mouse settles.
    ''' SynchronizingObject makes Elapsed run on the form's thread, which it needs in order to set
    ''' lblHint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, _
                               ByVal Y As Integer, _
                               Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")

        If Me.ShowDescription(X, Y) Then
            If sHint <> Me.sDelayedHint Then
                Me.sDelayedHint = sHint
                If Me.oTmrDelayedHint Is Nothing Then
                    Me.oTmrDelayedHint = New Timers.Timer
                    Me.oTmrDelayedHint.Interval = 500
                    Me.oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop followed by Start restarts the full interval instead of keeping time
                ' already counted.
                Me.oTmrDelayedHint.Stop()
                Me.oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer so that each restart yields a single label update. An empty pending hint
    ''' falls back to the default text.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        Me.oTmrDelayedHint.Stop()
        If Me.sDelayedHint.Length > 0 Then
            Me.lblHint.Text = Me.sDelayedHint
        Else
            Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reports whether the mouse position changed since the last call; (-1, -1) always counts as
    ''' changed. The Static values are shared by every control's handler and start at 0, so a first
    ''' call at (0, 0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                     Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer

        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            Return False
        Else
            iLastX = X
            iLastY = Y
            Return True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Me.ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Produces C# source for the formatter class from the modifier, class name, chosen types and
    ''' an indent string for the region.
    ''' </summary>
    Private Class CGenerateCSCode
        Private sModifier As String = ""
        Private sClassName As String = ""
        ''' <summary>
        ''' Holds the list box's collection itself, read when GetCode runs.
        ''' </summary>
        Private ListItems As ListBox.ObjectCollection
        Private sCSIndent As String = ""

        Public Sub New(ByVal Modifier As String, _
                       ByVal ClassName As String, _
                       ByVal colItems As ListBox.ObjectCollection, _
                       ByVal CSIndent As String)

            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
            sCSIndent = CSIndent
        End Sub

        ''' <summary>
        ''' Concatenates the class text: an optional class XML comment, the class header, GetFormat
        ''' and Format. GetFormat returns this for ICustomFormatter and otherwise the current
        ''' culture's provider. Format starts from IFormattable.ToString or plain ToString, then
        ''' runs one block per chosen type. Every comment helper here gets False as its last
        ''' argument, where the VB generator passes True.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal DataTypeForComment As String) As String

            Dim sTemp As String
            Dim sCode As String
            ' The leading NewLine separates the class from the text already on the lines before
            ' the insertion point.
            sTemp = System.Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, False), "")) & _
            sModifier & " class " & sClassName & " : IFormatProvider, ICustomFormatter" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, _
                GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, False), _
                GetStdComment(S_IFORMATPROVIDER_GETFORMAT, False))) & _
            "public object GetFormat(Type formatType)" & Environment.NewLine & _
            "{" & Environment.NewLine & _
            "if (formatType == typeof(ICustomFormatter)) return this;" & Environment.NewLine & _
            Environment.NewLine & _
            "return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType);" & Environment.NewLine & _
            "}" & Environment.NewLine & _
            Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, _
                GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, False), _
                GetStdComment(S_ICUSTOMFORMATTER_FORMAT, False))) & _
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

            ' The region label quotes the class name, for example 'MyFormatter' custom formatter
            ' class. A trailing NewLine is added in both branches.
            If EncloseInRegion Then
                sCode = ApplyRegion(sTemp, _
                                    "'" & sClassName & "' custom formatter class", _
                                    Globals.ELanguageType.eltCSharp, sCSIndent) & Environment.NewLine
            Else
                sCode = sTemp & Environment.NewLine
            End If

            Return sCode
        End Function

        Private Function GetDataTypeCode() As String
            Dim sTemp As String = ""
            Dim sDataType As String = ""

            Dim i As Integer

            For i = 0 To ListItems.Count - 1
                sDataType = CStr(ListItems.Item(i)).Trim

                sTemp = sTemp & Environment.NewLine & _
                        GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sDataType & "'", False) & _
                        "if (arg.GetType() == typeof(" & sDataType & ")) " & Environment.NewLine & _
                        "{" & Environment.NewLine & _
                        "// TODO: Provide your own format implementation for the '" & sDataType & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                        "return s;" & Environment.NewLine & _
                        "}" & Environment.NewLine
            Next

            Return sTemp

        End Function

    End Class

    ''' <summary>
    ''' Same structure as CGenerateCSCode in Visual Basic syntax. It adds Implements clauses to the
    ''' class and both methods and passes an empty indent to ApplyRegion.
    ''' </summary>
    Private Class CGenerateVBCode
        Private sModifier As String = ""
        Private sClassName As String = ""
        Private ListItems As ListBox.ObjectCollection

        Public Sub New(ByVal Modifier As String, _
                       ByVal ClassName As String, _
                       ByVal colItems As ListBox.ObjectCollection)
            sModifier = Modifier
            sClassName = ClassName
            ListItems = colItems
        End Sub

        ''' <summary>
        ''' The IFormattable test uses TypeOf ... Is and then DirectCast, in place of the C#
        ''' as-and-null check. Every comment helper gets True as its last argument.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal DataTypeForComment As String) As String

            Dim sTemp As String
            Dim sCode As String
            sTemp = System.Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, GetXmlComment("TODO: Describe this custom formatter class here", DataTypeForComment, True), "")) & _
            sModifier & " Class " & sClassName & Environment.NewLine & _
            "Implements IFormatProvider, ICustomFormatter" & Environment.NewLine & _
            Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, _
                GetXmlComment(S_IFORMATPROVIDER_GETFORMAT_SUMMARY, S_IFORMATPROVIDER_GETFORMAT, True), _
                GetStdComment(S_IFORMATPROVIDER_GETFORMAT, True))) & _
            "Public Function GetFormat (ByVal formatType as Type) as Object _" & Environment.NewLine & _
            "       Implements IFormatProvider.GetFormat" & Environment.NewLine & _
            Environment.NewLine & _
            "If formatType Is GetType(ICustomFormatter) Then return Me" & Environment.NewLine & _
            Environment.NewLine & _
            "Return System.Threading.Thread.CurrentThread.CurrentCulture.GetFormat(formatType)" & Environment.NewLine & _
            Environment.NewLine & _
            "End Function" & Environment.NewLine & _
            Environment.NewLine & _
            CStr(IIf(GenerateXmlComments, _
                GetXmlComment(S_ICUSTOMFORMATTER_FORMAT_SUMMARY, S_ICUSTOMFORMATTER_FORMAT, True), _
                GetStdComment(S_ICUSTOMFORMATTER_FORMAT, True))) & _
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

            If EncloseInRegion Then
                sCode = ApplyRegion(sTemp, "'" & sClassName & "' custom formatter class", Globals.ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                sCode = sTemp & Environment.NewLine
            End If

            Return sCode
        End Function

        Private Function GetDataTypeCode() As String
            Dim sTemp As String = ""
            Dim sDataType As String = ""

            Dim i As Integer

            For i = 0 To ListItems.Count - 1
                sDataType = CStr(ListItems.Item(i)).Trim

                sTemp = sTemp & Environment.NewLine & _
                        GetStdComment(S_CUSTOM_FORMAT_FOR_TYPE & "'" & sDataType & "'", True) & _
                        "If (arg.GetType() is GetType(" & sDataType & ")) Then" & Environment.NewLine & _
                        Environment.NewLine & _
                        "' TODO: Provide your own format implementation for the '" & sDataType & S_PROVIDE_YOUR_FORMAT2 & Environment.NewLine & _
                        "Return s" & Environment.NewLine & _
                        Environment.NewLine & _
                        "End If" & Environment.NewLine
            Next

            Return sTemp

        End Function

    End Class

    ''' <summary>
    ''' Record stored in the map for each name. CanDelete is False for built-in names and True for
    ''' user-added ones. ToFormat follows whether the name is in the chosen list. Deleted is set by
    ''' llbDel_LinkClicked just before the record leaves the map.
    ''' </summary>
    Private Class ElemType
        Private m_bToFormat As Boolean = False
        ''' <summary>
        ''' No initializer, so it is False until set; every creation in the form sets it explicitly.
        ''' </summary>
        Private m_bCanDelete As Boolean
        Private m_bDeleted As Boolean = False
        Private m_strName As String = ""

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
    ''' Fixed list of user type names in slots 1 to m_iMaxUserTypes, newest first. Loaded from and
    ''' saved to the settings as values UserType1, UserType2 and so on under S_KEY. Slot 0 is never
    ''' used.
    ''' </summary>
    Private Class CUserTypes
        Private S_KEY As String = ""
        Private m_iMaxUserTypes As Integer
        ''' <summary>
        ''' The array holds 100 entries and only indexes 1 to m_iMaxUserTypes are read or written,
        ''' so the limit passed to New must stay at most 99.
        ''' </summary>
        Private m_aUserTypes(99) As String
        Private m_oApp As CAppSettings

        Public Sub New(ByVal MaxUserTypes As Integer, _
                       ByVal AppObject As CAppSettings, _
                       ByVal sRegKey As String)
            MyBase.New()
            m_iMaxUserTypes = MaxUserTypes
            m_oApp = AppObject
            ' With the form's key this becomes AdvancedCodeBuilders\CustomFormatter\UserTypes.
            S_KEY = sRegKey & "\UserTypes"
        End Sub

        Public Sub GetFromRegistry()
            Dim i As Integer

            Try
                For i = 1 To m_iMaxUserTypes
                    ' A missing value comes back as the empty-string default. An exception stops
                    ' the loop and leaves the later slots as they were.
                    m_aUserTypes(i) = CStr(m_oApp.GetSetting(S_KEY, "UserType" & CStr(i), ""))
                Next
            Catch
            End Try
        End Sub

        Public Sub SaveToRegistry()
            Dim i As Integer

            For i = 1 To m_iMaxUserTypes
                ' Empty slots are written too, which clears names that were removed.
                m_oApp.SaveSetting(S_KEY, "UserType" & CStr(i), CObj(m_aUserTypes(i)))
            Next
        End Sub

        ''' <summary>
        ''' Finds the first slot that matches ignoring case and surrounding spaces, shifts the later
        ''' slots up one and clears the last. With a limit of 10 and a match in slot 3, slots 4 to
        ''' 10 move to 3 to 9 and slot 10 becomes empty. With no match, index stays 0 and nothing
        ''' changes.
        ''' </summary>
        Public Sub Remove(ByVal Name As String)
            Dim i As Integer
            Dim index As Integer

            For i = 1 To m_iMaxUserTypes
                If m_aUserTypes(i).Trim.ToLower.Equals(Name.Trim.ToLower) Then
                    index = i
                    Exit For
                End If
            Next

            If index = 0 Then Exit Sub

            ' A match in the last slot is simply cleared, since nothing after it needs shifting.
            If index = m_iMaxUserTypes Then
                m_aUserTypes(index) = ""
                Exit Sub
            End If

            For i = index To m_iMaxUserTypes - 1
                m_aUserTypes(i) = m_aUserTypes(i + 1)
            Next i
            m_aUserTypes(m_iMaxUserTypes) = ""

        End Sub

        ''' <summary>
        ''' Pushes every slot down one and puts the new name in slot 1, losing the name in the last
        ''' slot. There is no duplicate check here; llbNew_LinkClicked checks the map before calling
        ''' this.
        ''' </summary>
        Public Sub Add(ByVal Item As String)
            Dim i As Integer

            For i = Me.m_iMaxUserTypes To 2 Step -1
                m_aUserTypes(i) = m_aUserTypes(i - 1)
            Next
            m_aUserTypes(1) = Item
        End Sub

        ''' <summary>
        ''' Returns the slot as stored, counting from 1; the callers loop over 1 to 10.
        ''' </summary>
        Public Function Item(ByVal i As Integer) As String
            Item = m_aUserTypes(i)
        End Function

    End Class

    ''' <summary>
    ''' Typed dictionary of ElemType records keyed by type name, built on DictionaryBase. Its inner
    ''' Hashtable compares string keys exactly, so "int" and "Int" are different keys.
    ''' </summary>
    <Serializable()> _
    Private Class ElemTypeCollection
        Inherits DictionaryBase

#Region " ElemTypeCollection: Constructors & Enumerators "

        Public Sub New()

            MyBase.New()

        End Sub

        ''' <summary>
        ''' Copy constructor: it adds the same ElemType objects under the same keys, so both
        ''' collections share the records.
        ''' </summary>
        Public Sub New(ByVal eleValue As ElemTypeCollection)

            MyBase.New()

            Me.AddRange(eleValue)

        End Sub

        Public Sub AddRange(ByVal eleValue As ElemTypeCollection)

            Dim intLoop As Integer = 0
            ' For an empty source these are zero-length arrays, and the loop below does nothing.
            Dim objKeys(eleValue.Count - 1) As Object
            Dim eleValues(eleValue.Count - 1) As Object

            eleValue.Keys.CopyTo(objKeys, 0)
            ' Keys and Values of the same Hashtable enumerate in matching order, so index n pairs
            ' each key with its own value.
            eleValue.Values.CopyTo(eleValues, 0)

            While intLoop < eleValue.Count

                Me.Add(objKeys(intLoop), DirectCast(eleValues(intLoop), ElemType))

                intLoop = intLoop + 1

            End While

        End Sub

        Public Sub New(ByVal objKeys() As Object, ByVal eleValue As ElemType())

            MyBase.New()

            Me.AddRange(objKeys, eleValue)

        End Sub

        ''' <summary>
        ''' objKeys must hold at least as many entries as eleValues. A duplicate key throws from Add
        ''' partway through, leaving the earlier pairs added.
        ''' </summary>
        Public Sub AddRange(ByVal objKeys() As Object, ByVal eleValues As ElemType())

            Dim intLoop As Integer

            For intLoop = 0 To eleValues.Length - 1

                Me.Add(objKeys(intLoop), eleValues(intLoop))

            Next

        End Sub

        ''' <summary>
        ''' Get returns Nothing for a key that is not present; Set adds the key or replaces its
        ''' value.
        ''' </summary>
        Default Public Property Item(ByVal objKey As Object) As ElemType

            Get

                Return DirectCast(Dictionary(objKey), ElemType)

            End Get

            Set(ByVal Value As ElemType)

                Dictionary(objKey) = Value

            End Set


        End Property

        Public ReadOnly Property Keys() As ICollection

            Get

                Return (Dictionary.Keys)

            End Get

        End Property

        Public ReadOnly Property Values() As ICollection

            Get

                Return (Dictionary.Values)

            End Get

        End Property

        ''' <summary>
        ''' Throws on a key that is already present, which is why GenerateCode and
        ''' llbNew_LinkClicked test Contains before adding user names.
        ''' </summary>
        Public Sub Add(ByVal objKey As Object, ByVal eleValue As ElemType)

            Dictionary.Add(objKey, eleValue)

        End Sub


        Public Function Contains(ByVal objKey As Object) As Boolean

            Return (Dictionary.Contains(objKey))

        End Function


        Public Sub CopyTo(ByVal eleArray() As ElemType, ByVal intIndex As Integer)

            Dictionary.CopyTo(eleArray, intIndex)

        End Sub

        ''' <summary>
        ''' Removing a key that is not present leaves the collection unchanged.
        ''' </summary>
        Public Sub Remove(ByVal objKey As Object)

            Dictionary.Remove(objKey)

        End Sub

        ''' <summary>
        ''' Each item the enumerator yields is a DictionaryEntry whose Value is an ElemType.
        ''' </summary>
        Public Function GetEnumerator() As ElemTypeEnumerator

            Return New ElemTypeEnumerator(Me)

        End Function

        ''' <summary>
        ''' Thin wrapper that forwards every member to the enumerator of the underlying dictionary.
        ''' </summary>
        Public Class ElemTypeEnumerator
            Implements IDictionaryEnumerator

            Private iDiBaseEnumerator As IDictionaryEnumerator

            Public Sub New(ByVal eleMappings As ElemTypeCollection)

                MyBase.New()

                iDiBaseEnumerator = DirectCast(eleMappings, IDictionary).GetEnumerator()

            End Sub

            Public ReadOnly Property Key() As Object Implements IDictionaryEnumerator.Key

                Get

                    Return (iDiBaseEnumerator.Key)

                End Get

            End Property

            Public ReadOnly Property Value() As Object Implements IDictionaryEnumerator.Value

                Get

                    Return (iDiBaseEnumerator.Value)

                End Get

            End Property

            Public ReadOnly Property Entry() As DictionaryEntry Implements IDictionaryEnumerator.Entry

                Get

                    Return (iDiBaseEnumerator.Entry())

                End Get

            End Property

            Public ReadOnly Property Current() As Object Implements IEnumerator.Current

                Get

                    Return (iDiBaseEnumerator.Current())

                End Get

            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext

                Return (iDiBaseEnumerator.MoveNext())

            End Function


            Public Sub Reset() Implements IEnumerator.Reset

                iDiBaseEnumerator.Reset()

            End Sub

        End Class

#End Region

    End Class

#End Region

End Class
