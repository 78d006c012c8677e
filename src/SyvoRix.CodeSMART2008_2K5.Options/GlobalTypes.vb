Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The references that COptions.Init hands to the option panes, and the helpers the panes call
''' without a qualifier.
''' </summary>
Module GlobalTypes

    'Environment variables
    Public g_dteMain As EnvDTE.DTE
    Public g_addinMain As EnvDTE.AddIn

    'Application settings variables
    Public g_oAppSettings_HKCU As CyvaTor.CAppSettings
    Public g_oAppSettings_HKLM As CyvaTor.CAppSettings

    'Database variables
    Public g_oDbServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Public g_oWorkspace As DAO.Workspace

    Public g_bBoldMembers As Boolean

    ''' <summary>
    ''' Gives the control the character set of the IDE's dialog font; if it can't be read, the
    ''' control keeps its font.
    ''' </summary>
    Public Sub SetControlFont(ByVal ctlX As Control, ByVal DTEObject As EnvDTE.DTE)
        Try
            Dim bCharSet As Byte = CByte(DTEObject.Properties("FontsAndColors", "Dialogs and Tool Windows").Item("FontCharacterSet").Value)
            Dim fntX As Font = ctlX.Font
            ctlX.Font = New Font(fntX.Name, fntX.Size, fntX.Style, fntX.Unit, bCharSet)
        Catch
        End Try
    End Sub
End Module
