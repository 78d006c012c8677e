Namespace SubsystemAutoText

Partial Public Class AutoText

    Private Const S_DEFAULT_ITEMS_FILE As String = "AutoTextDefaults.txt"

    ''' <summary>
    ''' Adds the default AutoText items of one language, which EnsureDatabaseIntegrity has just made
    ''' sure of in the Languages recordset rs, to MacroDefs. The items come from AutoTextDefaults.txt
    ''' in the add-in folder: one item a line, "Language", "Alias" and "Code" separated by tabs, with
    ''' "\n" for a line break in the code.
    ''' </summary>
    Private Sub AddDefaultItems(ByVal rs As DAO.Recordset, ByVal LanguageName As String)

        Dim iLangID As Integer = 0

        rs.MoveFirst()
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("Name").Value) AndAlso String.Equals(CType(rs.Fields("Name").Value, String), LanguageName, StringComparison.OrdinalIgnoreCase) Then
                iLangID = CType(rs.Fields("LangID").Value, Integer)
                Exit Do
            End If
            rs.MoveNext()
        Loop
        If iLangID = 0 Then Exit Sub

        Dim sFile As String = GetAppPath() & S_DEFAULT_ITEMS_FILE
        If Not System.IO.File.Exists(sFile) Then Exit Sub

        Dim rsItems As DAO.Recordset = m_oDbServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each sLine As String In System.IO.File.ReadAllLines(sFile)
            Dim aParts() As String = sLine.Split(ControlChars.Tab)
            If aParts.Length = 3 AndAlso String.Equals(aParts(0), LanguageName, StringComparison.OrdinalIgnoreCase) Then
                rsItems.AddNew()
                rsItems.Fields("LangID").Value = iLangID
                rsItems.Fields("Alias").Value = aParts(1)
                rsItems.Fields("Code").Value = aParts(2).Replace("\n", vbCrLf)
                rsItems.Fields("Enabled").Value = True
                rsItems.Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
            End If
        Next
        rsItems.Close()

    End Sub

End Class

End Namespace
