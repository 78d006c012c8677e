' Drives two kinds of in-editor decoration for the active code window: drawing done by a native
' DLL through the Cva* Declare entry points, and name markers placed by up to three
' MarkerServer.Engine instances (methods with properties, types, namespaces). StartEngine reads
' the user settings, builds the marker engines and the callback engine, and sends the initial
' font, colour and layout options to the DLL; StopEngine stops the timers and releases the engines
' and listeners. Most triggers (window activation, buffer edits, undo/redo, code-model element
' events, settings changes) end in SetupWindowForCva. That method gets the window's code elements,
' registers each one with the DLL and marks its name, and rebinds the line, buffer and undo
' listeners when the window has changed. Code-model add and remove events are debounced with 250
' ms timers, and buffer edits made while the tracked command runs are held back by a 20 ms polling
' timer.
Imports System.Runtime.InteropServices
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports System.Timers
Friend Class CvaEngine

    Dim WithEvents m_oTextLinesListener As CvaServer.TextLinesListener
    Dim WithEvents m_oTextBufferListener As CvaServer.TextBufferListener
    Dim WithEvents m_oUndoEngine As CvaServer.UndoEngine

    ''' <summary>
    ''' One marker engine per marker kind; each is Nothing while its kind is turned off, and every
    ''' use either tests for Nothing or sits inside a Try.
    ''' </summary>
    Dim _oMarkerServerEngineMethods, _oMarkerServerEngineTypes, _oMarkerServerEngineNamespaces As MarkerServer.Engine
    ''' <summary>
    ''' _bMarkersEnabled_AtLeastOne is derived: the global switch AND at least one of the three
    ''' per-kind flags. It must be recomputed whenever any of those four changes, as StartEngine and
    ''' ResetHighlightSettings do.
    ''' </summary>
    Dim _bCvaEnabled, _bMarkersEnabled_UnpublishedGlobalSwitch, _bMarkersMethod, _bMarkersType, _bMarkersNamespace, _bMarkersEnabled_AtLeastOne, _bAutoSyncPI, _bTrackActiveItemVsSetting As Boolean
    ''' <summary>
    ''' Shared, so one callback engine serves all instances; it is created only once CVA is enabled,
    ''' and ResetCvaSettings creates it if CVA is switched on later.
    ''' </summary>
    Shared _oCvaCallbackEngine As CvaServer.CallbackEngine
    ''' <summary>
    ''' Keyed by the window handle as a string, it records code windows already processed on
    ''' activation, so returning to one of them skips re-registration.
    ''' </summary>
    Dim _oColWindowsProcessedByWindowActivated As Collection
    Dim _S_DEF_EDITOR_FONTNAME As String = "Courier New"
    Dim _I_DEF_EDITOR_FONTSIZE As Int32 = 9
    ''' <summary>
    ''' Plain white, the background passed to the DLL when the editor background cannot be read.
    ''' </summary>
    Dim _D_WHITE_BK_COLOR As UInt32 = &HFFFFFFUI
    Dim EOLCOLOR As UInt32 = &HD7D7D7UI
    Dim HSPOTCOLOR As UInt32 = &HBEBEFFUI
    ''' <summary>
    ''' Working colours sent to the DLL; they start from the constants above and
    ''' ReadColorsFromRegistry overwrites them.
    ''' </summary>
    Dim _colorEOL As UInt32 = EOLCOLOR
    Dim _colorHSpot As UInt32 = HSPOTCOLOR


#Region " Methods called by CVA Server DLL "
    ' The names go ByVal: the DLL gets the same char* to read, and Mono marshals no ByRef (VBByRefStr) string.
    Public Declare Sub CvaProcessWindow Lib "AxtCallHandlerNET.DLL" Alias "ProcessWindow" (ByVal hwnd As Int32)
    ''' <summary>
    ''' Clears everything the DLL holds; ResetCvaSettings and StopEngine call it when CVA is turned
    ''' off or restarted.
    ''' </summary>
    Private Declare Sub CvaReleaseAll Lib "AxtCallHandlerNET.DLL" Alias "ReleaseAll" ()
    Private Declare Sub CvaProcessAll Lib "AxtCallHandlerNET.DLL" Alias "ProcessAll" ()
    ''' <summary>
    ''' The name goes with its length in characters, which the DLL reads as the count; a Declare
    ''' without a Charset marshals the string as Ansi.
    ''' </summary>
    Private Declare Function CvaRegisterCodeElement Lib "AxtCallHandlerNET.DLL" Alias "RegisterCodeElement" (ByVal hwnd As Int32, ByVal sName As String, ByVal cbCountName As Int32, ByVal iStartLine As Int32, ByVal iStartCol As Int32, ByVal iEndLine As Int32, ByVal iEndCol As Int32) As Integer
    ''' <summary>
    ''' Tells the DLL which line is being edited; SetupWindowForCva sends 0 before it reprocesses a
    ''' window.
    ''' </summary>
    Private Declare Sub CvaIsEditingLine Lib "AxtCallHandlerNET.DLL" Alias "IsEditingLine" (ByVal Line As Int32)
    Private Declare Sub CvaInitOptions Lib "AxtCallHandlerNET.DLL" Alias "InitOptions" (ByVal lptstrEditorFontName As String, ByVal iCountEditorFontName As Int32, ByVal iEditorFontSize As Int32, ByVal iRHSCharPosition As Int32, ByVal iShowRHS As Int32, ByVal iShowHotspots As Int32, ByVal iShowEolDetails As Int32, ByVal iShowBranchLines As Int32, ByVal iTransparencyLevel As Int32, ByVal colorBk As UInt32, ByVal colorEOL As UInt32, ByVal colorHSpot As UInt32)
    Private Declare Sub CvaResetSettings Lib "AxtCallHandlerNET.DLL" Alias "ResetSettings" (ByVal lptstrEditorFontName As String, ByVal iCountEditorFontName As Int32, ByVal iEditorFontSize As Int32, ByVal iRHSCharPosition As Int32, ByVal iShowRHS As Int32, ByVal iShowHotspots As Int32, ByVal iShowEolDetails As Int32, ByVal iShowBranchLines As Int32, ByVal iTransparencyLevel As Int32, ByVal colorBk As UInt32, ByVal colorEOL As UInt32, ByVal colorHSpot As UInt32)
    Private Declare Sub CvaWindowClosed Lib "AxtCallHandlerNET.DLL" Alias "WindowClosed" (ByVal hwnd As Int32)
