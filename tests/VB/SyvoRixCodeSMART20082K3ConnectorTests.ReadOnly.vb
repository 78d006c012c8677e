Imports Xunit

''' <summary>
''' Part 016's keyboard hook reads again, after the Options dialog's command, whether a read-only file that no source
''' control holds may be edited in memory.
''' </summary>
Partial Public Class SyvoRixCodeSMART20082K3ConnectorTests

    <Fact>
    Public Sub AfterTheOptionsDialogTheHookExpandsInAReadOnlyFileWhereInMemoryEditingIsAllowed()
        Start("Sample.vb", S_VB)
        m_oIde.Dte.ActiveDocument.ReadOnly = True
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\VisualStudio\7.1\SourceControl")
            oKey.SetValue("AllowUncontrolledInMemoryEditing", 1)
            Try
                m_oIde.Dte.ExecuteCommand("Tools.Options", "")
            Finally
                oKey.DeleteValue("AllowUncontrolledInMemoryEditing", False)
            End Try
        End Using

        TypeAt(4, 1, "        msg.")

        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
    End Sub

End Class
