' Mirrors the components of the active forms designer in a tool-window tree hosted by a COM
' control. NewWindowActivated caches the designer host and its change, selection and
' designer-event services. Change notifications record the selected key in m_sSelCompKey and start
' a 100 ms timer, whose Elapsed handler calls RefreshTree. RefreshTree reads the host container
' into AComponent records (ProcessComponents), orders them parent by parent (SortItems) and passes
' them to the control (RebuildTree). Commands raised by the control come back through
' ExecuteCommand to select, delete, rename or restack components on the designer. The flags
' m_bCanRefresh, m_bTransactionInProgress and m_bStopEventTriggers keep refreshes from re-entering
' or running during a designer transaction.
Namespace SubsystemDesigner
Public Class DesignerExplorer
    ''' <summary>
    ''' One tree row per designer component. AddComponent or ProcessComponents fills the public
    ''' fields and then calls SetData, which derives NodeText and Weight from them. The three
    ''' display flags are fixed by the constructor, so a change of settings shows only after
    ''' RefreshTree builds new records.
    ''' </summary>
    Private Class AComponent
        Public AssemblyName As String
        Public ClassName As String
        Public Component As System.ComponentModel.IComponent
        Public ControlType As String
        ''' <summary>
        ''' Site name of the component, or the parent key, a dot and the site name when AddComponent
        ''' is given a parent record. Other records point at this value through ParentKey. ParentKey
        ''' is empty for the root and equals NONVISUAL for components filed under the nonvisual
        ''' folder.
        ''' </summary>
        Public Key As String
        ''' <summary>
        ''' Position X.
        ''' </summary>
        ''' <remarks></remarks>
        Public Left As Short
        Public Name As String
        ''' <summary>
        ''' Text modified (like Name[Text]).
        ''' </summary>
        ''' <remarks></remarks>
        Public NodeText As String
        ''' <summary>
        ''' True when the component casts to a Windows Forms Control. RebuildTree passes it to the
        ''' tree, except for menu separators, which it forces to True.
        ''' </summary>
        Public IsControl As Boolean
        ''' <summary>
        ''' Governs how this record's own children are ordered. When False, SortItems keeps them in
        ''' container order under the TabOrder and Weight sorts, though the alphabetic sort still
        ''' applies. AddComponent sets it False for menus and for components whose parent is a
        ''' ListView, ToolBar or StatusBar.
        ''' </summary>
        Public CanSortByLocationAndByTabOrder As Boolean
        Public ParentKey As String
        ''' <summary>
        ''' Read from the TabIndex property. A component without one keeps the index AddComponent
        ''' received, which is Integer.MaxValue from ProcessComponents, so it comes last in tab
        ''' order.
        ''' </summary>
        Public TabIndex As Integer
        Public TabStop As Boolean
        ''' <summary>
        ''' Original Text.
        ''' </summary>
        ''' <remarks></remarks>
        Public Text As String
        ''' <summary>
        ''' Position Y.
        ''' </summary>
        ''' <remarks></remarks>
        Public Top As Short
        ''' <summary>
        ''' Position key for the weight sort, computed by CalculateWeight from Left and Top; lower
        ''' values sort first.
        ''' </summary>
        Public Weight As Double
        Private m_bShowTextName As Boolean
        Private m_bShowType As Boolean
        Private m_bShortFormForSWF As Boolean

        ''' <summary>
        ''' Captures the caption settings that ProcessCaption reads. RefreshTree rereads them from
        ''' the user settings before each rebuild.
        ''' </summary>
        Public Sub New(ByVal ShowText As Boolean, ByVal ShowType As Boolean, ByVal ShortForm As Boolean)
            Me.m_bShowTextName = ShowText
            Me.m_bShowType = ShowType
            Me.m_bShortFormForSWF = ShortForm
        End Sub

        ''' <summary>
        ''' Must be called after Key, Name, Text, ControlType, Left and Top are set. Rows get the
        ''' formatted caption, except the NONVISUAL folder, whose NodeText is its Name (equal to
        ''' NONVISUAL). The comparers test for that value to push the folder after its siblings.
        ''' </summary>
        Public Sub SetData()
            If Me.Key <> NONVISUAL Then
                Me.NodeText = ProcessCaption(Me.Text)
            Else
                Me.NodeText = Me.Name
            End If

            Me.Weight = CalculateWeight(Me.Left, Me.Top)
        End Sub

        ''' <summary>
        ''' Left and Top arrive as Short and widen to Long. When either one holds NOTDEFINED, the
        ''' large sentinel is returned, so a component with no position sorts after every positioned
        ''' sibling; the largest Short position gives a weight below 500000.
        ''' </summary>
        Private Function CalculateWeight(ByVal Left As Long, ByVal Top As Long) As Double
            Dim Ret As Double = 1.79769313486232E+14

            If Not (Left = NOTDEFINED Or Top = NOTDEFINED) Then
                Dim horSpacing As Long = 6
                Dim verSpacing As Long = 16
                ' Top is reduced by one sixth before the row scaling, and the division is done in
                ' Double. Example: Left = 10, Top = 30 gives (30 - 5) * 16 + 10 = 410. Left = 200,
                ' Top = 24 gives (24 - 4) * 16 + 200 = 520, so the second sorts later although it
                ' is higher on the form.
                Ret = (Top - CDbl(Top) / CDbl(horSpacing)) * verSpacing + Left
            End If

            Return Ret
        End Function

        ''' <summary>
        ''' Builds the tree caption from Text, Name and, if enabled, ControlType. With
        ''' m_bShowTextName the text leads and the name is in brackets; otherwise the name leads and
        ''' the text is in brackets. Empty text shows as "...", and text is cut at its first line
        ''' break and shortened beyond 20 characters. The type is appended after a space when
        ''' m_bShowType is set.
        ''' </summary>
        Private Function ProcessCaption(ByVal sText As String) As String
            Dim iIndex As Integer = -1
            Dim sRet As String
            Dim sControlType As String = Me.ControlType

            ' With the short form, only the part after the last dot is shown:
            ' System.Windows.Forms.Button becomes Button. A type with no dot, with its only dot at
            ' index 0, or ending in a dot is kept whole.
            If Me.m_bShowType Then
                If Me.m_bShortFormForSWF Then
                    If sControlType.LastIndexOf(".") > 0 AndAlso sControlType.EndsWith(".") = False Then
                        sControlType = sControlType.Substring(sControlType.LastIndexOf(".") + 1)
                    End If
                End If
            End If

            If Me.m_bShowTextName Then
                ' Show Text, name and type
                If Len(Trim(sText)) = 0 Then
                    ' There is no text. Show only name and type.
                    If Me.m_bShowType Then
                        ' Show Text, name and type
                        If Me.m_bShortFormForSWF Then
                            ' Example with name Button1 and short type Button: "... [Button1]
                            ' Button". With the type hidden the result is "... [Button1]".
                            Return "... [" & Me.Name & "] " & sControlType
                        Else
                            Return "... [" & Me.Name & "] " & Me.ControlType
                        End If
                    End If
                    Return "... [" & Me.Name & "]"
                End If

                ' Every ampersand is removed, so "&OK" shows as "OK".
                sText = Replace(sText, "&", "")

                ' Returns the index on the first occurance of either CrLf vbCrLf or vbLf control characters within the text.
                iIndex = sText.IndexOf(Environment.NewLine)
                ' The three searches run in this order and stop at the first hit. So for "A", Lf,
                ' "B", CrLf, "C" the cut falls at the CrLf, and the earlier lone Lf stays in the
                ' text.
                If iIndex = -1 Then
                    iIndex = sText.IndexOf(vbCrLf)
                    If iIndex = -1 Then
                        iIndex = sText.IndexOf(vbLf)
                    End If
                End If

                ' A break at index 0 is not cut, so text that starts with a line break keeps it.
                ' Example: "Line1", CrLf, "Line2" becomes "Line1...".
                If iIndex > 0 Then
                    ' The text contains a control character.
                    sText = sText.Substring(0, iIndex) & "..."
                End If

                ' The length test uses the trimmed text, but the cut takes the first 20 characters
                ' of the untrimmed text. Example: "Please enter the password" (25 characters) on
                ' txtPwd becomes "Please enter the pas... [txtPwd]".
                If Len(Trim(sText)) > 20 Then
                    ' The text will be truncated.
                    sRet = Strings.Left(sText, 20) & "... [" & Name & "]"
                    If Me.m_bShowType Then
                        If Me.m_bShortFormForSWF Then
                            sRet = sRet & " " & sControlType
                        Else
                            sRet = sRet & " " & Me.ControlType
                        End If
                    End If
                Else
                    ' The text will entirely be visible.
                    If Me.m_bShowType Then
                        If Me.m_bShortFormForSWF Then
                            ' Example: text OK, name btnOk and short type Button give "OK [btnOk]
                            ' Button".
                            sRet = sText & " [" & Me.Name & "] " & sControlType
                        Else
                            sRet = sText & " [" & Me.Name & "] " & Me.ControlType
                        End If
                    Else
                        sRet = sText & " [" & Me.Name & "]"
                    End If
                End If
            Else
                ' Show Text name and type
                If Len(Trim(sText)) = 0 Then
                    ' There is no text. Show only name and type.
                    If Me.m_bShowType Then
                        ' Show Text, name and type
                        If Me.m_bShortFormForSWF Then
                            ' Name-first layout for empty text, for example "Button1 [...]
                            ' Button", or "Button1 [...]" without the type.
                            Return Me.Name & " [...] " & sControlType
                        Else
                            Return Me.Name & " [...] " & Me.ControlType
                        End If
                    End If
                    Return Me.Name & " [...]"
                End If

                sText = Replace(sText, "&", "")

                ' Returns the index on the first occurance of either CrLf vbCrLf or vbLf control characters within the text.
                iIndex = sText.IndexOf(Environment.NewLine)
                If iIndex = -1 Then
                    iIndex = sText.IndexOf(vbCrLf)
                    If iIndex = -1 Then
                        iIndex = sText.IndexOf(vbLf)
                    End If
                End If

                If iIndex > 0 Then
                    ' The text contains a control character.
                    sText = sText.Substring(0, iIndex) & "..."
                End If

                ' Same 20-character rule with the text inside the brackets: "Please enter the
                ' password" on txtPwd gives "txtPwd [Please enter the pas...]".
                If Len(Trim(sText)) > 20 Then
                    ' The text will be truncated.
                    sRet = Name & " [" & Strings.Left(sText, 20) & "...]"
                    If Me.m_bShowType Then
                        If Me.m_bShortFormForSWF Then
                            sRet = sRet & " " & sControlType
                        Else
                            sRet = sRet & " " & Me.ControlType
                        End If
                    End If
                Else
                    ' The text will entirely be visible.
                    If Me.m_bShowType Then
                        If Me.m_bShortFormForSWF Then
                            ' Example: "btnOk [OK] Button" with the short type, or "btnOk [OK]
                            ' System.Windows.Forms.Button" with the full one.
                            sRet = Me.Name & " [" & sText & "] " & sControlType
                        Else
                            sRet = Me.Name & " [" & sText & "] " & Me.ControlType
                        End If
                    Else
                        sRet = Me.Name & " [" & sText & "]"
                    End If
                End If
            End If

            Return sRet
        End Function
    End Class

    ''' <summary>
    ''' Orders sibling rows by NodeText for the alphabetic sort. Nothing sorts before any record,
    ''' and the NONVISUAL folder sorts after every other sibling. The remaining rows are compared
    ''' with String.CompareTo, which is culture-sensitive.
    ''' </summary>
    Private Class AlphabeticComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal first As Object, ByVal second As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim vFirst As AComponent = CType(first, AComponent)
            Dim vSecond As AComponent = CType(second, AComponent)

            If vFirst Is Nothing Then
                If vSecond Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If vSecond Is Nothing Then
                    Return 1
                End If
            End If

            ' NodeText equals NONVISUAL for the folder row that ProcessComponents creates, so this
            ' keeps that folder at the end of the root level.
            If vFirst.NodeText.Equals(NONVISUAL) Then
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return -1
                End If
            End If

            Return vFirst.NodeText.CompareTo(vSecond.NodeText)
        End Function

    End Class

    ''' <summary>
    ''' Orders siblings by the weight from CalculateWeight, lowest first. Nothing sorts first and
    ''' the NONVISUAL folder sorts last, whatever their weights.
    ''' </summary>
    Private Class WeightComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal first As Object, ByVal second As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim vFirst As AComponent = CType(first, AComponent)
            Dim vSecond As AComponent = CType(second, AComponent)

            If vFirst Is Nothing Then
                If vSecond Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If vSecond Is Nothing Then
                    Return 1
                End If
            End If

            If vFirst.NodeText.Equals(NONVISUAL) Then
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return -1
                End If
            End If

            Return vFirst.Weight.CompareTo(vSecond.Weight)
        End Function
    End Class

    ''' <summary>
    ''' Orders siblings by TabIndex, with the same rules for Nothing and NONVISUAL. Equal indexes,
    ''' such as the Integer.MaxValue given to components without a TabIndex property, may end up in
    ''' any order because ArrayList.Sort is not a stable sort.
    ''' </summary>
    Private Class TabOrderComparer
        Implements System.Collections.IComparer

        Public Function Compare(ByVal first As Object, ByVal second As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim vFirst As AComponent = CType(first, AComponent)
            Dim vSecond As AComponent = CType(second, AComponent)

            If vFirst Is Nothing Then
                If vSecond Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If vSecond Is Nothing Then
                    Return 1
                End If
            End If

            If vFirst.NodeText.Equals(NONVISUAL) Then
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If vSecond.NodeText.Equals(NONVISUAL) Then
                    Return -1
                End If
            End If

            Return vFirst.TabIndex.CompareTo(vSecond.TabIndex)
        End Function
    End Class

    ''' <summary>
    ''' Holds a predicate for matching records. The record constructor feeds
    ''' IsChildrenForThisComponent and the key constructor feeds SearchComponent, and each method
    ''' reads only the field its own constructor sets.
    ''' </summary>
    Private Class TestForChildren
        Private m_Node As AComponent
        Private m_Key As String

        Public Sub New(ByVal pNode As AComponent)
            m_Node = pNode
        End Sub

        Public Sub New(ByVal Key As String)
            m_Key = Key
        End Sub

        ''' <summary>
        ''' True when testNode names this record as its parent; SortItems uses it to collect each
        ''' level of the tree.
        ''' </summary>
        Public Function IsChildrenForThisComponent(ByVal testNode As AComponent) As Boolean
            If m_Node.Key = testNode.ParentKey Then
                Return True
            End If

            Return False
        End Function

        Public Function SearchComponent(ByVal testNode As AComponent) As Boolean
            If m_Key = testNode.Key Then
                Return True
            End If

            Return False
        End Function
    End Class

    ''' <summary>
    ''' The values match the integers stored under the SortType setting that InitOptions reads.
    ''' </summary>
    Private Enum ESortType As Integer
        Alphabetic = 1
        TabOrder = 2
        Weight = 3
    End Enum

#Region "DesignerExplorer Commandbars clas"
    ''' <summary>
    ''' Commands Creator for the DesignerExplorer class
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class DesignerExplorerCommandbars
        ''' <summary>
        ''' References handed in by DesignerExplorer for each setup call. The helper is created and
        ''' dropped within UISetup_AddCommands or UISetup_AddCommandbars.
        ''' </summary>
        Private m_dteMain As EnvDTE.DTE 'Holds the instance of the IDE
        Private m_addInMain As EnvDTE.AddIn ' Holds the instance of our Addin

        ''' <summary>
        ''' DesignerExplorer Commandbars class constructor
        ''' </summary>
        ''' <param name="DteObject">Pass the DTE Object to commands to modify the IDE</param>
        ''' <param name="AddInObject">Pass the AddIn Object to commands</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddInObject As EnvDTE.AddIn)
            m_dteMain = DteObject
            m_addInMain = AddInObject
        End Sub

        ''' <summary>
        ''' Add all the commands to the IDE
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UISetup_AddCommands()
            ' Registers each named IDE command with its caption, tooltip and image.
            ' UISetup_AddCommandbars then places buttons for the same names on the window's
            ' command bar.
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "DesignerExplorer_GoToControl", "Go To Component", "Go to component on Designer", Globals.EResImage.eciGoToControl, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "DesignerExplorer_ShowProperties", "Show Properties Window", "Show Properties window", Globals.EResImage.eciNone, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "DesignerExplorer_ChangeNameAndText", "Change Name and Text", "Change Name and Text properties", Globals.EResImage.eciChangeNameAndText, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Refresh", "Refresh", "Refresh Designer Explorer", Globals.EResImage.eciRefresh, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "DesignerExplorer_BringToFront", "Bring To Front", "Bring to Front", Globals.EResImage.eciNone, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "DesignerExplorer_SendToBack", "Send To Back", "Send to Back", Globals.EResImage.eciNone, "")
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Delete", "Delete", "Delete Component", Globals.EResImage.eciDelete, "")
        End Sub

        ''' <summary>
        ''' Add all the commandbars to the IDE
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub UISetup_AddCommandbars()
            Dim oCbr As Microsoft.VisualStudio.CommandBars.CommandBar

            ' The bar is looked up by its caption; if it does not exist, no buttons are added.
            oCbr = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandbar(m_dteMain, CMB_DesignerExplorer)
            If oCbr Is Nothing Then Exit Sub

            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "DesignerExplorer_GoToControl", "Go To Component", "Go to component on Designer", Globals.EResImage.eciGoToControl, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "DesignerExplorer_ShowProperties", "Show Properties Window", "Show Properties window", Globals.EResImage.eciNone, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "DesignerExplorer_ChangeNameAndText", "Change Name and Text", "Change Name and Text properties", Globals.EResImage.eciChangeNameAndText, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "CodeLibrary_Refresh", "Refresh", "Refresh Designer Explorer", Globals.EResImage.eciRefresh, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "DesignerExplorer_BringToFront", "Bring To Front", "Bring to Front", Globals.EResImage.eciNone, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "DesignerExplorer_SendToBack", "Send To Back", "Send to Back", Globals.EResImage.eciNone, "", False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
            SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.AddButton(m_dteMain, m_addInMain, oCbr, "CodeLibrary_Delete", "Delete", "Delete Component", Globals.EResImage.eciDelete, "", True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption, "", 0, False)
        End Sub
    End Class
#End Region

#Region "Window Manager Class Definitions"
    Public Const S_REG_KEY As String = "DesignerExplorer" 'Registry path to store the settings for this class
    ''' <summary>
    ''' Semicolon-delimited list of property names, with a delimiter at each end.
    ''' </summary>
    Public Const S_DEF_PROPERTIES As String = ";Enabled;TabIndex;TabStop;Text;Visible;Left;Top;Width;Height;" 'Default properties to show
    Private Const S_DesignerExplorer As String = "Designer Explorer - by CodeSMART" 'Caption for the Window
    Private Const CMB_DesignerExplorer As String = "Designer Explorer - by CodeSMART"

    ''' <summary>
    ''' ShowPopup compares command names against these constants to decide which popup entries
    ''' depend on the chosen component. HandleCommand accepts any name with the DesignerExplorer_
    ''' prefix.
    ''' </summary>
    Public Const CmdGoToControl As String = "DesignerExplorer_GoToControl"
    Public Const CmdShowProperties As String = "DesignerExplorer_ShowProperties"
    Public Const CmdChangeNameAndText As String = "DesignerExplorer_ChangeNameAndText"
    Public Const CmdRefresh As String = "DesignerExplorer_Refresh"
    Public Const CmdLockControls As String = "DesignerExplorer_LockControls"
    Public Const CmdBringToFront As String = "DesignerExplorer_BringToFront"
    Public Const CmdSendToBack As String = "DesignerExplorer_SendToBack"
    Public Const CmdDelete As String = "DesignerExplorer_Delete"

    ''' <summary>
    ''' Key, name and caption of the folder row for components without a visual parent.
    ''' GetParentComponentKey returns it as the parent key of such components.
    ''' </summary>
    Private Const NONVISUAL As String = "Nonvisual Items"
    ''' <summary>
    ''' Marker stored in Left and Top when a component has no readable position; CalculateWeight
    ''' tests for it.
    ''' </summary>
    Private Const NOTDEFINED As Short = -32500
    Private Const MAXINTEGER As Integer = 2147483647

    ''' <summary>
    ''' The COM control that draws the tree. WithEvents routes its ExecuteCommandAsked event to
    ''' ExecuteCommand.
    ''' </summary>
    Private WithEvents m_oDesignerExplorerCOM As AxCsControlsTreeNet2K3.CControlsTree = Nothing 'Interface object between Add-In and COM CodeControl
    ''' <summary>
    ''' While True, the component change, add, remove and rename handlers return at once.
    ''' DestroyComponent sets it around the deletion, and the StopEventTriggers property lets other
    ''' code do the same.
    ''' </summary>
    Private m_bStopEventTriggers As Boolean

    ' There are 2 reasons to implement a timer:
    ' - Avoid multiple refresh of the same item.
    ' - One refresh after all the transaction has been finished, in this way the contols and panel can be modified in one transaction.
    Private WithEvents m_tmrRefresh As Timers.Timer

    ''' <summary>
    ''' Declared WithEvents, so assigning a new host in NewWindowActivated moves the
    ''' TransactionOpened and TransactionClosed handlers to it automatically. The services below
    ''' have no such link and need ClearNotifications and RegisterNotifications instead.
    ''' </summary>
    Private WithEvents m_oDesignerHost As ComponentModel.Design.IDesignerHost

    ''' <summary>
    ''' Services taken from the current designer host; their events are hooked by hand.
    ''' </summary>
    Private m_oComponentChange As ComponentModel.Design.IComponentChangeService
    Private m_oSelection As ComponentModel.Design.ISelectionService
    Private m_oDesignerEvent As ComponentModel.Design.IDesignerEventService

    Private m_dteMain As EnvDTE.DTE 'Holds the instance of the IDE
    Private m_addinMain As EnvDTE.AddIn ' Holds the instance of our Addin

    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings

    Private m_oDBServer As SyvoRix.CodeSMART2008_2K3.Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
#End Region

#Region "DesignerExplorer Window Class Constructors"
    ''' <summary>
    ''' DesignerExplorer Window Class Constructor
    ''' </summary>
    ''' <param name="DteObject">Pass the DTE Object to the window to modify the IDE</param>
    ''' <param name="AddinObject">Pass the AddIn Object to the window</param>
    ''' <param name="AppSettingsObject_HKCU">Pass the AppSettings object where the settings can be saved or loaded</param>
    ''' <param name="AppSettingsObject_HKLM">Pass the AppSettings object where the settings can be saved or loaded</param>
    ''' <param name="DbServerObject">Pass the DbServer object from where settings can be retreived</param>
    ''' <param name="csWorkspace">Pass the DAO Workspace to the window</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, ByVal DbServerObject As SyvoRix.CodeSMART2008_2K3.Globals.DbServer, ByVal csWorkspace As DAO.Workspace)
        ' The full constructor. The settings objects stored here are read by InitOptions,
        ' RefreshTree and the new-control handling, so they are set before InitOptions runs.
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = DbServerObject
        m_oWorkspace = csWorkspace

        ' Refreshes are allowed from the start; RefreshTree clears this flag while it runs.
        m_bCanRefresh = True

        ' The first document laoded in the Editor could not be a designer form.
        m_bTransactionInProgress = False

        InitOptions()

        ' The tree will be first sorted by alphabetic order.
        m_tmrRefresh = New Timers.Timer(TMR_INTERVAL)

        ' Elapsed is raised on the thread that owns this hidden control, so each refresh runs on
        ' the UI thread.
        Dim ctlSync As New System.Windows.Forms.Control
        ' Reading Handle creates the hidden control's window handle now, on the constructing
        ' thread. The timer marshals Elapsed through this control, which needs a handle to do so.
        Dim hSync As IntPtr = ctlSync.Handle
        m_tmrRefresh.SynchronizingObject = ctlSync

        ' Both lists live as long as the object and are cleared, not replaced, on each refresh;
        ' Shutdown sets them to Nothing.
        m_ComponentItems = New ArrayList
        m_SortedComponentItems = New ArrayList
    End Sub

    ''' <summary>
    ''' DesignerExplorer Window Class Constructor
    ''' </summary>
    ''' <param name="DteObject">Pass the DTE Object to the window to modify the IDE</param>
    ''' <param name="AddinObject">Pass the AddIn Object to the window</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn)
        ' Light constructor. It stores only the IDE and add-in references and creates the timer
        ' without a synchronizing object. It skips InitOptions, so the settings, database and sort
        ' type stay unset.
        m_dteMain = DteObject
        m_addinMain = AddinObject

        ' The tree will be first sorted by alphabetic order.
        m_tmrRefresh = New Timers.Timer(TMR_INTERVAL)

        m_ComponentItems = New ArrayList
        m_SortedComponentItems = New ArrayList
    End Sub
#End Region

#Region "DesignerExplorer Window Initialization Methods"
    ''' <summary>
    ''' Initialization Method. Called from the Class Constructor.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitOptions()
        ' Reads the stored sort type, defaulting to the weight sort. A stored value outside 1 to 3
        ' matches no case and leaves m_SortType as it was.
        Dim iSortType As Integer = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SortType", CInt(ESortType.Weight)))
        Select Case iSortType
            Case ESortType.Alphabetic
                m_SortType = ESortType.Alphabetic
            Case ESortType.TabOrder
                m_SortType = ESortType.TabOrder
            Case ESortType.Weight
                m_SortType = ESortType.Weight
        End Select
    End Sub

    ''' <summary>
    ''' Sets up all the commands
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UISetup_AddCommands()
        Dim oCmd As DesignerExplorerCommandbars

        ' A short-lived helper carries the IDE references into the command setup.
        oCmd = New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
        oCmd.UISetup_AddCommands()
        oCmd = Nothing
    End Sub

    ''' <summary>
    ''' Sets up all the commandbars
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UISetup_AddCommandbars()
        Dim oCmd As DesignerExplorerCommandbars

        oCmd = New DesignerExplorerCommandbars(m_dteMain, m_addinMain)
        oCmd.UISetup_AddCommandbars()
        oCmd = Nothing
    End Sub

    ''' <summary>
    ''' Handles the following commands: Go to component, Show properties, Change name and text, Refresh, Bring to Front, Send to Back, Destroy Component
    ''' </summary>
    ''' <param name="CommandName">Command Name</param>
    ''' <returns>True if this command is handled by this window, False otherwise.</returns>
    ''' <remarks></remarks>
    Public Function HandleCommand(ByVal CommandName As String) As Boolean

        ' Is this command name relevant to our window?
        If CommandName.StartsWith("DesignerExplorer_") = False Then
            Return (False)
        End If

        'Whatever the method - bubble it to the ActiveDocumentHandler 
        'which will look into its list of handlers or its ActiveHandler
        InsureCreated()
        ' Only names with the DesignerExplorer_ prefix reach the COM control. InsureCreated makes
        ' the control on first use, and when no control exists the command is reported as not
        ' handled.
        If m_oDesignerExplorerCOM Is Nothing Then Return (False)
        Return (m_oDesignerExplorerCOM.HandleCommand(CommandName))

    End Function

    ''' <summary>
    ''' Update the state of the window from the Control Panel. Called if the state is changed from the control panel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ControlPanelChanged()
        If m_oDesignerExplorerCOM Is Nothing = False Then
            ' Does nothing before the COM control exists.
            m_oDesignerExplorerCOM.ExecuteCommand(17)
        End If
    End Sub

    ''' <summary>
    ''' Shutdown the Explorer Class module, all the local references are also released.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Shutdown()
        ' Errors are ignored, so every release step below runs even if one of them fails.
        On Error Resume Next

        ' Handlers are removed first, while the service references they hang on are still set.
        ClearNotifications()

        If m_tmrRefresh Is Nothing = False Then
            m_tmrRefresh.Stop()
            If m_tmrRefresh.SynchronizingObject Is Nothing = False Then
                ' The synchronizing control was created in the constructor just for this timer, so
                ' it is disposed with it.
                DirectCast(m_tmrRefresh.SynchronizingObject, System.Windows.Forms.Control).Dispose()
            End If
            m_tmrRefresh = Nothing
        End If

        ' Remove the reference between the Window and this class.
        m_wndDesignerExplorer = Nothing

        If (m_oDesignerExplorerCOM Is Nothing = False) Then
            ' The COM control is shut down before its reference is dropped.
            m_oDesignerExplorerCOM.Shutdown()
            m_oDesignerExplorerCOM = Nothing
        End If

        m_ComponentItems = Nothing
        m_SortedComponentItems = Nothing

        m_oDesignerHost = Nothing
        m_oDesignerEvent = Nothing
        m_oComponentChange = Nothing
        m_oSelection = Nothing
        m_oNewComponent = Nothing
    End Sub

    Private m_wndDesignerExplorer As EnvDTE.Window = Nothing
    ''' <summary>
    ''' Get or set a reference to the Window managed by this class module
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Window() As EnvDTE.Window
        Get
            Return (m_wndDesignerExplorer)
        End Get
        Set(ByVal Value As EnvDTE.Window)
            m_wndDesignerExplorer = Value
        End Set
    End Property
#End Region

#Region "DesignerExplorer Window Creation Methods"
    ''' <summary>
    ''' Make sure that we have a valid reference to the COM
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InsureCreated()
        ' The static flag is set at the end of the first call whether or not creation succeeded.
        ' In VB a Static local in an instance method is kept per instance, so the creation steps
        ' run at most once per DesignerExplorer, and later calls return at once.
        Static bFailed As Boolean

        If bFailed = True Then Exit Sub

        Try
            ' The field is assigned before Init and Create, so IsCreated reports True even when
            ' one of those later steps throws.
            Me.m_oDesignerExplorerCOM = New AxCsControlsTreeNet2K3.CControlsTreeClass
            m_oDesignerExplorerCOM.Init(Me.m_dteMain, Me.m_addinMain, Me.m_oAppSettings_HKCU, Me.m_oAppSettings_HKLM)
            m_oDesignerExplorerCOM.Create()

            ' The IDE window comes from the control. The tab picture is set only when the window
            ' exists, and a failure there is reported without abandoning creation.
            Me.m_wndDesignerExplorer = m_oDesignerExplorerCOM.WindowObject()
            If (Me.m_wndDesignerExplorer Is Nothing) = False Then
                Try
                    SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.SetWindowTabPicture(Me.m_wndDesignerExplorer, Globals.EResImage.eciDesignerExplorer)
                Catch ex As Exception
                    SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while setting the 'Designer Explorer' window image.", ex)
                End Try
            End If
            SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
        Catch e As Exception
            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while creating the 'Designer Explorer' objects.", e)
        End Try

        bFailed = True
    End Sub

    ''' <summary>
    ''' Make the Window visible.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShowWindow()
        InsureCreated()

        If m_oDesignerExplorerCOM Is Nothing = False Then
            m_oDesignerExplorerCOM.ShowWindow()
            ' RefreshTree does nothing while the window is hidden, so it is called after the
            ' window is shown.
            Me.RefreshTree()
        End If
    End Sub

    ''' <summary>
    ''' Cleanup the main treeview control. It does not change the visibility of the Form.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        If m_oDesignerExplorerCOM Is Nothing = False Then
            m_oDesignerExplorerCOM.Clear()
        End If
    End Sub

    Public Sub CloseWindow()
        If m_wndDesignerExplorer Is Nothing = False Then
            ' Closes the tool window with the option to save changes, then hides it.
            m_wndDesignerExplorer.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
            m_wndDesignerExplorer.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Return the caption to the Window, so that it can be restored in the native state.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetCaptions()
        If m_wndDesignerExplorer Is Nothing = False Then
            m_wndDesignerExplorer.Caption = S_DesignerExplorer
        End If
    End Sub

    ''' <summary>
    ''' Tell if the object have been already created.
    ''' </summary>
    ''' <returns>True if the objects have been created, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function IsCreated() As Boolean
        Return (m_oDesignerExplorerCOM Is Nothing = False)
    End Function

    ''' <summary>
    ''' Tell if the window is visible.
    ''' </summary>
    ''' <returns>True if the window is visible, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function IsVisible() As Boolean
        If (m_wndDesignerExplorer Is Nothing = False) Then
            Return (m_wndDesignerExplorer.Visible)
        Else
            Return (False)
        End If
    End Function

    Public Property AutoHides() As Boolean
        Get
            ' Returns False when there is no window, because the getter then ends without a
            ' Return.
            If Not (m_wndDesignerExplorer Is Nothing) Then
                Return (m_wndDesignerExplorer.AutoHides)
            End If
        End Get
        Set(ByVal value As Boolean)
            If (m_wndDesignerExplorer Is Nothing = False) Then
                m_wndDesignerExplorer.AutoHides = value
            End If
        End Set
    End Property
#End Region

#Region "DesignerExplorer Window Commands Methods"
    ''' <summary>
    ''' This is a bug of VB.Net 2005. If the SnapToGrid is active, the OnPropertyChanged is called but with the wrong name "SnapToGrid" instead of "BackgroundImage".
    ''' This changes with the zoom value.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SnapToGridProblem(ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs) As Boolean
        ' Returns True when the changed member is named SnapToGrid. An event with no member makes
        ' e.Member.Name throw; the error is caught and the result is False.
        Dim sMemberName As String = ""
        Try
            sMemberName = e.Member.Name.Trim
        Catch ex As Exception

        End Try
        Return sMemberName = "SnapToGrid"
    End Function

    ''' <summary>
    ''' Unsubscribe IDE notificatiuons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearNotifications()
        ' Removes the same handlers that RegisterNotifications adds. It runs before the service
        ' fields are replaced or cleared, so no handler stays attached to a previous designer.
        If m_oComponentChange Is Nothing = False Then
            RemoveHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
            RemoveHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
            RemoveHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
            RemoveHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
            RemoveHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
        End If

        If m_oSelection Is Nothing = False Then
            RemoveHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
        End If

        If m_oDesignerEvent Is Nothing = False Then
            RemoveHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
        End If
    End Sub

    ''' <summary>
    ''' Subscribe IDE notifications
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegisterNotifications()
        ' A host may not offer every service; only the services it returned are hooked.
        If m_oComponentChange Is Nothing = False Then
            AddHandler m_oComponentChange.ComponentChanged, AddressOf OnComponentChanged
            AddHandler m_oComponentChange.ComponentAdded, AddressOf OnComponentAdded
            AddHandler m_oComponentChange.ComponentRemoved, AddressOf OnComponentRemoved
            AddHandler m_oComponentChange.ComponentRemoving, AddressOf OnComponentRemoving
            AddHandler m_oComponentChange.ComponentRename, AddressOf OnComponentRename
        End If

        If m_oSelection Is Nothing = False Then
            AddHandler m_oSelection.SelectionChanged, AddressOf OnSelectedControlChanged
        End If

        If m_oDesignerEvent Is Nothing = False Then
            AddHandler m_oDesignerEvent.ActiveDesignerChanged, AddressOf OnActiveDesignerChanged
        End If
    End Sub

    ''' <summary>
    ''' Clear the window.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearData()
        On Error Resume Next

        ' Errors are ignored, so the lists are still cleared when the COM control does not exist
        ' yet.
        m_ComponentItems.Clear()
        m_SortedComponentItems.Clear()

        m_oDesignerExplorerCOM.Clear()
    End Sub

    ''' <summary>
    ''' OnWindowActivated event, handle the change of active Designer.
    ''' </summary>
    ''' <param name="GotFocus">Window activated.</param>
    ''' <param name="LostFocus">Window that lost the focus.</param>
    ''' <remarks></remarks>
    Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window)
        Dim oDoc As EnvDTE.Document = Nothing

        Try
            ' Reading Document can throw for some windows. The error is swallowed, and a window
            ' with no document leaves the current designer and its handlers untouched.
            oDoc = GotFocus.Document
        Catch
        End Try

        If oDoc Is Nothing Then Exit Sub

        ' Handlers on the previous designer's services are removed before the fields point at the
        ' new ones.
        ClearNotifications()

        ' A document without a designer host, such as a code editor, clears the tree.
        m_oDesignerHost = DesignerHelper.GetDesignerHost(GotFocus)
        If (Not m_oDesignerHost Is Nothing) Then
            Try
                m_oComponentChange = CType(CType(m_oDesignerHost, System.IServiceProvider).GetService(GetType(ComponentModel.Design.IComponentChangeService)), ComponentModel.Design.IComponentChangeService)
                m_oSelection = CType(CType(m_oDesignerHost, System.IServiceProvider).GetService(GetType(ComponentModel.Design.ISelectionService)), ComponentModel.Design.ISelectionService)
                m_oDesignerEvent = CType(CType(m_oDesignerHost, System.IServiceProvider).GetService(GetType(ComponentModel.Design.IDesignerEventService)), ComponentModel.Design.IDesignerEventService)

                RegisterNotifications()
            Catch ex As Exception

            End Try
        Else
            ClearData()
        End If
    End Sub

    ''' <summary>
    ''' Select the Component (in Tree view)
    ''' </summary>
    ''' <param name="ComponentKey">String to select</param>
    ''' <remarks></remarks>
    Private Sub SelectComponent_InTree(ByVal ComponentKey As String)
        If ComponentKey Is Nothing Then Exit Sub

        If (Not m_oDesignerExplorerCOM Is Nothing) Then
            m_oDesignerExplorerCOM.SelectInTree(ComponentKey)
        End If
    End Sub
#End Region

#Region "Button Handlers Methods"
    Private Sub m_oDesignerExplorerCOM_ExecuteCommandAsked(ByRef CommandID As Short, ByRef ExtraArgs As String) Handles m_oDesignerExplorerCOM.ExecuteCommandAsked
        ' The ByRef arguments from the COM event are passed on by value.
        ExecuteCommand(CommandID, ExtraArgs)
    End Sub

    Private Sub ExecuteCommand(ByVal CommandID As Short, ByVal ExtraArgs As String)
        Dim CommandID_COM As Short

        ' ECommandID values come from the COM control; values with no case here are ignored.
        Select Case CommandID
            Case ECommandID.GoToControl
                Me.GoToComponentOnDesigner(ExtraArgs)
            Case ECommandID.ShowProperties
                Me.ShowPropertiesWindow()
            Case ECommandID.ChangeNameAndText
                Me.ChangeNameAndText(ExtraArgs)
            Case ECommandID.Refresh
                ' The flag is forced on so that the guard in RefreshTree cannot skip a refresh the
                ' user asked for.
                Me.m_bCanRefresh = True
                Me.RefreshTree(ExtraArgs)
            Case ECommandID.BringToFront
                Me.RefreshZOrder(ECommandID.BringToFront, ExtraArgs)
            Case ECommandID.SendToBack
                Me.RefreshZOrder(ECommandID.SendToBack, ExtraArgs)
            Case ECommandID.Delete
                Me.DestroyComponent(ExtraArgs)
            Case ECommandID.SelectComponent
                Me.SelectComponent(ExtraArgs)

            Case ECommandID.ExpandToLevel1
                ' Expand commands are handed back to the COM control, which owns the tree nodes.
                CommandID_COM = ECommandID.ExpandToLevel1
                m_oDesignerExplorerCOM.ExecuteCommand(CommandID_COM)
            Case ECommandID.ExpandToLevel2
                CommandID_COM = ECommandID.ExpandToLevel2
                m_oDesignerExplorerCOM.ExecuteCommand(CommandID_COM)
            Case ECommandID.ExpandAll
                CommandID_COM = ECommandID.ExpandAll
                m_oDesignerExplorerCOM.ExecuteCommand(CommandID_COM)
            Case ECommandID.SortAlphabetic
                ' The new sort type is kept in memory only; InitOptions reads the stored setting
                ' when the object is built.
                m_SortType = ESortType.Alphabetic
                Me.RefreshTree()
            Case ECommandID.SortTabOrder
                m_SortType = ESortType.TabOrder
                Me.RefreshTree()
            Case ECommandID.SortWeight
                m_SortType = ESortType.Weight
                Me.RefreshTree()

            Case ECommandID.ShowPopup
                Me.ShowPopup(ExtraArgs)

        End Select

    End Sub

    Private Sub ShowPopup(ByVal Args As String)
        ' The first character of Args is a flag: "0" hides the Bring to Front, Send to Back and
        ' Delete entries, and anything else shows them. The bar is looked up by
        ' S_DesignerExplorer, which holds the same caption as the CMB_DesignerExplorer bar that
        ' received the buttons.
        Dim bEnabledSpecialCmd As Boolean = Args.Substring(0, 1) <> "0"
        Dim oCbr As Microsoft.VisualStudio.CommandBars.CommandBar = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandbar(m_dteMain, S_DesignerExplorer)
        If oCbr Is Nothing Then Exit Sub

        Dim oCmd As Microsoft.VisualStudio.CommandBars.CommandBarControl
        Dim sCmdName As String
        For Each oCmd In oCbr.Controls
            sCmdName = SyvoRix.CodeSMART2008_2K3.Globals.CmbUtils.GetCommandNameFromControl(m_dteMain, m_addinMain, oCmd)
            ' Every other entry is made visible again, undoing anything an earlier popup hid.
            If sCmdName.Equals(CmdBringToFront) Or sCmdName.Equals(CmdSendToBack) Or sCmdName.Equals(CmdDelete) Then
                oCmd.Visible = bEnabledSpecialCmd
            Else
                oCmd.Visible = True
            End If
        Next

        oCbr.ShowPopup()
    End Sub

    ''' <summary>
    ''' Destroy the Component
    ''' </summary>
    ''' <param name="ComponentKey">String to destroy</param>
    ''' <remarks></remarks>
    Private Sub DestroyComponent(ByVal ComponentKey As String)

        ' Stops before any change when the active document cannot be made modifiable.
        If SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        If (Not m_oDesignerHost Is Nothing) Then
            Dim oComponent As ComponentModel.IComponent

            Try
                oComponent = GetComponentByKey(ComponentKey)
            Catch ex As Exception

            End Try

            If (Not oComponent Is Nothing) Then
                ' The confirmation defaults to No, so pressing Enter keeps the component.
                If MsgBox("Do you want to delete '" & ComponentKey & "'?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "CodeSMART") <> MsgBoxResult.Yes Then Exit Sub

                Dim oUndo As New SolvaRen.CUndoContext

                Try
                    oUndo.Init(m_dteMain)
                    ' The deletion is grouped into one undo unit named after the key.
                    oUndo.OpenContext("Delete component: " & ComponentKey, False)

                    ' Change events raised by the deletion are ignored. The Finally block turns
                    ' them back on and starts one deferred refresh instead.
                    m_bStopEventTriggers = True

                    ' The designer is activated and the component selected before the IDE command
                    ' is raised, so the command runs with the designer active and this component
                    ' selected.
                    GoToComponentOnDesigner(ComponentKey)
                    m_dteMain.Commands.Raise("{5EFC7975-14BC-11CF-9B2B-00AA00573819}", 17, Nothing, Nothing)
                Catch ex As Exception
                    MsgBox("Error when deleting the component." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                Finally
                    If oUndo.IsOpen Then
                        ' The undo unit is closed even when the command throws.
                        oUndo.CloseContext()
                    End If
                    oUndo = Nothing

                    m_bStopEventTriggers = False
                    StartRefreshTimer()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Change the Name or the Text of the component
    ''' </summary>
    ''' <param name="ExtraArgs">Component Selection String</param>
    ''' <remarks></remarks>
    Private Sub ChangeNameAndText(ByVal ExtraArgs As String)
        Dim bUpToDown As Boolean
        Dim sComponentKey As String = ""

        ' ExtraArgs is either a plain key or a flag, a colon and a key. "0:Button1" gives key
        ' Button1 with bUpToDown False, "1:Button1" gives True, and "Button1" alone gives True. A
        ' colon at index 0 is not taken as the separator.
        If ExtraArgs.IndexOf(":"c) > 0 Then
            sComponentKey = ExtraArgs.Substring(2)
            bUpToDown = ExtraArgs.Substring(0, 1) <> "0"
        Else
            sComponentKey = ExtraArgs
            bUpToDown = True
        End If

        ' SelectComponent also selects the component in the tree and on the designer before the
        ' dialog opens.
        Dim oComponent As ComponentModel.IComponent = SelectComponent(sComponentKey)
        If (oComponent Is Nothing = False) And (m_oDesignerHost Is Nothing = False) Then
            Dim sNewSelection As String = ""

            GoToComponentOnDesigner(sComponentKey)
            ' The helper works on the active window of the designer that GoToComponentOnDesigner
            ' has just opened.
            Dim oSpy As New NewControlSpy(m_dteMain, m_addinMain, Me.m_oAppSettings_HKCU, Me.m_oAppSettings_HKLM, Me.m_oDBServer, Me.m_oWorkspace, m_dteMain.ActiveDocument.ActiveWindow)
            ' While the helper runs, each change it applies starts a refresh that reselects the
            ' affected key.
            AddHandler oSpy.ApplyChanges, AddressOf OnChangeNameAndText
            sNewSelection = oSpy.HandleSelectedControl(bUpToDown)
            RemoveHandler oSpy.ApplyChanges, AddressOf OnChangeNameAndText
            oSpy.Shutdown()
            oSpy = Nothing

            ' A different returned key starts one more refresh, so the tree reselects that key.
            If (sNewSelection.Length > 0) AndAlso (sNewSelection.Equals(sComponentKey) = False) Then
                Me.StartRefreshTimer(sNewSelection)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Show Properties window
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowPropertiesWindow()
        Dim bOpened As Boolean = False
        Dim oWnd As EnvDTE.Window

        Try
            ' Looks for an existing Properties window first. Errors while walking the window list
            ' are ignored and lead to opening the window by command.
            For Each oWnd In m_dteMain.Windows
                If oWnd.Type = EnvDTE.vsWindowType.vsWindowTypeProperties Then
                    oWnd.Activate()
                    bOpened = True
                    Exit For
                End If
            Next
        Catch
        End Try

        If (bOpened = False) Then
            Try
                ' Open it
                m_dteMain.ExecuteCommand("View.PropertiesWindow")
            Catch e As Exception
                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Error while opening the Properties window.", e)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Bring to Front or Send to Back the component.
    ''' </summary>
    ''' <param name="cmdID">Command: BringToFront or SendToBack</param>
    ''' <param name="ComponentKey">Component to bring to front or send to back</param>
    ''' <remarks></remarks>
    Private Sub RefreshZOrder(ByVal cmdID As ECommandID, ByVal ComponentKey As String)
        ' The same modifiability check as in DestroyComponent runs before the z-order changes.
        If SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        Dim oComponent As ComponentModel.IComponent = SelectComponent(ComponentKey)

        If (Not oComponent Is Nothing) Then
            Dim oControl As System.Windows.Forms.Control = Nothing

            Try
                ' A component that is not a control fails the cast and leaves oControl Nothing, so
                ' it is not restacked.
                oControl = CType(oComponent, System.Windows.Forms.Control)
            Catch e As Exception

            End Try

            If (Not oControl Is Nothing) Then
                Try
                    If cmdID = ECommandID.BringToFront Then
                        oControl.BringToFront()
                    ElseIf cmdID = ECommandID.SendToBack Then
                        oControl.SendToBack()
                    End If
                Catch e As Exception
                    Dim sText As String = ""

                    If cmdID = ECommandID.BringToFront Then
                        sText = " 'Bring to Front' "
                    ElseIf cmdID = ECommandID.SendToBack Then
                        sText = " 'Send to Back' "
                    End If

                    SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while calling the" & sText & "command.", e)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Given a ComponentKey, return teh corresponding component.
    ''' </summary>
    ''' <param name="ComponentKey">String to get the estimated Component</param>
    ''' <returns>IComponent</returns>
    ''' <remarks></remarks>
    Private Function GetComponentByKey(ByVal ComponentKey As String) As ComponentModel.IComponent
        On Error Resume Next

        ' Keys containing a dot are composite keys built from a parent key, which the container
        ' does not know, so they return Nothing. A name missing from the container also gives
        ' Nothing.
        If ComponentKey.IndexOf(".") < 0 Then
            Return (m_oDesignerHost.Container.Components.Item(ComponentKey))
        End If

        Return (Nothing)
    End Function

    ''' <summary>
    ''' Select the Component Key given in input. This function works both for Tree view and for Designer
    ''' </summary>
    ''' <param name="ComponentKey">String to select the estimated Component</param>
    ''' <remarks></remarks>
    Private Function SelectComponent(ByVal ComponentKey As String) As ComponentModel.IComponent
        Dim ret As ComponentModel.IComponent = Nothing

        ' The folder row has no component behind it.
        If ComponentKey = NONVISUAL Then
            Return (Nothing)
        End If

        If (m_oDesignerHost Is Nothing = False) Then
            Dim oComponent As ComponentModel.IComponent
            Dim oService As ComponentModel.Design.ISelectionService

            Try
                oComponent = GetComponentByKey(ComponentKey)
            Catch e As Exception

            End Try

            ' When the key names no component, the tree is rebuilt and the designer's current
            ' selection is used instead. If that is also missing, the root component is selected.
            If (oComponent Is Nothing) Then
                RefreshTree()
                oComponent = DesignerHelper.GetSelectedComponent(m_oDesignerHost)
            End If

            ' The tree follows the chosen component by its site name.
            If (Not oComponent Is Nothing) Then
                SelectComponent_InTree(oComponent.Site.Name)
            Else
                oComponent = DesignerHelper.GetRootComponent(m_oDesignerHost)
                If Not oComponent Is Nothing Then
                    SelectComponent_InTree(oComponent.Site.Name)
                End If
            End If

            Try
                ' The selection service is resolved by its assembly-qualified type name, and the
                ' designer selection is replaced with this single component. Errors, such as a
                ' missing service, are swallowed.
                oService = CType(CType(m_oDesignerHost, System.IServiceProvider).GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ComponentModel.Design.ISelectionService)

                oService.SetSelectedComponents(New Object() {oComponent}, ComponentModel.Design.SelectionTypes.Replace)
            Catch e As Exception

            End Try
            ret = oComponent
        Else
            ' Without a designer host nothing is selected: a deferred refresh starts and the
            ' function returns Nothing.
            StartRefreshTimer()
        End If
        Return (ret)
    End Function

    ''' <summary>
    ''' Select the given Component (on Designer) or with ComponentKey = NONVISUAL, open the Properties window of the Document.
    ''' </summary>
    ''' <param name="ComponentKey">String to select on Designer if this string is different from NONVISUAL</param>
    ''' <returns>Reference to the Designer's selected component</returns>
    ''' <remarks></remarks>
    Private Function GoToComponentOnDesigner(ByVal ComponentKey As String) As EnvDTE.Window
        Dim oWindow As EnvDTE.Window = Nothing

        Try
            ' The active document's project item is opened in its designer view, which makes the
            ' designer the active window before the selection is made. Any error leaves the result
            ' Nothing.
            m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()
            oWindow = m_oDesignerExplorerCOM.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner)
            If oWindow Is Nothing = False Then oWindow.Activate()
            SelectComponent(ComponentKey)
        Catch e As Exception

        End Try

        Return (oWindow)
    End Function
#End Region

#Region "DesignerExplorer Window DesignerExplorerCOM Control and Other Methods"
    ''' <summary>
    ''' Delay in milliseconds before a requested refresh runs. Requests that arrive before it
    ''' elapses share one rebuild, because Elapsed stops the timer and calls RefreshTree once.
    ''' </summary>
    Private Const TMR_INTERVAL As Double = 100

    Private Sub StartRefreshTimer(Optional ByVal SelComponentKey As String = "")
        ' An empty key keeps the previously recorded selection, so a plain refresh does not lose
        ' it.
        If SelComponentKey.Length > 0 Then
            m_sSelCompKey = SelComponentKey
        End If

        m_tmrRefresh.Start()
    End Sub

    ''' <summary>
    ''' Re-entrancy guard. It is False while RefreshTree runs, so RefreshTree calls and
    ''' RefreshComponent requests that arrive during a rebuild are skipped.
    ''' </summary>
    Private m_bCanRefresh As Boolean
    ''' <summary>
    ''' Refresh the DesignerExplorerCOM State
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshTree(Optional ByVal SelComponentKey As String = "")
        ' Nothing is rebuilt while the window is hidden; ShowWindow refreshes once the window is
        ' shown.
        If Not IsVisible() Then Exit Sub

        If Not m_bCanRefresh Then Exit Sub

        If (m_oDesignerExplorerCOM Is Nothing) Then
            Exit Sub
        End If

        If m_oDesignerHost Is Nothing Then
            Me.ClearData()
            Exit Sub
        End If

        Dim bSaved As Boolean = False

        Try
            m_bCanRefresh = False
            ' The caption settings are reread on each refresh, defaulting to on, and copied into
            ' every new AComponent.
            Me.m_bShowTextName = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowTextName", 1))
            Me.m_bShowType = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowType", 1))
            Me.m_bShortFormForSWF = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShortFormForSystemWindowForms", 1))

            m_oDesignerExplorerCOM.ProjectItem = GetActiveProjectItem()

            Dim oComponent As ComponentModel.IComponent
            oComponent = DesignerHelper.GetRootComponent(m_oDesignerHost)

            If (Not oComponent Is Nothing) Then
                ' The control's state is saved before the tree is cleared and restored in Finally,
                ' but only when it was saved. A refresh that finds no root component therefore
                ' leaves the tree as it was.
                m_oDesignerExplorerCOM.SaveState()
                bSaved = True

                ' The order matters: the old rows are cleared, the container is read, the rows are
                ' sorted, and only then are they added to the control.
                ClearData()
                ProcessComponents(m_oDesignerHost, oComponent)
                SortAllItems()
                RebuildTree()
            End If
        Catch e As Exception
            Throw e
        Finally
            ' Runs on success and on failure, so the guard is released even when the rebuild
            ' throws.
            If bSaved Then m_oDesignerExplorerCOM.RestoreState()
            m_bCanRefresh = True
        End Try

        ' A key is selected only after a rebuild that saved and restored state; an empty key
        ' selects nothing here.
        If bSaved AndAlso String.IsNullOrEmpty(SelComponentKey) = False Then
            SelectComponent_InTree(SelComponentKey)
        End If
    End Sub

    Private Sub RebuildTree()
        ' Rows arrive in the order SortItems produced, which puts each parent before its children.
        For Each item As AComponent In m_SortedComponentItems
            With item
                ' Menu separators, meaning a MenuItem whose text is "-", are passed as controls
                ' regardless of IsControl.
                If (.Text = "-") AndAlso (.ControlType = GetType(System.Windows.Forms.MenuItem).FullName) Then
                    m_oDesignerExplorerCOM.AddComponent(.AssemblyName, .ClassName, .ControlType, .ParentKey, .Key, .NodeText, .TabStop, True, .Component)
                Else
                    m_oDesignerExplorerCOM.AddComponent(.AssemblyName, .ClassName, .ControlType, .ParentKey, .Key, .NodeText, .TabStop, .IsControl, .Component)
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Sort all items.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SortAllItems()
        ' The sorted list is rebuilt from scratch. If m_SortType matches no case, the list stays
        ' empty, and so does the tree.
        m_SortedComponentItems.Clear()

        Select Case m_SortType
            Case ESortType.Alphabetic
                SortItems(ESortType.Alphabetic)

            Case ESortType.TabOrder
                SortItems(ESortType.TabOrder)

            Case ESortType.Weight
                SortItems(ESortType.Weight)
        End Select
    End Sub

    ''' <summary>
    ''' Sort items recursively.
    ''' </summary>
    ''' <param name="sortType">Sort type.</param>
    ''' <param name="compX">Component.</param>
    ''' <remarks></remarks>
    Private Sub SortItems(ByVal sortType As ESortType, Optional ByVal compX As AComponent = Nothing)
        ' Fills m_SortedComponentItems recursively: first the root, then for each parent all of
        ' its children in sorted order, then each child's own children. Example with name-first
        ' captions under an alphabetic sort: root Form1 has children Panel1 and Button1, and
        ' Panel1 holds TextBox1. The result is Form1, Button1, Panel1, TextBox1.
        Dim items As New ArrayList

        If (compX Is Nothing) Then
            ' This is the root.
            Dim sub2 As AComponent

            ' The root is the first record with an empty ParentKey.
            For Each sub1 As AComponent In m_ComponentItems
                If IsRootComponent(sub1) Then
                    sub2 = sub1
                    Exit For
                End If
            Next

            m_SortedComponentItems.Add(sub2)
            SortItems(sortType, sub2)
        Else
            Dim testTree As New TestForChildren(compX)
            Dim n, m As AComponent

            ' Children are found by matching ParentKey against this record's Key. A record whose
            ' ParentKey names no record is never reached and so never shown.
            For Each n In m_ComponentItems
                If (testTree.IsChildrenForThisComponent(n)) Then
                    items.Add(n)
                End If
            Next

            If (items.Count = 0) Then
                Exit Sub
            End If

            ' Children of the root are sorted with every sort type, so the folder row, which all
            ' three comparers put last, ends the root level.
            If IsRootComponent(compX) Then
                Select Case sortType
                    Case ESortType.Alphabetic
                        Dim a As New AlphabeticComparer()

                        items.Sort(a)
                        Exit Select

                    Case ESortType.TabOrder
                        Dim t As New TabOrderComparer()

                        items.Sort(t)
                        Exit Select

                    Case ESortType.Weight
                        Dim w As New WeightComparer()

                        items.Sort(w)
                        Exit Select
                End Select

                For Each m In items
                    m_SortedComponentItems.Add(m)
                Next
            Else
                Select Case sortType
                    Case ESortType.Alphabetic
                        Dim a As New AlphabeticComparer()

                        items.Sort(a)
                        Exit Select

                    Case ESortType.TabOrder
                        ' Here the parent's own flag decides. It is False for menus, so menu items
                        ' keep container order except under the alphabetic sort.
                        If compX.CanSortByLocationAndByTabOrder Then
                            Dim t As New TabOrderComparer()

                            items.Sort(t)
                        End If
                        Exit Select

                    Case ESortType.Weight
                        If compX.CanSortByLocationAndByTabOrder Then
                            Dim w As New WeightComparer()

                            items.Sort(w)
                        End If
                        Exit Select
                End Select

                For Each m In items
                    m_SortedComponentItems.Add(m)
                Next
            End If

            ' Recursion starts only after the whole level has been added, so siblings go in as a
            ' block before any of their children.
            For Each m In items
                SortItems(sortType, m)
            Next
        End If
    End Sub

#Region "DesignerExplorer Window Procedures"
    ''' <summary>
    ''' Tells if the node given in input have (NONVISUAL) children.
    ''' </summary>
    ''' <param name="cmpX">Component node to test.</param>
    ''' <returns>True if cmpX as (NONVISUAL) children, false otherwise.</returns>
    ''' <remarks></remarks>
    Private Shared Function HasNonVisualChildren(ByVal cmpX As AComponent) As Boolean
        ' True when the record belongs under the nonvisual folder. ProcessComponents adds the
        ' folder only if some record passes this test.
        Return (cmpX.ParentKey = NONVISUAL)
    End Function

    ''' <summary>
    ''' Tells if the node given in input is the (NONVISUAL) TreeNode.
    ''' </summary>
    ''' <param name="cmpX">Component node to test.</param>
    ''' <returns>True if cmpX is (NONVISUAL) TreeNode, false otherwise.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetNonVisualItemsFolder(ByVal cmpX As AComponent) As Boolean
        Return (cmpX.Key = NONVISUAL)
    End Function

    ''' <summary>
    ''' Tells if the node given in input is the RootComponent.
    ''' </summary>
    ''' <param name="cmpX">Component node to test.</param>
    ''' <returns>True if cmpX is the RootComponent, false otherwise.</returns>
    ''' <remarks></remarks>
    Private Shared Function IsRootComponent(ByVal cmpX As AComponent) As Boolean
        ' GetParentComponentKey returns an empty key for the host's RootComponent, and NONVISUAL
        ' instead of an empty key for other components.
        Return (cmpX.ParentKey.Length = 0)
    End Function
#End Region

#Region "DesignerExplorer Window Events Procedures"
    ''' <summary>
    ''' Get this Component's Parent Key
    ''' </summary>
    ''' <param name="compX">The Component to estimate</param>
    ''' <returns>String with the key</returns>
    ''' <remarks></remarks>
    Private Function GetParentComponentKey(ByVal compX As ComponentModel.IComponent) As String
        On Error Resume Next

        ' The root has no parent; its empty key is what IsRootComponent tests.
        If compX Is m_oDesignerHost.RootComponent Then Return (String.Empty)

        Dim ctrlTest As System.Windows.Forms.Control
        Dim sName As String = String.Empty
        Dim componentTypeX As Type = (compX).GetType

        ' Parents are chosen by exact type name, so subclasses of these types fall through to the
        ' Control rule or to NONVISUAL.
        Select Case componentTypeX.FullName
            Case GetType(System.Windows.Forms.ColumnHeader).FullName
                ' Column headers, menu items, toolbar buttons and status bar panels hang under the
                ' object that holds them. Menus, toolbars and status bars are attached directly to
                ' the root.
                sName = CType(compX, System.Windows.Forms.ColumnHeader).ListView.Name
            Case GetType(System.Windows.Forms.MenuItem).FullName
                sName = CType(compX, System.Windows.Forms.MenuItem).Parent.Site.Name
            Case GetType(System.Windows.Forms.ToolBarButton).FullName
                sName = CType(compX, System.Windows.Forms.ToolBarButton).Parent.Name
            Case GetType(System.Windows.Forms.StatusBarPanel).FullName
                sName = CType(compX, System.Windows.Forms.StatusBarPanel).Parent.Name
            Case GetType(System.Windows.Forms.MainMenu).FullName
                sName = m_oDesignerHost.RootComponent.Site.Name
            Case GetType(System.Windows.Forms.ContextMenu).FullName
                sName = m_oDesignerHost.RootComponent.Site.Name
            Case GetType(System.Windows.Forms.ToolBar).FullName
                sName = m_oDesignerHost.RootComponent.Site.Name
            Case GetType(System.Windows.Forms.StatusBar).FullName
                sName = m_oDesignerHost.RootComponent.Site.Name
            ' The literal equals NONVISUAL, so print preview dialogs join the folder even though
            ' they are Controls.
            Case GetType(System.Windows.Forms.PrintPreviewDialog).FullName
                sName = "Nonvisual Items"
            Case Else
                ' Other controls take the key of their parent control. Components that are not
                ' controls, such as a timer, keep an empty name and become NONVISUAL.
                If componentTypeX.IsSubclassOf(GetType(System.Windows.Forms.Control)) Then
                    ctrlTest = CType(compX, System.Windows.Forms.Control).Parent
                    sName = GetComponentKey(ctrlTest)
                End If
        End Select

        ' A statement that fails under On Error Resume Next also leaves the name empty, so a
        ' failed lookup files the component under the folder.
        If sName.Length = 0 Then sName = NONVISUAL

        Return (sName)
    End Function

    ''' <summary>
    ''' Get the Component Key (control + parent)
    ''' </summary>
    ''' <param name="compX">The Component to estimate</param>
    ''' <returns>String with the key</returns>
    ''' <remarks></remarks>
    Private Function GetComponentKey(ByVal compX As ComponentModel.IComponent) As String
        On Error Resume Next

        Dim oComp As ComponentModel.IComponent
        ' A component registered in the host container is keyed by its site name alone. One not
        ' found there gets its parent's key, a dot and its name, for example "Panel1.TextBox1".
        Dim ret As String = compX.Site.Name

        oComp = m_oDesignerHost.Container.Components.Item(compX.Site.Name)
        If oComp Is Nothing Then
            Dim parent As String = GetParentComponentKey(compX)

            ret = parent & "." & ret
        End If
        Return (ret)
    End Function

    ''' <summary>
    ''' Add a new control, it processes normal components attached to a form
    ''' </summary>
    ''' <param name="compX">The Component to add to the DesignerExplorerCOM Control</param>
    ''' <param name="index">Parameters used for sorting by tab and by location only.</param>
    ''' <remarks></remarks>
    Private Sub AddComponent(ByVal compX As ComponentModel.IComponent, ByVal index As Integer, Optional ByVal ParentComponent As AComponent = Nothing)
        Dim ct As System.Windows.Forms.Control = Nothing
        Dim t As Type = compX.GetType

        Try
            ct = CType(compX, System.Windows.Forms.Control)
        Catch

        End Try
        Dim parent As String = ""

        ' ProcessComponents passes no parent record, so the parent key comes from
        ' GetParentComponentKey and the Key is the bare site name. With a parent record the Key is
        ' composite.
        If ParentComponent Is Nothing Then
            parent = GetParentComponentKey(compX)
        Else
            parent = ParentComponent.Key
        End If

        ' The record copies the current caption settings, which RefreshTree has just reread.
        Dim ac As New AComponent(Me.m_bShowTextName, Me.m_bShowType, Me.m_bShortFormForSWF)

        With ac
            If ParentComponent Is Nothing Then
                .Key = compX.Site.Name
            Else
                .Key = parent & "." & compX.Site.Name
            End If
            .Name = .Key
            .ParentKey = parent
            .ClassName = System.ComponentModel.TypeDescriptor.GetClassName(compX)
            .TabIndex = index
            .IsControl = Not ct Is Nothing
            .AssemblyName = t.Assembly.ToString
            .ControlType = t.ToString

            ' Sets the .CanSortByLocationAndByTabOrder value.
            If t.IsSubclassOf(GetType(System.Windows.Forms.Menu)) Then
                ' Menus keep their items in container order under the location and tab sorts;
                ' containers and scrollable controls allow both sorts for their children.
                .CanSortByLocationAndByTabOrder = False
            ElseIf GetType(System.ComponentModel.IContainer).IsAssignableFrom(t) Then
                .CanSortByLocationAndByTabOrder = True
            ElseIf t.IsSubclassOf(GetType(System.Windows.Forms.ScrollableControl)) Then
                .CanSortByLocationAndByTabOrder = True
            Else
                ' For other types the flag depends on the parent component. A parent key the
                ' container does not resolve, such as NONVISUAL or a composite key, makes GetType
                ' throw on Nothing. The error is caught, oParentType stays Nothing and the flag is
                ' True.
                Dim oParent As ComponentModel.IComponent
                Dim oParentType As Type = Nothing

                Try
                    oParent = Me.GetComponentByKey(.ParentKey)
                    oParentType = oParent.GetType
                Catch

                End Try

                If oParentType Is Nothing Then
                    .CanSortByLocationAndByTabOrder = True
                Else
                    Dim sParentType As String = oParentType.FullName

                    If sParentType = GetType(System.Windows.Forms.ListView).FullName Then
                        .CanSortByLocationAndByTabOrder = False
                    ElseIf sParentType = GetType(System.Windows.Forms.ToolBar).FullName Then
                        .CanSortByLocationAndByTabOrder = False
                    ElseIf sParentType = GetType(System.Windows.Forms.StatusBar).FullName Then
                        .CanSortByLocationAndByTabOrder = False
                    Else
                        .CanSortByLocationAndByTabOrder = True
                    End If
                End If
            End If

            Dim properties As System.ComponentModel.PropertyDescriptorCollection = Nothing

            Try
                ' All component should have these properties - otherwise throw exception 
                properties = System.ComponentModel.TypeDescriptor.GetProperties(compX)
            Catch

            End Try

            If properties Is Nothing = False Then
                Try
                    ' Each property is read in its own Try after its default is set. A component
                    ' lacking the property has Item return Nothing and GetValue throw, so it keeps
                    ' the default instead of losing the whole record.
                    .TabStop = False
                    .TabStop = properties.Item("TabStop").GetValue(compX)
                Catch

                End Try

                Try
                    .TabIndex = index
                    ' TabIndex goes through CShort, so a value above 32767 throws and the index
                    ' AddComponent was given stays.
                    .TabIndex = CShort(properties.Item("TabIndex").GetValue(compX))
                Catch

                End Try

                Try
                    .Text = ""
                    ' Text is stored without ampersands; ProcessCaption formats it later.
                    .Text = properties.Item("Text").GetValue(compX)
                    .Text = Replace(.Text, "&", "")
                Catch

                End Try

                Try
                    .Left = NOTDEFINED
                    ' Left and Top are Short fields. A position outside the Short range overflows
                    ' in the implicit conversion, and the NOTDEFINED default stays.
                    .Left = properties.Item("Left").GetValue(compX)
                Catch ex As Exception

                End Try

                Try
                    .Top = NOTDEFINED
                    .Top = properties.Item("Top").GetValue(compX)
                Catch ex As Exception

                End Try
            End If

            .SetData()
        End With

        m_ComponentItems.Add(ac)
    End Sub

    ''' <summary>
    ''' Processes normal components attached to a form
    ''' </summary>
    ''' <param name="desX">The form to perform item count</param>
    ''' <remarks></remarks>
    Private Sub ProcessComponents(ByVal desX As ComponentModel.Design.IDesignerHost, ByVal RootComponent As ComponentModel.IComponent)
        ' Rebuilds m_ComponentItems from the host container, then adds the folder row when any
        ' record was filed under NONVISUAL.
        If desX Is Nothing Then Exit Sub

        m_ComponentItems.Clear()


        'Count all the components on the form - This should
        'detect EVERY component
        Dim ctrlCount As Integer = desX.Container.Components.Count

        Dim i As Integer
        ' Components are visited by index in container order, which is the order kept wherever a
        ' parent forbids sorting. Each one gets Integer.MaxValue as its fallback tab index.
        For i = 0 To ctrlCount - 1

            'Get the next component, determine if it is a menuitem, 
            'control, or something else, and add it to the tree
            Dim currentComponent As ComponentModel.IComponent = Nothing

            Try
                currentComponent = Nothing
                currentComponent = desX.Container.Components.Item(i)
            Catch
                currentComponent = Nothing
            End Try

            If Not currentComponent Is Nothing Then
                Me.AddComponent(currentComponent, Integer.MaxValue, Nothing)
            End If
        Next i

        Dim found As Boolean = False
        Dim t As AComponent
        For Each t In m_ComponentItems
            If HasNonVisualChildren(t) Then
                found = True
                Exit For
            End If
        Next

        ' The folder row sits under the root, has no position and the largest tab index, and its
        ' NodeText is NONVISUAL. Every comparer therefore puts it after the root's other children.
        If found Then
            Dim ac As New AComponent(Me.m_bShowTextName, Me.m_bShowType, Me.m_bShortFormForSWF)

            With ac
                .Key = NONVISUAL
                .Name = ac.Key
                .ParentKey = RootComponent.Site.Name
                .ClassName = "nonvisualitems"
                .TabStop = False
                .TabIndex = Integer.MaxValue
                .Text = ""
                .Left = NOTDEFINED
                .Top = NOTDEFINED
                .AssemblyName = ""
                .ControlType = ""

                .SetData()
            End With

            m_ComponentItems.Add(ac)
        End If

    End Sub

    ''' <summary>
    ''' Public entry point for a single-component change: it records the component's key and defers
    ''' the rebuild. It is ignored while a rebuild is running.
    ''' </summary>
    Public Sub RefreshComponent(ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs)
        If Not m_bCanRefresh Then Exit Sub

        Dim sCompKey As String = ""

        Try
            sCompKey = GetComponentKey(e.Component)
        Catch ex As Exception

        End Try

        StartRefreshTimer(sCompKey)
    End Sub

#Region "DesignerExplorer Window Component State Change Event Handling"
    ''' <summary>
    ''' m_ComponentItems holds the records in container order; m_SortedComponentItems holds them in
    ''' tree order after SortAllItems.
    ''' </summary>
    Private m_ComponentItems As ArrayList
    Private m_SortedComponentItems As ArrayList
    Private m_SortType As ESortType
    ''' <summary>
    ''' Key to reselect after the next timer refresh. StartRefreshTimer and the change and selection
    ''' handlers set it; it is cleared when a transaction opens.
    ''' </summary>
    Private m_sSelCompKey As String = ""
    ''' <summary>
    ''' Caption settings reread by RefreshTree and copied into each new AComponent.
    ''' </summary>
    Private m_bShowTextName As Boolean
    Private m_bShowType As Boolean
    Private m_bShortFormForSWF As Boolean

    Private Function GetActiveProjectItem() As EnvDTE.ProjectItem
        On Error Resume Next
        ' Errors are ignored, so the function returns Nothing when there is no active document.
        Return m_dteMain.ActiveDocument.ProjectItem
    End Function

    ''' <summary>
    ''' The last change given to CacheChangedProperty, kept as strings for comparison with the next
    ''' change event.
    ''' </summary>
    Private m_PropName As String = ""
    Private m_NewValue As String = ""
    Private m_OldValue As String = ""

    Private Function SamePropertyChangedEventTriggeredAgain(ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs) As Boolean
        Dim bRet As Boolean = False

        Try
            ' True only when the member name (ignoring case), the new value and the old value all
            ' match the cached change. If Text goes from "OK" to "Save" and is reported twice, the
            ' second report is dropped. And evaluates all three parts, so a Nothing member or
            ' value throws, is caught and yields False.
            If (e.Member.Name.ToLower.Equals(m_PropName.ToLower) And e.NewValue.ToString.Equals(m_NewValue) And e.OldValue.ToString.Equals(m_OldValue)) Then
                bRet = True
            End If
        Catch ex As Exception

        End Try

        Return (bRet)
    End Function

    ''' <summary>
    ''' The assignments stop at the first Nothing. A change with a Nothing new value therefore
    ''' caches the member name but keeps the previous values.
    ''' </summary>
    Private Sub CacheChangedProperty(ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs)
        Try
            m_PropName = e.Member.Name
            m_NewValue = e.NewValue.ToString
            m_OldValue = e.OldValue.ToString
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnComponentChanged(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs)
        If m_bStopEventTriggers Then Exit Sub
        If e Is Nothing Then Exit Sub

        Try
            ' The selected key is recorded before the transaction check. A change inside a
            ' transaction therefore still provides the key that the TransactionClosed handler
            ' passes to the timer.
            m_sSelCompKey = ""
            m_sSelCompKey = GetComponentKey(DesignerHelper.GetSelectedComponent(m_oDesignerHost))
        Catch ex As Exception

        End Try

        If m_bTransactionInProgress Then Exit Sub
        ' Repeated identical events are dropped; otherwise the change is cached and one deferred
        ' refresh is requested.
        If SamePropertyChangedEventTriggeredAgain(e) Then Exit Sub

        CacheChangedProperty(e)
        StartRefreshTimer(m_sSelCompKey)
    End Sub

    ''' <summary>
    ''' Component added by a toolbox drop or by a single-component paste, kept until its transaction
    ''' closes so NewControlSpy can process it.
    ''' </summary>
    Private m_oNewComponent As ComponentModel.IComponent
    ''' <summary>
    ''' True while OnDesignerTransactionClosed is attached, so several additions in one transaction
    ''' attach it only once.
    ''' </summary>
    Private m_bInTransaction As Boolean
    Private Sub OnComponentAdded(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentEventArgs)
        If m_bStopEventTriggers Then Exit Sub

        Try
            ' Components created while the designer loads a document are ignored.
            If m_oDesignerHost.Loading = False Then
                Dim sDesTrans As String = ""

                ' These are the strings that appear when "pasting a component", it changes with the locale.
                sDesTrans = m_oDesignerHost.TransactionDescription
                ' Only an addition whose transaction description starts with one of these English
                ' texts is kept; any other addition clears the pending component.
                If sDesTrans.StartsWith("Creating components in tool") Then
                    m_oNewComponent = e.Component
                ElseIf sDesTrans.StartsWith("Paste 1 components") Then
                    m_oNewComponent = e.Component
                Else
                    m_oNewComponent = Nothing
                End If

                ' The one-shot handler is attached only inside an open transaction, and only when
                ' it is not attached already.
                If (m_oNewComponent Is Nothing = False) AndAlso (m_oDesignerHost.InTransaction) AndAlso (m_bInTransaction = False) Then
                    m_bInTransaction = True
                    AddHandler m_oDesignerHost.TransactionClosed, AddressOf OnDesignerTransactionClosed
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OnComponentRemoved(ByVal sender As Object, ByVal ce As System.ComponentModel.Design.ComponentEventArgs)
        If m_bStopEventTriggers Then Exit Sub
        If m_bTransactionInProgress Then Exit Sub
    End Sub

    Private Sub OnComponentRemoving(ByVal sender As Object, ByVal ce As System.ComponentModel.Design.ComponentEventArgs)
        If m_bStopEventTriggers Then Exit Sub
        If m_bTransactionInProgress Then Exit Sub
    End Sub

    Private Sub OnComponentRename(ByVal sender As Object, ByVal ce As System.ComponentModel.Design.ComponentRenameEventArgs)
        If m_bStopEventTriggers Then Exit Sub
        If m_bTransactionInProgress Then Exit Sub
    End Sub

    ''' <summary>
    ''' Mirrors the designer's primary selection in the tree, but not while a transaction runs. The
    ''' key is still recorded for the refresh that follows the transaction.
    ''' </summary>
    Private Sub OnSelectedControlChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_sSelCompKey = ""

        Dim oComp As ComponentModel.IComponent
        Try
            oComp = CType(m_oSelection.PrimarySelection, ComponentModel.IComponent)
            m_sSelCompKey = GetComponentKey(oComp)
        Catch ex As Exception

        End Try

        If (Not oComp Is Nothing) AndAlso (m_bTransactionInProgress = False) Then
            SelectComponent_InTree(m_sSelCompKey)
        End If
    End Sub

    ''' <summary>
    ''' A switch of designer rebuilds the tree and selects the new designer's selected component. If
    ''' that lookup fails, the key is empty and nothing is reselected.
    ''' </summary>
    Private Sub OnActiveDesignerChanged(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ActiveDesignerEventArgs)
        Dim sCompKey As String = ""

        Try
            sCompKey = GetComponentKey(DesignerHelper.GetSelectedComponent(e.NewDesigner))
        Catch
        End Try

        RefreshTree(sCompKey)
    End Sub

    ''' <summary>
    ''' True between the host's TransactionOpened and TransactionClosed events; the change, removal,
    ''' rename and selection handlers stand down in between.
    ''' </summary>
    Private m_bTransactionInProgress As Boolean

    Private Sub m_oDesignerHost_TransactionOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oDesignerHost.TransactionOpened
        m_bTransactionInProgress = True
        m_sSelCompKey = ""
    End Sub

    ''' <summary>
    ''' The refresh is requested before the flag is cleared, using the key recorded during the
    ''' transaction. Because of the timer delay, the rebuild runs after this handler returns.
    ''' </summary>
    Private Sub m_oDesignerHost_TransactionClosed(ByVal sender As Object, ByVal e As System.ComponentModel.Design.DesignerTransactionCloseEventArgs) Handles m_oDesignerHost.TransactionClosed
        Me.StartRefreshTimer(m_sSelCompKey)
        m_bTransactionInProgress = False
    End Sub

    Private Sub OnDesignerTransactionClosed(ByVal sender As Object, ByVal e As System.ComponentModel.Design.DesignerTransactionCloseEventArgs)
        Try
            ' The handler detaches itself first, so it runs once per attachment.
            RemoveHandler m_oDesignerHost.TransactionClosed, AddressOf OnDesignerTransactionClosed
            If m_oNewComponent Is Nothing Then Exit Sub

            ' NewControlSpy runs only when its Enable setting, which defaults to on, is set. It
            ' reports changes through ApplyChanges and through its return value.
            Dim bEnabled As Boolean = CBool(m_oAppSettings_HKCU.GetSetting("Designer Tools\NewControlSpy", "Enable", 1))
            If bEnabled Then
                Dim oSpy As NewControlSpy = New NewControlSpy(Me.m_dteMain, Me.m_addinMain, Me.m_oAppSettings_HKCU, Me.m_oAppSettings_HKLM, Me.m_oDBServer, Me.m_oWorkspace, m_dteMain.ActiveWindow)
                Dim bChanged As Boolean

                AddHandler oSpy.ApplyChanges, AddressOf OnChangeNameAndText
                bChanged = oSpy.HandleNewControl(m_oNewComponent, m_oDesignerHost)
                RemoveHandler oSpy.ApplyChanges, AddressOf OnChangeNameAndText
                oSpy.Shutdown()
                oSpy = Nothing

                If bChanged Then
                    Me.StartRefreshTimer()
                End If
            End If

            m_oNewComponent = Nothing
        Catch ex As Exception
            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while handling the new component.", ex)
        Finally
            ' The attachment flag is reset even on failure, so the next addition can attach the
            ' handler again.
            m_bInTransaction = False
        End Try
    End Sub

    ''' <summary>
    ''' ApplyChanges reports the component's key after the change, and the next refresh selects that
    ''' key.
    ''' </summary>
    Private Sub OnChangeNameAndText(ByVal ComponentKey As String)
        StartRefreshTimer(ComponentKey)
    End Sub


    ''' <summary>
    ''' Lets other code suspend the component change, add, remove and rename handlers, as
    ''' DestroyComponent does internally.
    ''' </summary>
    Public Property StopEventTriggers() As Boolean
        Get
            Return m_bStopEventTriggers
        End Get
        Set(ByVal Value As Boolean)
            m_bStopEventTriggers = Value
        End Set
    End Property

    ' There are 2 reasons to implement a timer:
    ' - Avoid multiple refresh of the same item.
    ' - One refresh after all the transaction has been finished, in this way the contols and panel can be modified in one transaction.
    Private Sub m_tmrRefresh_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrRefresh.Elapsed
        ' The timer repeats by default, so it is stopped first and fires again only after
        ' StartRefreshTimer. Its SynchronizingObject runs Elapsed on the UI thread.
        m_tmrRefresh.Stop()
        ' RefreshTree still applies its own guards, so an elapsed timer does nothing while the
        ' window is hidden or a rebuild is running.
        RefreshTree(m_sSelCompKey)
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
