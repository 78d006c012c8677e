' Registers the add-in's AutoText and Code Library Explorer commands with the IDE, adds them as
' buttons to a menu and a toolbar, and routes invoked command names to a handler. HandleCommand is
' the single dispatcher: it checks a settings value first, then switches on the name to open the
' AutoText manager (optionally seeded from the editor selection), the Code Library Explorer, or
' the standard properties form. The two manager handlers share one pattern: a Boolean field blocks
' re-entry while a call is in progress and is cleared in Finally, SyvoRixException is rethrown,
' and other exceptions are reported as a message rather than propagated.
#Region " Imports "

Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Shell
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.CodeSMART10.XmlAnalyzer
Imports SyvoRix.CodeSMART10.AdvCodeBuilders
Imports SyvoRix.CodeSMART10.DesignerAnalyzer

#End Region

Namespace AppCommandbars
    Friend Class CbrManagers

#Region " Private Members "

        'References to internal windows
        Private m_wndCSM As Window
        ''' <summary>
        ''' True only while AutoText is running; a call arriving before the previous one returns
        ''' exits at once instead of opening a second manager.
        ''' </summary>
        Private m_inAutoText As Boolean
        ''' <summary>
        ''' Same re-entry guard as m_inAutoText, but for CodeLibraryManager.
        ''' </summary>
        Private m_inCodeLibraryManager As Boolean

#End Region

#Region " UI Construction "

        ''' <summary>
        ''' Menu buttons use icon plus caption. The command names are the same strings HandleCommand
        ''' matches, so renaming one means renaming it in each place.
        ''' </summary>
        Public Sub UISetup_AddToMenu(ByVal ParentCommandbar As CommandBar)
            CommandbarGlobals.AddButton _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
            "AutoTextManager", "&AutoText Manager...", _
            "Open the 'AutoText Manager' window", EResImage.eciAutoTextManager, True, _
            MsoButtonStyle.msoButtonIconAndCaption)
            CommandbarGlobals.AddButton _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
            "CodeLibraryManager", "Code &Library Explorer", _
            "Open the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, False, _
            MsoButtonStyle.msoButtonIconAndCaption)
        End Sub

        ''' <summary>
        ''' Only the Code Library Explorer command gets a non-empty last argument
        ''' (Ctrl+Shift+Space); the two AutoText commands pass an empty string there.
        ''' </summary>
        Public Sub UISetup_AddCommands()
            'Add Commands
            CommandbarGlobals.AddCommand _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
            "AutoTextManager", "&AutoText Manager...", _
            "Open the 'AutoText Manager' window", _
            EResImage.eciAutoTextManager, "")
            CommandbarGlobals.AddCommand _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
            "AutoTextCreateFromSel", "&New AutoText Item From Selection...", _
            "Create a new AutoText item from selection", EResImage.eciAutoTextItemFromSel, "")
            CommandbarGlobals.AddCommand _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, _
            "CodeLibraryManager", "Code &Library Explorer", _
            "Open the 'Code Library Explorer' window", _
            EResImage.eciCodeLibraryManager, "Ctrl+Shift+Space")
        End Sub

        ''' <summary>
        ''' Toolbar buttons are icon-only, so the tooltip text is what identifies each one. The
        ''' toolbar gets the selection-based AutoText button, which the menu setup does not add.
        ''' </summary>
        Public Sub UISetup_AddToToolbar(ByVal ParentCommandbar As CommandBar)
            CommandbarGlobals.AddButton _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
           "AutoTextManager", "&AutoText Manager...", _
           "Open the 'AutoText Manager' window", EResImage.eciAutoTextManager, False, _
            MsoButtonStyle.msoButtonIcon)
            CommandbarGlobals.AddButton _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
            "AutoTextCreateFromSel", "&New AutoText Item From Selection...", _
            "Create a new AutoText item from selection", EResImage.eciAutoTextItemFromSel, False, _
            MsoButtonStyle.msoButtonIcon)
            CommandbarGlobals.AddButton _
            (GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, ParentCommandbar, _
           "CodeLibraryManager", "Code &Library Explorer", _
           "Open the 'Code Library Explorer' window", EResImage.eciCodeLibraryManager, True, _
            MsoButtonStyle.msoButtonIcon)
        End Sub

#End Region

#Region " Handle Commands "

        ''' <summary>
        ''' Returns True when the name matched a handled command, and False both for unknown names
        ''' and when the settings check blocks dispatch. Returning Nothing from a Boolean function
        ''' yields False.
        ''' </summary>
        Public Function HandleCommand(ByVal CmdName As String) As Boolean
            ' When LastApiError is zero, no command runs: a warning is shown and False is returned
            ' before the name is examined.
            If GlobalTypes.g_oAppSettings_HKLM.LastApiError = 0 Then
                Dim oCsp As New DraraRen.CSuppGlobalClass
                oCsp.ShowWarning("")
                Return Nothing
            Else
                Select Case CmdName
                    Case "AutoTextCreateFromSel"
                        ' Seek is always False from here; add is True only for the selection
                        ' command, which adds the editor-selection checks in AutoText.
                        AutoText(False, True)

                    Case "AutoTextManager"
                        AutoText(False, False)

                    Case "CodeLibraryManager"
                        CodeLibraryManager()

                    Case "UIStdPropsManager"
                        UIStdProps()

                    Case Else
                        Return Nothing

                End Select
                Return True
            End If
        End Function

