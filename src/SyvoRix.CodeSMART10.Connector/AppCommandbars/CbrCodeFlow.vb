#Region " Imports "

Imports Microsoft.VisualStudio.CommandBars

Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

#End Region

Namespace AppCommandbars

  ''' <summary>
  ''' Connects the Code Flow Explorer to the IDE. It registers two commands and places buttons for
  ''' them on a menu, a toolbar and code window menus. It then routes each command name to a click
  ''' handler that acts on the shared g_oCodeFlow object.
  ''' </summary>
  Friend Class CbrCodeFlow

#Region " Public Procedures "

    ''' <summary>
    ''' The command names here must stay equal to those registered in UISetup_AddCommands and
    ''' matched in HandleCommand.
    ''' </summary>
    Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)

      AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Co&de Flow Explorer", "Open the 'Code Flow Explorer' window", EResImage.eciCodeFlow, False, MsoButtonStyle.msoButtonIconAndCaption)

    End Sub

    Public Sub UISetup_AddCommands()

      AddCommand(g_dteMain, g_addinMain, "ShowCodeFlowWindow", "Co&de Flow Explorer", "Open the 'Code Flow Explorer' window", EResImage.eciCodeFlow, "")
      ' The parse command is registered with no image (eciNone), unlike the show-window command.
      AddCommand(g_dteMain, g_addinMain, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer", "Parse the current method in the Code Flow Explorer window", EResImage.eciNone, "")

    End Sub

    ''' <summary>
    ''' Either command bar may be Nothing; the private overload skips it.
    ''' </summary>
    Public Sub UISetup_AddToCodeWindowMenu(ByVal CodeWindowCommandbar As CommandBar, ByVal PopupCommandbar As CommandBar)

      UISetup_AddToCodeWindowMenu(CodeWindowCommandbar)
      UISetup_AddToCodeWindowMenu(PopupCommandbar)

    End Sub

    Private Sub UISetup_AddToCodeWindowMenu(ByVal ParentCommandbar As CommandBar)

      If Not ParentCommandbar Is Nothing Then
        AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ParseMethodInCodeFlowExplorer", "&Parse Method in Code Flow Explorer", "Parse the current method in the Code Flow Explorer window", EResImage.eciNone, True, MsoButtonStyle.msoButtonIconAndCaption)
      End If

    End Sub

    Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)

      ' This is the same command as the menu button, but it shows an icon only and uses "F" as its
      ' access key instead of "d".
      AddButton(g_dteMain, g_addinMain, ParentCommandbar, "ShowCodeFlowWindow", "Code &Flow Explorer", "Open the 'Code Flow Explorer' window", EResImage.eciCodeFlow, False, MsoButtonStyle.msoButtonIcon)

    End Sub

    ''' <summary>
    ''' Returns True only when LastApiError is nonzero and CmdName is one of the two names here. A
    ''' zero LastApiError shows a warning and returns False before CmdName is looked at.
    ''' </summary>
    Public Function HandleCommand(ByVal CmdName As String) As Boolean

      ' Return True if handled, false if not

      If g_oAppSettings_HKLM.LastApiError = 0 Then
        ' A fresh support object is created just to show this warning.
        Dim cs As New CSuppGlobalClass
        cs.ShowWarning("")
        Return False
      Else
        ' The result is set through the function name so that the Case Else below can still change
        ' it to False.
        HandleCommand = True
      End If

      Select Case CmdName
        Case "ShowCodeFlowWindow"
          ShowWindow_Click()
        Case "ParseMethodInCodeFlowExplorer"
          ParseMethod_Click()
        ' An unknown name returns False so another handler can take it.
        Case Else
          HandleCommand = False
      End Select

    End Function

#End Region

#Region " Private Procedures "

    ''' <summary>
    ''' Three guards run in order: open project, text document window, supported language. Each
    ''' failed check exits without parsing. The last two show the standard no-document message,
    ''' while the first shows none from this method.
    ''' </summary>
    Private Sub ParseMethod_Click()

      Try
        If Not Globals.Utils.IsProjectOpen(g_dteMain, False) Then Exit Sub

        If g_WindowHandler.ActiveEditorWindowType() <> ActiveEditorWindowTypeEnum.wtTextDocument Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        If Not Globals.Utils.IsActiveDocumentLanguageSupported(g_dteMain, ELanguageType.eltBoth) Then
          Globals.Utils.StdNoDocActiveMessage(False)
          Exit Sub
        End If

        ' Create the window first if needed, so Parse always has a window to fill.
        If Not g_oCodeFlow.IsCreated() Then g_oCodeFlow.ShowWindow()
        g_oCodeFlow.Parse()

      Catch ex As SyvoRixException
        ' SyvoRixException is passed up unchanged, while any other exception is shown as a message
        ' and not passed on.
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
          "SyvoRix.CodeSMART10.Connector.CbrCodeFlow.cbeParseMethod_Click", ex)
      End Try

    End Sub

    Private Sub ShowWindow_Click()

      Try
        ' This is called even when the window already exists, whereas ParseMethod_Click calls it
        ' only when IsCreated returns False.
        g_oCodeFlow.ShowWindow()
      Catch ex As SyvoRixException
        Throw
      Catch ex As Exception
        Globals.Utils.ExceptionMessage("Exception caught by the generic procedure handler in: " & _
          "SyvoRix.CodeSMART10.Connector.CbrCodeFlow.cbeShowWindow_Click", ex)
      End Try

    End Sub

#End Region

  End Class

End Namespace