#End Region

    ''' <summary>
    ''' Must run before any other member: it creates the timers, the listeners and the
    ''' processed-window collection that the event handlers use without checking for Nothing.
    ''' </summary>
    Public Sub StartEngine(ByVal oCvaCallbackEngine As CvaServer.CallbackEngine, ByVal oCodeEngine As cyvator.CCodeEngine)

        ' GetSetting defaults of 1 convert to True, so a missing registry value means "on".
        m_bNEW = g_oAppSettings_HKCU.GetSetting("CVA", "NEW", 1)
        _bCvaEnabled = g_oAppSettings_HKCU.GetSetting("CVA", "Enabled", 1)

        _bMarkersEnabled_UnpublishedGlobalSwitch = g_oAppSettings_HKCU.GetSetting("Markers", "Enabled", 1)
        _bMarkersMethod = g_oAppSettings_HKCU.GetSetting("Markers", "MarkersMethodNameEnabled", 1)
        _bMarkersType = g_oAppSettings_HKCU.GetSetting("Markers", "MarkersTypeNameEnabled", 1)
        _bMarkersNamespace = g_oAppSettings_HKCU.GetSetting("Markers", "MarkersNamespaceNameEnabled", 1)

        ' Example: global switch on, method markers off, type markers on, namespace markers off
        ' gives True; with the global switch off it is False whatever the others say.
        _bMarkersEnabled_AtLeastOne = _bMarkersEnabled_UnpublishedGlobalSwitch AndAlso (_bMarkersMethod OrElse _bMarkersNamespace OrElse _bMarkersType)
        InitAutoSyncSettings()
        If _bMarkersEnabled_AtLeastOne Then
            If _bMarkersMethod Then
                _oMarkerServerEngineMethods = New MarkerServer.Engine
                _oMarkerServerEngineMethods.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesMethods)
            End If
            If _bMarkersType Then
                _oMarkerServerEngineTypes = New MarkerServer.Engine
                _oMarkerServerEngineTypes.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesTypes)
            End If
            If _bMarkersNamespace Then
                _oMarkerServerEngineNamespaces = New MarkerServer.Engine
                _oMarkerServerEngineNamespaces.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesNamespaces)
            End If
        End If

        If _bCvaEnabled Then
            ' The callback engine exists only while CVA is enabled, and SetupWindowForCva uses it
            ' only under that same flag.
            _oCvaCallbackEngine = New CvaServer.CallbackEngine(g_dte2Main, g_addinMain)
            Dim sEditorFontName As String = ""
            Dim iEditorFontSize As Int32
            ' Fills the name and size from the editor settings, keeping Courier New 9 when they
            ' cannot be read.
            GetEditorFontProperties(sEditorFontName, iEditorFontSize)
            Dim colorBk As UInt32 = _D_WHITE_BK_COLOR
            GetEditorBkColorProperty(colorBk)
            ReadColorsFromRegistry()
            ' Branch lines and transparency are fixed at 0; the right-hand-side column, the
            ' right-hand-side display, hotspots and EOL details come from settings with defaults
            ' 80, 1, 1, 1.
            CvaInitOptions(sEditorFontName, sEditorFontName.Length, _
                           iEditorFontSize, _
                           g_oAppSettings_HKCU.GetSetting("CVA", "RHSCharPos", 80), _
                           g_oAppSettings_HKCU.GetSetting("CVA", "ShowRHS", 1), _
                           g_oAppSettings_HKCU.GetSetting("CVA", "ShowHotspots", 1), _
                           g_oAppSettings_HKCU.GetSetting("CVA", "ShowEolDetails", 1), _
                           0, 0, colorBk, _colorEOL, _colorHSpot)
        End If

        m_Commands = g_dteMain.Events.CommandEvents(Guid:="{00000000-0000-0000-0000-000000000000}")

        ' The 20 ms timer polls for the end of the tracked command; the 250 ms timers debounce
        ' code-model add and remove events.
        Me.m_tmrRefactorRenaming = New Timers.Timer(20R)
        Me.m_tmrCodeEngineElementAdded = New Timers.Timer(250R)
        Me.m_tmrCodeEngineElementRemoved = New Timers.Timer(250R)

        ' The line and buffer listeners are always created; SetupWindowForCva binds them to a text
        ' view only when the active code window changes.
        m_oTextLinesListener = New CvaServer.TextLinesListener
        m_oTextBufferListener = New CvaServer.TextBufferListener

        If _bCvaEnabled Then
            m_oUndoEngine = New CvaServer.UndoEngine
            ' Processes every window the DLL knows of once at start; the undo engine is created
            ' here only when CVA is on, and otherwise on the first window change with markers
            ' enabled.
            CvaProcessAll()
        End If
        _oColWindowsProcessedByWindowActivated = New Collection

        ' Assigned last because m_oCodeEngine is WithEvents: its handlers attach here and
        ' immediately use the timers and collection created above.
        m_oCodeEngine = oCodeEngine

    End Sub

    Private WithEvents m_tmrTextBuffer As System.Timers.Timer

    ''' <summary>
    ''' Guarded by m_bTimerIsRunning so a second Elapsed arriving on another thread-pool thread
    ''' returns at once; the timer is stopped so it fires once per start.
    ''' </summary>
    Private Sub OnTextBufferChange(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrTextBuffer.Elapsed
        If m_bTimerIsRunning Then Exit Sub
        m_tmrTextBuffer.Stop()
        m_bTimerIsRunning = True

        Dim colorBk As UInt32
        Dim sEditorFontName As String = _S_DEF_EDITOR_FONTNAME
        Dim iEditorFontSize As Int32 = _I_DEF_EDITOR_FONTSIZE
        GetEditorFontProperties(sEditorFontName, iEditorFontSize)
        colorBk = _D_WHITE_BK_COLOR
        GetEditorBkColorProperty(colorBk)
        ReadColorsFromRegistry()
        ' Re-sends fixed options (column 80, right-hand side, hotspots and EOL on, branch lines
        ' and transparency off) with freshly read font and colours, then reprocesses using the
        ' cached no-parse flag.
        CvaResetSettings(sEditorFontName, sEditorFontName.Length, _
                         iEditorFontSize, _
                         80, 1, 1, 1, 0, 0, colorBk, _colorEOL, _colorHSpot)
        SetupWindowForCva(, m_bNoParseValueCached)
        m_bTimerIsRunning = False
    End Sub

    ''' <summary>
    ''' For each marker kind: if enabled, any existing engine is cleared and replaced by a new one;
    ''' if disabled, it is cleared and dropped. CVA options are then re-sent with hotspots and EOL
    ''' details switched off.
    ''' </summary>
    Private Sub ClearMarkers()
        If _bMarkersEnabled_UnpublishedGlobalSwitch Then
            'all 3
            If _bMarkersMethod Then
                If Not (_oMarkerServerEngineMethods Is Nothing) Then _oMarkerServerEngineMethods.ClearAllMarkers() : _oMarkerServerEngineMethods = Nothing
                If _oMarkerServerEngineMethods Is Nothing Then
                    _oMarkerServerEngineMethods = New MarkerServer.Engine
                    _oMarkerServerEngineMethods.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesMethods)
                End If
            ElseIf Not (_oMarkerServerEngineMethods Is Nothing) Then
                _oMarkerServerEngineMethods.ClearAllMarkers()
                _oMarkerServerEngineMethods = Nothing
            End If
            If _bMarkersType Then
                If Not (_oMarkerServerEngineTypes Is Nothing) Then _oMarkerServerEngineTypes.ClearAllMarkers() : _oMarkerServerEngineTypes = Nothing
                If _oMarkerServerEngineTypes Is Nothing Then
                    _oMarkerServerEngineTypes = New MarkerServer.Engine
                    _oMarkerServerEngineTypes.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesTypes)
                End If
            ElseIf Not (_oMarkerServerEngineTypes Is Nothing) Then
                _oMarkerServerEngineTypes.ClearAllMarkers()
                _oMarkerServerEngineTypes = Nothing
            End If

            If _bMarkersNamespace Then
                If Not (_oMarkerServerEngineNamespaces Is Nothing) Then _oMarkerServerEngineNamespaces.ClearAllMarkers() : _oMarkerServerEngineNamespaces = Nothing
                If _oMarkerServerEngineNamespaces Is Nothing Then
                    _oMarkerServerEngineNamespaces = New MarkerServer.Engine
                    _oMarkerServerEngineNamespaces.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesNamespaces)
                End If
            ElseIf Not (_oMarkerServerEngineNamespaces Is Nothing) Then
                _oMarkerServerEngineNamespaces.ClearAllMarkers()
                _oMarkerServerEngineNamespaces = Nothing
            End If
        End If
        Dim colorBk As UInt32
        Dim sEditorFontName As String = _S_DEF_EDITOR_FONTNAME
        Dim iEditorFontSize As Int32 = _I_DEF_EDITOR_FONTSIZE
        GetEditorFontProperties(sEditorFontName, iEditorFontSize)
        colorBk = _D_WHITE_BK_COLOR
        GetEditorBkColorProperty(colorBk)
        ReadColorsFromRegistry()
        CvaResetSettings(sEditorFontName, sEditorFontName.Length, iEditorFontSize, 80, 1, 0, 0, 0, 0, colorBk, _colorEOL, _colorHSpot)
    End Sub

    ''' <summary>
    ''' A failed read leaves the colours at their previous values rather than falling back to the
    ''' constants.
    ''' </summary>
    Private Sub ReadColorsFromRegistry()
        Try
            _colorEOL = g_oAppSettings_HKCU.GetSetting("CVA", "EOLColor", EOLCOLOR)
            _colorHSpot = g_oAppSettings_HKCU.GetSetting("CVA", "HotSpotColor", HSPOTCOLOR)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for new marker settings: it stores the three flags, recomputes the at-least-one
    ''' flag and applies them through RefreshHighlightSettings.
    ''' </summary>
    Public Sub ResetHighlightSettings(ByVal bMarkersMethod As Boolean, ByVal bMarkersType As Boolean, ByVal bMarkersNamespace As Boolean, Optional ByVal ForceMarkerObjectsReinitialization As Boolean = False)
        _bMarkersMethod = bMarkersMethod
        _bMarkersType = bMarkersType
        _bMarkersNamespace = bMarkersNamespace
        _bMarkersEnabled_AtLeastOne = _bMarkersEnabled_UnpublishedGlobalSwitch AndAlso (_bMarkersMethod OrElse _bMarkersNamespace OrElse _bMarkersType)
        RefreshHighlightSettings(ForceMarkerObjectsReinitialization)
    End Sub

    ''' <summary>
    ''' Does nothing while the global marker switch is off. Otherwise it brings each engine into
    ''' line with its flag, clears the processed-window collection and reprocesses the last code
    ''' window with UpdateMarkers on, so marks are redrawn from scratch.
    ''' </summary>
    Public Sub RefreshHighlightSettings(ByVal ForceMarkerObjectsReinitialization As Boolean)

        If _bMarkersEnabled_UnpublishedGlobalSwitch Then
            'all 3
            If _bMarkersMethod Then
                ' With Force set an existing engine is cleared and dropped so that the next block
                ' builds a new one; without Force an existing engine is kept as it is.
                If ForceMarkerObjectsReinitialization And Not (_oMarkerServerEngineMethods Is Nothing) Then
                    _oMarkerServerEngineMethods.ClearAllMarkers()
                    _oMarkerServerEngineMethods = Nothing
                End If
                If _oMarkerServerEngineMethods Is Nothing Then
                    _oMarkerServerEngineMethods = New MarkerServer.Engine
                    _oMarkerServerEngineMethods.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesMethods)
                End If
            ElseIf Not (_oMarkerServerEngineMethods Is Nothing) Then
                _oMarkerServerEngineMethods.ClearAllMarkers()
                _oMarkerServerEngineMethods = Nothing
            End If
            If _bMarkersType Then
                If ForceMarkerObjectsReinitialization And Not (_oMarkerServerEngineTypes Is Nothing) Then
                    _oMarkerServerEngineTypes.ClearAllMarkers()
                    _oMarkerServerEngineTypes = Nothing
                End If
                If _oMarkerServerEngineTypes Is Nothing Then
                    _oMarkerServerEngineTypes = New MarkerServer.Engine
                    _oMarkerServerEngineTypes.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesTypes)
                End If
            ElseIf Not (_oMarkerServerEngineTypes Is Nothing) Then
                _oMarkerServerEngineTypes.ClearAllMarkers()
                _oMarkerServerEngineTypes = Nothing
            End If
            If _bMarkersNamespace Then
                If ForceMarkerObjectsReinitialization And Not (_oMarkerServerEngineNamespaces Is Nothing) Then
                    _oMarkerServerEngineNamespaces.ClearAllMarkers()
                    _oMarkerServerEngineNamespaces = Nothing
                End If
                If _oMarkerServerEngineNamespaces Is Nothing Then
                    _oMarkerServerEngineNamespaces = New MarkerServer.Engine
                    _oMarkerServerEngineNamespaces.Init(g_dteMain, g_oTextDocumentAssist, MarkerServer.CsMarkerType.CsMarkerTypeNamesNamespaces)
                End If
            ElseIf Not (_oMarkerServerEngineNamespaces Is Nothing) Then
                _oMarkerServerEngineNamespaces.ClearAllMarkers()
                _oMarkerServerEngineNamespaces = Nothing
            End If
            ' Emptied so the next activation of any window processes it again under the new
            ' settings.
            _oColWindowsProcessedByWindowActivated.Clear()
            SetupWindowForCva(, False, True)
        End If

    End Sub

    Private Sub InitAutoSyncSettings()

        Dim oRegistry As cyvator.CRegistry
        _bAutoSyncPI = g_oAppSettings_HKCU.GetSetting("Solution Explorer", "AutosyncPI", 1)
        oRegistry = New cyvator.CRegistryClass
        oRegistry.Init(cyvator.ERegRoot.eRegRoot_HKeyCurrentUser)
        ' Reads the IDE's own track-active-item setting under its registry root; WindowActivated
        ' chooses how to sync the solution explorer by this value and by _bAutoSyncPI.
        _bTrackActiveItemVsSetting = CBool(oRegistry.GetValue(g_dteMain.RegistryRoot & "\General\", "TrackSelCtxInSlnExp", 1))
        oRegistry = Nothing

    End Sub

    Public Sub ResetAutoSyncSettings()
        InitAutoSyncSettings()
    End Sub

    ''' <summary>
    ''' Non-zero integers mean on. iEOL is sent as both the hotspot and the EOL-details option, and
    ''' branch lines and transparency stay 0.
    ''' </summary>
    Public Sub ResetCvaSettings(ByVal iCVAEnabled As Int32, ByVal iEOL As Int32, ByVal iBranchLines As Int32, ByVal iShowRHS As Int32, ByVal iRHSCharPos As Int32)
        ' True only when CVA goes from off to on; in that case the DLL holds nothing yet, so the
        ' ReleaseAll before ProcessAll is skipped.
        Dim bDoIt As Boolean = (iCVAEnabled <> 0) And (Not _bCvaEnabled)
        _bCvaEnabled = iCVAEnabled <> 0
        If _bCvaEnabled And (_oCvaCallbackEngine Is Nothing) Then
            _oCvaCallbackEngine = New CvaServer.CallbackEngine(g_dte2Main, g_addinMain)
        End If
        Dim colorBk As UInt32
        Dim sEditorFontName As String = _S_DEF_EDITOR_FONTNAME
        Dim iEditorFontSize As Int32 = _I_DEF_EDITOR_FONTSIZE
        GetEditorFontProperties(sEditorFontName, iEditorFontSize)
        colorBk = _D_WHITE_BK_COLOR
        GetEditorBkColorProperty(colorBk)
        ReadColorsFromRegistry()
        If _bCvaEnabled Then
            If Not (bDoIt) Then CvaReleaseAll()
            CvaResetSettings(sEditorFontName, sEditorFontName.Length, iEditorFontSize, iRHSCharPos, iShowRHS, iEOL, iEOL, 0, 0, colorBk, _colorEOL, _colorHSpot)
            CvaProcessAll()
        Else
            ' When turning off, the settings are still sent before ReleaseAll so the DLL has the
            ' current options when it releases.
            CvaResetSettings(sEditorFontName, sEditorFontName.Length, iEditorFontSize, iRHSCharPos, iShowRHS, iEOL, iEOL, 0, 0, colorBk, _colorEOL, _colorHSpot)
            CvaReleaseAll()
        End If
        _oColWindowsProcessedByWindowActivated.Clear()
        SetupWindowForCva()
    End Sub

    ''' <summary>
    ''' Defaults are set first so that every early exit leaves a usable value. A failure to read the
    ''' font name returns before the size is read, so the size then stays at 9 as well.
    ''' </summary>
    Private Sub GetEditorFontProperties(ByRef sFontName As String, ByRef iFontSize As Int32)
        sFontName = _S_DEF_EDITOR_FONTNAME
        iFontSize = _I_DEF_EDITOR_FONTSIZE
        Dim TextEditorProps As EnvDTE.Properties = Nothing
        Try
            TextEditorProps = g_dteMain.Properties("FontsAndColors", "TextEditor")
        Catch
            Exit Sub
        End Try
        If TextEditorProps Is Nothing Then Exit Sub

        Try
            sFontName = TextEditorProps.Item("FontFamily").Value
        Catch
            Exit Sub
        End Try

        Try
            iFontSize = CType(TextEditorProps.Item("FontSize").Value, Int32)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Reads the background of the "Plain Text" item from the editor's fonts and colours; a Nothing
    ''' at any step, or any exception, leaves white.
    ''' </summary>
    Private Sub GetEditorBkColorProperty(ByRef colorBk As UInt32)
        colorBk = _D_WHITE_BK_COLOR
        Try
            Dim TextEditorProps As EnvDTE.Properties = g_dteMain.Properties("FontsAndColors", "TextEditor")
            If TextEditorProps Is Nothing Then Exit Sub
            Dim ItemProp As EnvDTE.Property = TextEditorProps.Item("FontsAndColorsItems")
            If ItemProp Is Nothing Then Exit Sub
            Dim oFontsAndColorsItems As EnvDTE.FontsAndColorsItems = CType(ItemProp.Object, EnvDTE.FontsAndColorsItems)
            If oFontsAndColorsItems Is Nothing Then Exit Sub
            colorBk = oFontsAndColorsItems.Item("Plain Text").Background
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Timers are stopped first so that no Elapsed callback runs while the engines below are
    ''' released. Each Finally nulls its timer even when Stop or Dispose throws.
    ''' </summary>
    Public Sub StopEngine()

        Try
            If Not (m_tmrCodeEngineElementAdded Is Nothing) Then m_tmrCodeEngineElementAdded.Stop() : m_tmrCodeEngineElementAdded.Dispose()
        Catch
        Finally
            m_tmrCodeEngineElementAdded = Nothing
        End Try

        Try
            If Not (m_tmrCodeEngineElementRemoved Is Nothing) Then m_tmrCodeEngineElementRemoved.Stop() : m_tmrCodeEngineElementRemoved.Dispose()
        Catch
        Finally
            m_tmrCodeEngineElementRemoved = Nothing
        End Try

        ' Only sent while enabled, since the DLL was told nothing otherwise.
        If _bCvaEnabled Then CvaReleaseAll()
        Try
            m_oCodeEngine = Nothing
        Catch
        End Try

        If Not (m_oTextLinesListener Is Nothing) Then
            m_oTextLinesListener.StopEngine()
            m_oTextLinesListener = Nothing
        End If

        If Not (m_oTextBufferListener Is Nothing) Then
            m_oTextBufferListener.StopEngine()
            m_oTextBufferListener = Nothing
        End If

        Try
            m_Commands = Nothing
        Catch
        End Try

        Try
            If Not (m_tmrRefactorRenaming Is Nothing) Then m_tmrRefactorRenaming.Stop()
        Catch
        Finally
            m_tmrRefactorRenaming = Nothing
        End Try

        Try
            If Not (m_tmrTextBuffer Is Nothing) Then m_tmrTextBuffer.Stop()
        Catch
        Finally
            m_tmrTextBuffer = Nothing
        End Try

        If Not (m_oUndoEngine Is Nothing) Then
            m_oUndoEngine.StopEngine()
            m_oUndoEngine = Nothing
        End If

        _oMarkerServerEngineMethods = Nothing
        _oMarkerServerEngineTypes = Nothing
        _oMarkerServerEngineNamespaces = Nothing

        If Not (_oColWindowsProcessedByWindowActivated Is Nothing) Then
            _oColWindowsProcessedByWindowActivated.Clear()
            _oColWindowsProcessedByWindowActivated = Nothing
        End If
        If Not (g_oTextDocumentAssist Is Nothing) Then
            g_oTextDocumentAssist.Shutdown()
        End If
    End Sub

    ''' <summary>
    ''' Records the active document's window as the default target for later SetupWindowForCva
    ''' calls; when there is no active document the exception is swallowed and the previous window
    ''' is kept.
    ''' </summary>
    Public Sub UpdateCurrentWindowObject()
        Try
            m_LastCodeWindow = g_dteMain.ActiveDocument.ActiveWindow
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' While suspended nothing runs, including the solution explorer sync below.
    ''' </summary>
    Public Sub WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal bIsCodeWindow As Boolean)

        If m_bSuspended Then Exit Sub

        If bIsCodeWindow Then
            Dim hwnd As Int32 = g_oTextDocumentAssist.GetWindowHandle(GotFocus)
            Dim bHaveToIgnoreHWND As Boolean

            ' Only the first activation of a handle reprocesses the window. Later activations pass
            ' bNoParse True, so SetupWindowForCva only rebinds the listeners if the window
            ' changed.
            If _oColWindowsProcessedByWindowActivated.Contains(hwnd.ToString) Then
                bHaveToIgnoreHWND = True
            Else
                bHaveToIgnoreHWND = False
                Try
                    ' Add throws on a duplicate key; the Contains check avoids that and the Catch
                    ' covers any remaining case.
                    _oColWindowsProcessedByWindowActivated.Add(hwnd, hwnd.ToString)
                Catch
                End Try
            End If
            SetupWindowForCva(GotFocus, bHaveToIgnoreHWND, True)
        End If

        Try
            ' The IDE's own tracking setting takes precedence: when it is on, selection is forced
            ' to follow; when it is off, the add-in syncs only if both its setting and the
            ' explorer's SyncSelection allow it.
            If Not (_bTrackActiveItemVsSetting) AndAlso _bAutoSyncPI AndAlso g_oSolExp.SyncSelection Then
                g_oSolExp.SyncronizeWithCodeWindow(GotFocus)
            ElseIf (_bTrackActiveItemVsSetting) Then
                g_oSolExp.ForceSyncSelection(GotFocus)
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Handle 0 is skipped; otherwise the DLL drops the window and its key is removed, so a window
    ''' that reopens with the same handle is processed again.
    ''' </summary>
    Public Sub WindowClosing(ByVal Window As EnvDTE.Window, ByVal bIsCodeWindow As Boolean)

        If m_bSuspended Then Exit Sub

        If Not (bIsCodeWindow) Then Exit Sub

        Dim hwnd As Int32 = g_oTextDocumentAssist.GetWindowHandle(Window)

        If Not (hwnd = 0) Then
            If _bCvaEnabled Then CvaWindowClosed(g_oTextDocumentAssist.GetWindowHandle(Window))
            If _oColWindowsProcessedByWindowActivated.Contains(hwnd.ToString) Then
                _oColWindowsProcessedByWindowActivated.Remove(hwnd.ToString)
            End If
        End If

    End Sub

    Private Sub m_oTextLinesListener_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oTextLinesListener.Changed


    End Sub

    Private Sub m_oTextLinesListener_LineChanged(ByVal sender As Object, ByVal e As CvaServer.TextLinesListener.LineChangedEventArgs) Handles m_oTextLinesListener.LineChanged

    End Sub

    ''' <summary>
    ''' Forwards the edited line number so the DLL knows which line is being typed on.
    ''' </summary>
    Private Sub m_oTextLinesListener_LineEditing(ByVal sender As Object, ByVal e As CvaServer.TextLinesListener.LineEditingEventArgs) Handles m_oTextLinesListener.LineEditing
        CvaIsEditingLine(e.Line)
    End Sub

    Private Sub m_oTextBufferListener_TextBufferChanged(ByVal sender As Object, ByVal e As CvaServer.TextBufferListener.OnTextBufferChangedEventEventArgs) Handles m_oTextBufferListener.TextBufferChanged
        ' On Error Resume Next lets any failure in the event data or in processing be skipped
        ' without reaching the listener.
        On Error Resume Next
        ' A change with no non-empty text is treated as not needing a parse.
        Dim bNoParse As Boolean = Not (e.bNonEmptyTextChanges)
        If Not (m_bIsRefactorRenameCommandInExecution) Then
            TextBufferChanged_Process(bNoParse, e.bNewLine, e.BulkChanges, e.EndLine)
        Else
            ' While the tracked command runs, only the latest event's values are kept, each
            ' overwriting the last; the polling timer replays them once the command has finished.
            m_bNoParse = bNoParse
            m_bBulkChanges = e.BulkChanges
            m_iEndLine = e.EndLine
            m_tmrRefactorRenaming.Start()
        End If

    End Sub

    Private Sub m_oUndoEngine_UndoRedoFired(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oUndoEngine.UndoRedoFired
        ' Undo/redo reprocesses the last code window with a full parse, but markers are not
        ' redrawn because UpdateMarkers stays False.
        If _bCvaEnabled OrElse _bMarkersEnabled_AtLeastOne Then SetupWindowForCva()
    End Sub

    ''' <summary>
    ''' A document window counts as a code window unless its Object is a designer host; a failed
    ''' cast leaves Nothing and so also means code window.
    ''' </summary>
    Private Function IsCodeWindow(ByVal Window As EnvDTE.Window) As Boolean
        If Window.Type <> EnvDTE.vsWindowType.vsWindowTypeDocument Then Return False
        Dim oDesignerHost As System.ComponentModel.Design.IDesignerHost = Nothing
        Try
            oDesignerHost = CType(Window.Object, System.ComponentModel.Design.IDesignerHost)
        Catch
        End Try
        Return oDesignerHost Is Nothing
    End Function

    Private Sub TextBufferChanged_Process(ByVal bNoParse As Boolean, ByVal bNewLine As Boolean, ByVal bBulkChanges As Boolean, ByVal iEndLine As Int32)

        If _bCvaEnabled Or _bMarkersEnabled_AtLeastOne Then
            ' Set by ElementChanged; consumed here once, and the next change takes the normal
            ' path.
            If m_bRenameCodeElementHasStarted Then
                m_bRenameCodeElementHasStarted = False
                'we forced it to call SetupWindowForCva()
                ResetHighlightSettings(_bMarkersMethod, _bMarkersType, _bMarkersNamespace, True)
            Else
                Dim iNoParse As Int32
                If _bCvaEnabled Then
                    ' Example: CVA on, bNoParse True, bNewLine False gives 1, so the window is not
                    ' reprocessed; a new line gives 0 and forces a full pass.
                    iNoParse = If(bNoParse AndAlso (Not bNewLine), 1, 0)
                ElseIf _bMarkersEnabled_AtLeastOne Then
                    ' Boolean to Integer gives -1 for True and 0 for False, and the non-zero value
                    ' converts back to True in SetupWindowForCva.
                    iNoParse = bNoParse
                End If
                SetupWindowForCva(, iNoParse)
            End If
        End If

        ' -1 means no end line was reported; bulk changes are also skipped. The value sent is one
        ' more than iEndLine, for example 41 for 40.
        If (iEndLine <> -1) And Not (bBulkChanges) Then
            If Not (g_oSolExp Is Nothing) Then
                g_oSolExp.ExecuteCommand(4, iEndLine + 1)
            End If
        End If

    End Sub

#Region " Make Refactor/Rename working "

    ''' <summary>
    ''' Set by ElementChanged for one language GUID; TextBufferChanged_Process reads and clears it.
    ''' </summary>
    Private m_bRenameCodeElementHasStarted As Boolean = False
    Private m_LastCodeWindow As EnvDTE.Window = Nothing

    Private WithEvents m_Commands As EnvDTE.CommandEvents
    Private WithEvents m_tmrRefactorRenaming As System.Timers.Timer
    ''' <summary>
    ''' True between BeforeExecute and AfterExecute of the command with the GUID and ID 1900 tested
    ''' below; while it is True, buffer changes are deferred.
    ''' </summary>
    Private m_bIsRefactorRenameCommandInExecution As Boolean
    Private m_bNoParse As Boolean
    Private m_bBulkChanges As Boolean
    Private m_iEndLine As Int32

    ''' <summary>
    ''' Per-pass flags: True once SetTextDocumentObjectData has been called on that kind's engine
    ''' during the current SetupWindowForCva pass, so it is called at most once per pass and reset
    ''' in its Finally.
    ''' </summary>
    Private _methodsTDCached, _typesTDCached, _namespacesTDCached As Boolean
    ''' <summary>
    ''' Re-entrancy guards for the timed handlers, which run on thread-pool threads.
    ''' </summary>
    Private bExecuting_m_oCodeEngine_ElementAdded_Timed As Boolean = False
    Private bExecuting_m_oCodeEngine_ElementRemoved_Timed As Boolean = False
    Private WithEvents m_tmrCodeEngineElementAdded As System.Timers.Timer
    Private WithEvents m_tmrCodeEngineElementRemoved As System.Timers.Timer

    Private Sub m_Commands_AfterExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object) Handles m_Commands.AfterExecute

        On Error Resume Next

        If Guid = "{1496A755-94DE-11D0-8C3F-00C04FC2AAE2}" And ID = 1900 Then
            m_bIsRefactorRenameCommandInExecution = False
        ElseIf Guid = "{5D7E7F65-A63F-46EE-84F1-990B2CAB23F9}" Then
            ' For these four IDs under this GUID the code engine re-reads the active document,
            ' which can in turn raise DocumentRefreshed.
            If ID = 12288 OrElse ID = 6401 OrElse ID = 12289 OrElse ID = 6402 Then
                If Not (g_oCodeEngine Is Nothing) Then
                    Dim oDoc As EnvDTE.Document
                    oDoc = g_dteMain.ActiveDocument
                    g_oCodeEngine.Refresh(oDoc)
                End If
            End If
        End If
    End Sub

    Private Sub m_Commands_BeforeExecute(ByVal Guid As String, ByVal ID As Integer, ByVal CustomIn As Object, ByVal CustomOut As Object, ByRef CancelDefault As Boolean) Handles m_Commands.BeforeExecute
        If Guid = "{1496A755-94DE-11D0-8C3F-00C04FC2AAE2}" And ID = 1900 Then
            m_bIsRefactorRenameCommandInExecution = True
        End If
    End Sub

    ''' <summary>
    ''' Polls every 20 ms (AutoReset keeps it firing) until the flag clears, then stops and
    ''' processes once with bNewLine True, so under CVA the pass is a full parse.
    ''' </summary>
    Private Sub m_tmrRefactorRenaming_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrRefactorRenaming.Elapsed
        If Not (m_bIsRefactorRenameCommandInExecution) Then
            m_tmrRefactorRenaming.Stop()
            TextBufferChanged_Process(m_bNoParse, True, m_bBulkChanges, m_iEndLine)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' With no window given it uses m_LastCodeWindow. Nothing happens unless the window has a text
    ''' view, a code element collection and a language GUID from the four listed; bNoParse skips
    ''' registration and marking but not the listener rebinding.
    ''' </summary>
    Public Sub SetupWindowForCva(Optional ByVal theWindow As EnvDTE.Window = Nothing, Optional ByVal bNoParse As Boolean = False, Optional ByVal UpdateMarkers As Boolean = False)

        Dim bWindowChanged As Boolean = False

        If theWindow Is Nothing Then theWindow = m_LastCodeWindow
        Dim oVsTextView As Microsoft.VisualStudio.TextManager.Interop.IVsTextView = g_oTextDocumentAssist.GetTextView(theWindow)

        If Not (oVsTextView Is Nothing) Then
            Dim occe As cyvator.CCodeEls = Nothing

            Dim sLang As String = ""
            Try
                ' sLang is filled ByRef; a throw leaves occe Nothing and ends the method.
                occe = g_oCodeEngine.GetCodeElementCollection(theWindow.Document, sLang)
            Catch
            End Try

            If Not (occe Is Nothing) Then
                Dim bCSharp, bVB, bVC, bMC As Boolean
                bCSharp = False : bVB = False : bVC = False : bMC = False
                bCSharp = sLang.Equals("{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") : If Not (bCSharp) Then bVB = sLang.Equals("{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") : If Not (bVB) Then bVC = sLang.Equals("{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}") : If Not (bVC) Then bMC = sLang.Equals("{B5E9BD36-6D3E-4B5D-925E-8A43B79820B4}")
                If (bCSharp) OrElse (bVB) OrElse (bVC) OrElse (bMC) Then
                    ' Assigns m_LastCodeWindow before processing, so later calls without a window
                    ' target this one.
                    If Not (m_LastCodeWindow Is theWindow) Then bWindowChanged = True : m_LastCodeWindow = theWindow

                    If Not bNoParse Then

                        If _bCvaEnabled OrElse _bMarkersEnabled_AtLeastOne Then
                            Dim iHwnd As Int32 = CType(oVsTextView.GetWindowHandle, System.Int32)
                            If _bCvaEnabled Then
                                ' The order matters: the editing line is reset and the text view
                                ' is registered with the callback engine before the DLL processes
                                ' the window and receives the element registrations.
                                CvaIsEditingLine(0)

                                _oCvaCallbackEngine.RegisterTextView(oVsTextView, iHwnd)
                                CvaProcessWindow(iHwnd)

                            End If
                            Try
                                'first time we need it we set it to false then we execute SetTD once and set it to true
                                _methodsTDCached = False
                                _typesTDCached = False
                                _namespacesTDCached = False
                                ' The collection is counted through LINQ and indexed from 1 to the
                                ' count; an item that fails to cast to CCodeEl is skipped.
                                Dim iCount As Int32 = occe.Cast(Of Object)().Count()
                                For i As Int32 = 1 To iCount
                                    Dim CE As cyvator.CCodeEl = Nothing
                                    Try
                                        CE = CType(occe(i), cyvator.CCodeEl)
                                    Catch
                                    End Try
                                    If Not (CE Is Nothing) Then
                                        RegisterCodeElementWithCVA(CE, iHwnd, theWindow, UpdateMarkers)
                                    End If
                                Next
                            Finally
                                Try
                                    ' Clears document data only on the engines that were given it
                                    ' in this pass; each reset has its own Try so that one failure
                                    ' does not block the others.
                                    If _methodsTDCached Then _oMarkerServerEngineMethods.ResetTextDocumentObjectData()
                                Catch
                                End Try
                                Try
                                    If _namespacesTDCached Then _oMarkerServerEngineNamespaces.ResetTextDocumentObjectData()
                                Catch
                                End Try
                                Try
                                    If _typesTDCached Then _oMarkerServerEngineTypes.ResetTextDocumentObjectData()
                                Catch
                                End Try
                            End Try
                        End If

                    End If
                End If

                ' Listeners are stopped before they are started so that each is bound to only the
                ' new text view.
                If bWindowChanged Then
                    m_oTextLinesListener.StopEngine()
                    m_oTextLinesListener.StartEngine(oVsTextView)

                    m_oTextBufferListener.StopEngine()
                    m_oTextBufferListener.StartEngine(oVsTextView)

                    If _bCvaEnabled OrElse _bMarkersEnabled_AtLeastOne Then
                        If m_oUndoEngine Is Nothing Then
                            m_oUndoEngine = New CvaServer.UndoEngine
                        End If
                        m_oUndoEngine.StopEngine()
                        m_oUndoEngine.StartEngine(oVsTextView)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The DLL part and the marker part are independent: an element can be registered with the DLL,
    ''' marked, both or neither.
    ''' </summary>
    Private Sub RegisterCodeElementWithCVA(ByVal oCE As cyvator.CCodeEl, ByVal iHwnd As Int32, ByVal theWindow As EnvDTE.Window, Optional ByVal UpdateMarkers As Boolean = False)

        If _bCvaEnabled AndAlso oCE.CVAEligible Then
            Try
                Dim iEndLine As Int32, iEndCol As Int32, iStartLine As Int32, iStartCol As Int32
                Dim CVAEolText As String = oCE.CVAEolText
                If CVAEolText Is Nothing Then CVAEolText = String.Empty

                iStartLine = oCE.CVAPointStart.Line
                ' Example: a start point at offset 5 gives column 4, and an end line of length 30
                ' gives end column 31 (one past the line's length).
                iStartCol = oCE.CVAPointStart.LineCharOffset - 1
                iEndLine = oCE.PointEnd.Line
                iEndCol = oCE.PointEnd.LineLength + 1
                CvaRegisterCodeElement(iHwnd, CVAEolText, CVAEolText.Length, iStartLine, iStartCol, iEndLine, iEndCol)
            Catch ex As Exception
            End Try
        End If

        If UpdateMarkers And _bMarkersEnabled_AtLeastOne AndAlso oCE.MKEligible Then
            ' The flags passed are property, namespace and function, in that order; every other
            ' kind falls through to the type engine.
            HighlightCodeElementName(oCE, oCE.Kind = EnvDTE.vsCMElement.vsCMElementProperty, oCE.Kind = EnvDTE.vsCMElement.vsCMElementNamespace, oCE.Kind = EnvDTE.vsCMElement.vsCMElementFunction)
        End If

    End Sub

    Private Sub HighlightCodeElementName(ByVal oCE As cyvator.CCodeEl, ByVal bIsProperty As Boolean, ByVal bIsNamespace As Boolean, ByVal bIsMethod As Boolean)
        Try
            Dim iStartLine As Int32, iStartCol As Int32
            iStartLine = oCE.MKNamePoint.Line - 1
            iStartCol = oCE.MKNamePoint.LineCharOffset - 1
            If iStartLine < 0 Then Exit Sub
            If iStartCol <= 0 Then Exit Sub
            Dim oMarkerServerEngine As MarkerServer.Engine = Nothing
            ' Methods and properties share the methods engine; the first element of a kind in a
            ' pass hands that engine the point's parent text document.
            If bIsMethod Or bIsProperty Then
                If Not (_methodsTDCached) Then _
                    _methodsTDCached = True : _oMarkerServerEngineMethods.SetTextDocumentObjectData(oCE.MKNamePoint.Parent)
                oMarkerServerEngine = _oMarkerServerEngineMethods
            ElseIf bIsNamespace Then
                If Not (_namespacesTDCached) Then _
                    _namespacesTDCached = True : _oMarkerServerEngineNamespaces.SetTextDocumentObjectData(oCE.MKNamePoint.Parent)
                oMarkerServerEngine = _oMarkerServerEngineNamespaces
            Else
                If Not (_typesTDCached) Then _
                    _typesTDCached = True : _oMarkerServerEngineTypes.SetTextDocumentObjectData(oCE.MKNamePoint.Parent)
                oMarkerServerEngine = _oMarkerServerEngineTypes
            End If
            If Not oMarkerServerEngine Is Nothing Then
                ' For namespaces the text at the name point is compared with MKName first and then
                ' with Name, and the length that matches is marked; if neither matches, nothing is
                ' marked.
                If oCE.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                    If oCE.MKNamePoint.GetText(oCE.MKName.Length) = oCE.MKName Then
                        oMarkerServerEngine.Mark(oCE.MKNamePoint.Parent, iStartLine, iStartCol, iStartLine, iStartCol + oCE.MKName.Length)
                    ElseIf oCE.MKNamePoint.GetText(oCE.Name.Length) = oCE.Name Then
                        oMarkerServerEngine.Mark(oCE.MKNamePoint.Parent, iStartLine, iStartCol, iStartLine, iStartCol + oCE.Name.Length)
                    End If
                Else
                    oMarkerServerEngine.Mark(oCE.MKNamePoint.Parent, iStartLine, iStartCol, iStartLine, iStartCol + oCE.MKName.Length)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reprocesses the refreshed document's active window with a full parse but no marker redraw; a
    ''' document without a window is ignored.
    ''' </summary>
    Private Sub m_oCodeEngine_DocumentRefreshed(ByVal oDocument As EnvDTE.Document) Handles m_oCodeEngine.DocumentRefreshed
        Try
            Dim theWindow As EnvDTE.Window = Nothing

            Try
                theWindow = oDocument.ActiveWindow
            Catch
            End Try
            If theWindow Is Nothing Then Exit Sub

            SetupWindowForCva(theWindow)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restarting the timer on each event means a burst of additions leads to one pass 250 ms after
    ''' the last.
    ''' </summary>
    Private Sub m_oCodeEngine_ElementAdded(ByVal Element As EnvDTE.CodeElement) Handles m_oCodeEngine.ElementAdded
        'seemed to be required for post VB6 to work
        m_tmrCodeEngineElementAdded.Stop()
        m_tmrCodeEngineElementAdded.Start()
    End Sub

    Private Sub m_oCodeEngine_ElementAdded_Timed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrCodeEngineElementAdded.Elapsed
        'seemed to be required for post VB6 to work
        m_tmrCodeEngineElementAdded.Stop()
        ' If a pass is still running on another thread, the timer is restarted so the work is
        ' retried instead of overlapping.
        If bExecuting_m_oCodeEngine_ElementAdded_Timed Then m_tmrCodeEngineElementAdded.Start() : Exit Sub

        bExecuting_m_oCodeEngine_ElementAdded_Timed = True
        Try
            ' A full pass with UpdateMarkers on so the new element gets its marker.
            SetupWindowForCva(, , True)
        Catch ex As Exception
        End Try
        bExecuting_m_oCodeEngine_ElementAdded_Timed = False
    End Sub

    Private Sub m_oCodeEngine_ElementChanged(ByVal Element As EnvDTE.CodeElement, ByVal Change As EnvDTE80.vsCMChangeKind) Handles m_oCodeEngine.ElementChanged
        Try
            Dim sLang As String = ""
            Try
                sLang = Element.Language
            Catch
                sLang = ""
            End Try
            ' For this GUID (the same one SetupWindowForCva tests as bVB) only the flag is set and
            ' the rebuild waits for the next buffer change; other languages rebuild the markers
            ' immediately.
            If sLang = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
                m_bRenameCodeElementHasStarted = True
            Else
                ResetHighlightSettings(_bMarkersMethod, _bMarkersType, _bMarkersNamespace, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Debounced in the same way as ElementAdded.
    ''' </summary>
    Private Sub m_oCodeEngine_ElementRemoved(ByVal Parent As Object, ByVal Element As EnvDTE.CodeElement) Handles m_oCodeEngine.ElementRemoved
        'seemed to be required for post VB6 to work
        m_tmrCodeEngineElementRemoved.Stop()
        m_tmrCodeEngineElementRemoved.Start()
    End Sub

    Private Sub m_oCodeEngine_ElementRemoved_Timed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_tmrCodeEngineElementRemoved.Elapsed
        'seemed to be required for post VB6 to work
        m_tmrCodeEngineElementRemoved.Stop()
        If bExecuting_m_oCodeEngine_ElementRemoved_Timed Then m_tmrCodeEngineElementRemoved.Start() : Exit Sub

        bExecuting_m_oCodeEngine_ElementRemoved_Timed = True
        Try
            ' Removal forces every enabled marker engine to be rebuilt, so marks of the removed
            ' element disappear along with the rest before the window is re-marked.
            ResetHighlightSettings(_bMarkersMethod, _bMarkersType, _bMarkersNamespace, True)
        Catch ex As Exception
        End Try
        bExecuting_m_oCodeEngine_ElementRemoved_Timed = False
    End Sub

    ''' <summary>
    ''' While True, WindowActivated and WindowClosing return at once; other handlers keep running.
    ''' </summary>
    Public Property Suspended() As Boolean
        Get
            Return m_bSuspended
        End Get
        Set(ByVal Value As Boolean)
            m_bSuspended = Value
        End Set
    End Property

    Private m_bSuspended As Boolean

#Region " Stuff from old Refresh Engine "
    ''' <summary>
    ''' WithEvents: DocumentRefreshed, ElementAdded, ElementChanged and ElementRemoved are handled
    ''' from the moment StartEngine assigns it.
    ''' </summary>
    Private WithEvents m_oCodeEngine As cyvator.CCodeEngine

    Private m_bTimerIsRunning As Boolean
    ''' <summary>
    ''' Passed as bNoParse by the text-buffer timer handler.
    ''' </summary>
    Private m_bNoParseValueCached As Boolean
    Private m_bNEW As Boolean

#End Region

End Class