#End Region

#Region " AutoText Manager "

        ''' <summary>
        ''' When add is True, it runs a chain of guards before opening the manager: a project must
        ''' be open, the active editor must be a text document in a supported language, and the
        ''' selection must be non-empty. Each failed guard shows a message and exits. Because the
        ''' exits sit inside Try, Finally still clears m_inAutoText.
        ''' </summary>
        Private Sub AutoText(ByVal seek As Boolean, ByVal [add] As Boolean)
            Dim ssel As String

            If m_inAutoText Then Exit Sub
            Try
                m_inAutoText = True

                If [add] Then
                    If Not Globals.Utils.IsProjectOpen(GlobalTypes.g_dteMain, False) Then Exit Sub
                    If Not GlobalTypes.g_WindowHandler.ActiveEditorWindowType = _
                    ActiveEditorWindowTypeEnum.wtTextDocument Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Exit Sub
                    End If
                    If Not Globals.Utils.IsActiveDocumentLanguageSupported(GlobalTypes.g_dteMain, _
                    ELanguageType.eltBoth) _
                    Then
                        Globals.Utils.StdNoDocActiveMessage(False)
                        Exit Sub
                    End If
                    ssel = String.Empty
                    Dim objTextDoc As TextDocument
                    ' TryCast yields Nothing instead of throwing when the document's object is not
                    ' a TextDocument, which the Else branch below reports.
                    objTextDoc = TryCast(GlobalTypes.g_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
                    If Not objTextDoc Is Nothing Then
                        ' A failure reading the selection is swallowed, leaving ssel empty so it
                        ' falls into the empty-selection message below.
                        Try
                            ssel = objTextDoc.Selection.Text
                        Catch
                        End Try
                        If ssel.Length = 0 Then
                            MsgBox("To text selection. Please select some text and try again.", _
                            MsgBoxStyle.Critical, "CodeSMART")
                            Exit Sub
                        End If
                    Else
                        MsgBox("Cannot add because TextDocument is nothing", _
                        MsgBoxStyle.Critical, "CodeSMART")
                        Exit Sub
                    End If
                End If

                'Show the AutoText Manager
                GlobalTypes.g_oCodeManagers.ShowAutotextManager(seek, [add])

                'Reload autotext items in IDE
                GlobalTypes.g_oAutoText.LoadAutoTextItems()
            Catch ex As SyvoRixException
                ' Throw without an argument rethrows the add-in's own exception with its original
                ' stack trace; only other exception types are turned into a message here.
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrManagers.AutoText", ex)
            Finally
                m_inAutoText = False
            End Try
        End Sub

#End Region

#Region " 'Code Library Explorer' manager "

        Private Sub CodeLibraryManager()
            If m_inCodeLibraryManager Then Exit Sub
            Try
                m_inCodeLibraryManager = True

                ' The flag stays True until this call returns, so repeated invocations during it
                ' are ignored.
                GlobalTypes.g_oCodeManagers.ShowCodeLibraryManager()
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrManagers.CodeLibraryManager", ex)
            Finally
                m_inCodeLibraryManager = False
            End Try
        End Sub

#End Region

#Region " Standard Properties Manager "

        ''' <summary>
        ''' A new form instance is created on every call; ShowForm runs only when Init returns True,
        ''' and Shutdown is called whether or not Init succeeded.
        ''' </summary>
        Private Sub UIStdProps()
            Try
                Dim oUIStdProps As New SyvoRix.CodeSMART10.DesignerAnalyzer.UIStdPropsForm
                If oUIStdProps.Init(GlobalTypes.g_dteMain, GlobalTypes.g_oAppSettings_HKCU, _
                GlobalTypes.g_oDBEngine, GlobalTypes.g_oWorkspace, GlobalTypes.g_oDbServer.gDbTeam) Then
                    oUIStdProps.ShowForm()
                End If
                oUIStdProps.Shutdown()
                oUIStdProps = Nothing
            Catch ex As SyvoRixException
                Throw
            Catch ex As Exception
                Globals.Utils.ExceptionMessage _
                ("Exception caught by the generic procedure handler in: SyvoRix.CodeSMART10.Connector.AppCommandbars.CbrManagers.UIStdProps", ex)
            End Try
        End Sub

#End Region

    End Class
End Namespace
