Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports DraraRen

''' <summary>
''' The references that COptions.Init hands to the option panes, and the helpers the panes call
''' without a qualifier.
''' </summary>
Module GlobalTypes

    'Environment variables
    Public g_dteMain As EnvDTE80.DTE2
    Public g_addinMain As EnvDTE.AddIn

    'Application settings variables
    Public g_oAppSettings_HKCU As CAppSettings
    Public g_oAppSettings_HKLM As CAppSettings

    'Database variables
    Public g_oDbServer As SyvoRix.CodeSMART10.Globals.DbServer
    Public g_oWorkspace As DAO.Workspace

    Public Sub ExceptionMessage(ByVal Text As String, ByVal ExceptionObject As Exception)
        SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage(Text, ExceptionObject)
    End Sub

    ''' <summary>
    ''' Gives the control the character set of the IDE's dialog font; if it can't be read, the
    ''' control keeps its font.
    ''' </summary>
    Public Sub SetControlFont(ByVal ctlX As Control, ByVal DTEObject As EnvDTE80.DTE2)
        Try
            Dim bCharSet As Byte = CByte(DTEObject.Properties("FontsAndColors", "Dialogs and Tool Windows").Item("FontCharacterSet").Value)
            Dim fntX As Font = ctlX.Font
            ctlX.Font = New Font(fntX.Name, fntX.Size, fntX.Style, fntX.Unit, bCharSet)
        Catch
        End Try
    End Sub
End Module
