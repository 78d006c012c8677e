Option Strict Off
Option Explicit On

Imports EnvDTE
Imports System.Drawing
Imports System.Windows.Forms

Module GlobalTypes


    'Environment variables
    Public g_dteMain As DTE
    Public g_addinMain As AddIn


    'Application settings variables
    Public g_oAppSettings_HKCU As SolvaRen.CAppSettings
    Public g_oAppSettings_HKLM As SolvaRen.CAppSettings

    'Database variables
    Public g_oDbServer As Globals.DbServer

    'Retrieves or stores dbx persistent collection
    Public g_oWorkspace As DAO.Workspace

    'General definitions
    Public Const S_PREFIX As String = ""
    Public Const ES_NUMBER As Integer = 8192
    ''' <summary>
    ''' GetWindowLong and SetWindowLong use this index to read or write window style bits such as
    ''' ES_NUMBER.
    ''' </summary>
    Public Const GWL_STYLE As Integer = (-16)

    'WIn32 API declarations
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA"(ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA"(ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer

    'An attempt to standardise (Delphi-inspired) functions/procedures
    Public Sub MoveControl(ByVal ctl As Control, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        With ctl
            .Left = x
            .Top = y
            .Width = w
            .Height = h
        End With
    End Sub

    Public Sub AllowOnlyNumbers(ByVal hwnd As Integer)
        'To use when a textbox field prompts for large data such as FieldLength - can replace default input mask validator
    End Sub

    Public g_bBoldMembers As Boolean

    ''' <summary>
    ''' The LangType of a language in the code databases' Languages table (Visual Basic 1, Visual C# 2,
    ''' Visual C++ 3).
    ''' </summary>
    Public Enum TLANGTYPE
        ltVCPP = 3
    End Enum

    Public Sub SetControlFont(ByVal ctlX As Control, ByVal DTEObject As DTE)
        'Sets dialog control fonts to VS IDE font
        Dim fntX As Font
        Try
            ' Any failure, such as a missing property or a value CByte cannot fit into 0 to 255,
            ' is swallowed and the control keeps its font.
            Dim bCharSet As Byte = CByte(DirectCast(DTEObject, EnvDTE._DTE).Properties("FontsAndColors", "Dialogs and Tool Windows").Item("FontCharacterSet").Value)
            fntX = ctlX.Font
            ' Only the character set changes; name, size, style and unit come from the current
            ' font.
            ctlX.Font = New Font(fntX.Name, fntX.Size, fntX.Style, fntX.Unit, bCharSet)
        Catch
        End Try
    End Sub
End Module
