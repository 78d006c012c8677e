' Registers the Code Library Explorer's nine commands with the development environment, then
' places a button for each on a popup command bar. Both steps go through the shared helpers
' AddCommand and AddButton, and every call passes the environment object and add-in given to the
' constructor. Commands are tied to buttons only by name strings such as "CodeLibrary_NewFolder".
' UISetup_AddCommands is therefore meant to run before UISetup_AddCommandbars, and a name changed
' in one list must be changed in the other.
Imports EnvDTE80
Imports EnvDTE
Imports SyvoRix.CodeSMART10.Globals.CommandbarGlobals
Imports SyvoRix.CodeSMART10.Globals
Imports Microsoft.VisualBasic

Friend Class CodeLibraryCommandbars

    ''' <summary>
    ''' Environment automation object handed to every helper call; set once in the constructor and
    ''' never replaced.
    ''' </summary>
    Private m_dteMain As DTE2
    ''' <summary>
    ''' The add-in instance that owns the registered commands, passed with m_dteMain to each helper.
    ''' </summary>
    Private m_addInMain As AddIn

    Sub New(ByVal DteObject As DTE2, ByVal AddInObject As AddIn)
        MyBase.New()
        m_dteMain = DteObject
        m_addInMain = AddInObject
    End Sub

    Sub UISetup_AddCommands()

        ' Each call gives the command's internal name, its menu caption with & marking the access
        ' key, its tooltip text and its icon; eciNone leaves a command without a picture.
        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_NewFolder", "New &Folder", _
        "Create a new folder", EResImage.eciCodeLibraryFolder, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_NewItem", "New Code &Item", _
        "Create a new code item", EResImage.eciCodeLibraryItem, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_InsertInCode", "&Insert Item in Code", _
         "Insert current item in the code window", EResImage.eciNone, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_InsertIterativeCode", "Insert I&terative Code Item", _
         "Open the 'Iterative Code Inserter' dialog box", EResImage.eciCustomCodeInsert, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_CopyToClipboard", "&Copy to Clipboard", _
           "Copy the current item code to Clipboard", EResImage.eciNone, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Rename", "Rena&me", _
            "Rename item", EResImage.eciNone, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Delete", "&Delete", _
            "Delete item", EResImage.eciDelete, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_Refresh", "&Refresh", _
            "Refresh the code library", EResImage.eciRefresh, "")

        AddCommand(m_dteMain, m_addInMain, "CodeLibrary_ChangeSplit", "Change Split St&yle", _
            "Change Split Style", EResImage.eciNone, "")


    End Sub

    Sub UISetup_AddCommandbars()

        Dim oNewBar As Microsoft.VisualStudio.CommandBars.CommandBar

        ' Looks up the popup bar by its caption; if the lookup yields Nothing, the whole button
        ' block below is skipped and the method returns quietly with no buttons added.
        oNewBar = GetCommandbar(m_dteMain, "Code Library Explorer - by CodeSMART", EnvDTE.vsCommandBarType.vsCommandBarTypePopup, True)

        If Not oNewBar Is Nothing Then

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                      "CodeLibrary_NewFolder", "New &Folder", "Create a new folder", _
                          EResImage.eciCodeLibraryFolder, False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The caption shown on the bar can differ from the one registered for the command, as
            ' "New &Item" here against "New Code &Item" in UISetup_AddCommands; the name string is
            ' what ties them together.
            AddButton(m_dteMain, m_addInMain, oNewBar, _
                      "CodeLibrary_NewItem", "New &Item", "Create a new item", _
                           EResImage.eciCodeLibraryItem, False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            ' The Boolean argument is True only for this button and for Rename, Refresh and Change
            ' Split Style; every other button passes False.
            AddButton(m_dteMain, m_addInMain, oNewBar, _
                    "CodeLibrary_InsertInCode", "&Insert Item in Code", "Insert current item in the code window", _
                     EResImage.eciNone, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                    "CodeLibrary_InsertIterativeCode", "Insert I&terative Code Item", "Open the 'Iterative Code Inserter' dialog box", _
                     EResImage.eciCustomCodeInsert, False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                   "CodeLibrary_CopyToClipboard", "&Copy to Clipboard", "Copy the current item code to Clipboard", _
                   EResImage.eciNone, False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                  "CodeLibrary_Rename", "Rena&me", "Rename item", _
                  EResImage.eciNone, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                  "CodeLibrary_Delete", "&Delete", "Delete item", _
                  EResImage.eciDelete, False, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                  "CodeLibrary_Refresh", "&Refresh", "Refresh the code library", _
                   EResImage.eciRefresh, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)

            AddButton(m_dteMain, m_addInMain, oNewBar, _
                 "CodeLibrary_ChangeSplit", "Change Split St&yle", "Change Split Style", _
                 EResImage.eciNone, True, Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIconAndCaption)


        End If

    End Sub

    Sub Shutdown()

    End Sub

End Class
