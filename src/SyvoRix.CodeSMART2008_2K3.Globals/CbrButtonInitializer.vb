' Assigns images to command bar buttons by placing a hidden temporary command on a hidden toolbar,
' copying that control's face to the clipboard and pasting it onto every button queued for the
' same image. Callers create buttons through the InitCommandBarButtonEx overloads or
' CSharp_InitCommandBarButton, which queue each button by image index.
' CommandbarFaceCopierEngine_Init must run before any queuing, and
' CommandbarFaceCopierEngine_Process then starts the work. Because several IDE processes share the
' clipboard, a setting holding the owning process ID acts as a lock, and a timer retries every
' half second until this process wins it. ForceFullStop cancels pending work and releases the lock
' only if this process holds it.
Imports Microsoft.VisualBasic
Imports System.Diagnostics
Imports System.Collections
Imports System
Imports System.Threading

Imports EnvDTE
Imports System.Runtime.InteropServices

Imports Microsoft.Office.Core

Imports VB = Microsoft.VisualBasic

''' <summary>
''' A Shared-only facade: one engine instance is kept in oEngine and every public member is Shared,
''' so all callers in the process feed the same queue.
''' </summary>
Public Class CbrButtonInitializer

    ''' <summary>
    ''' Does the queuing, the lock handshake and the copy and paste loops. Its state is Shared, so
    ''' constructing it again replaces the settings and IDE references for all callers but keeps any
    ''' buttons already queued.
    ''' </summary>
    Private Class CommandbarFaceCopierEngine

        ''' <summary>
        ''' Maps each image index to a Queue of buttons waiting for that image, so each face is
        ''' copied once and pasted to all of them. It is guarded by SyncLock because Enqueue and the
        ''' timer thread both touch it.
        ''' </summary>
        Private Shared TableToProcess As New Hashtable
        ''' <summary>
        ''' Status bar helper that shows whether the lock is busy or the work is done.
        ''' </summary>
        Private Shared m_Sbr As New Utility.IdeStatusBar

        ''' <summary>
        ''' Settings store used both for the retry tuning values and as the cross-process lock (keys
        ''' CL and CLActive).
        ''' </summary>
        Private Shared oAS As SolvaRen.CAppSettings
        ''' <summary>
        ''' Current process ID, written into the CL setting to claim the lock and compared against
        ''' it to detect ownership.
        ''' </summary>
        Private Shared iSessionID As Integer
        Private Shared m_dteMain As DTE
        Private Shared m_addInMain As AddIn

        ''' <summary>
        ''' Retry timer; each tick pauses it first, and it is rearmed to 500 ms only while the lock
        ''' is unavailable.
        ''' </summary>
        Private Shared m_oTimerCheckLock As System.Threading.Timer
        ''' <summary>
        ''' Milliseconds to sleep between failed CopyFace or PasteFace attempts.
        ''' </summary>
        Private Shared m_iCbbSleep As Integer
        ''' <summary>
        ''' Per-button limit on attempts.
        ''' </summary>
        Private Shared m_iCbbMaxLoop As Integer
        ''' <summary>
        ''' Limit on failed attempts summed over every button, compared with m_iLoopProtection.
        ''' </summary>
        Private Shared m_iCbbMaxAllLoops As Integer

        ''' <summary>
        ''' Counts failed attempts across all copy and paste calls. Nothing in this class resets it,
        ''' so once it reaches m_iCbbMaxAllLoops each later failure gives up after its first
        ''' attempt.
        ''' </summary>
        Private Shared m_iLoopProtection As Integer = 0


        Public Sub New(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByVal oAS_HKCU As SolvaRen.CAppSettings)
            oAS = oAS_HKCU
            m_Sbr.InitSimple(dteMain)
            m_dteMain = dteMain
            m_addInMain = addInMain
            iSessionID = System.Diagnostics.Process.GetCurrentProcess.Id

            ' The defaults are a 5 ms sleep, 400 attempts per button and 6000 attempts overall.
            ' With these defaults a button that keeps failing waits about 400 × 5 ms = 2 s before
            ' giving up.
            m_iCbbSleep = CInt(oAS.GetSetting("Settings", "CLSleep", 5))
            m_iCbbMaxLoop = CInt(oAS.GetSetting("Settings", "CLMaxLoop", 400))
            m_iCbbMaxAllLoops = CInt(oAS.GetSetting("Settings", "CLMaxAllLoops", 6000))


            ' Writing the values back makes the defaults appear in the settings store, where they
            ' can be tuned.
            oAS.SaveSetting("Settings", "CLSleep", m_iCbbSleep)
            oAS.SaveSetting("Settings", "CLMaxLoop", m_iCbbMaxLoop)
            oAS.SaveSetting("Settings", "CLMaxAllLoops", m_iCbbMaxAllLoops)

        End Sub

        ''' <summary>
        ''' Only records the button; nothing is drawn until ProcessAll leads to MainProcessing. A
        ''' button queued twice is simply pasted twice.
        ''' </summary>
        Public Sub Enqueue(ByVal o_Cbb As CommandBarButton, ByVal ImageIndex As EResImage)
            Dim oAllImagesCBBQueue As Queue
            SyncLock TableToProcess
                If TableToProcess.ContainsKey(ImageIndex) Then
                    oAllImagesCBBQueue = CType(TableToProcess(ImageIndex), Queue)
                    oAllImagesCBBQueue.Enqueue(o_Cbb)
                Else
                    oAllImagesCBBQueue = New Queue
                    oAllImagesCBBQueue.Enqueue(o_Cbb)
                    TableToProcess.Add(ImageIndex, oAllImagesCBBQueue)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Timer callback that tries to take the cross-process lock. It claims CL only when it
        ''' reads 0, then reads the value back to confirm that no other process overwrote it before
        ''' going on. While another process holds the lock, CLActive works as a heartbeat: the
        ''' holder sets it to Yes after each paste and this method resets it to ?. After 60
        ''' consecutive ticks without a heartbeat, about 30 seconds at 500 ms, the lock is cleared
        ''' as stale.
        ''' </summary>
        Private Shared Sub TimerCheckLockDelegate(ByVal state As Object)
            ' Static so the count of missed heartbeats survives between ticks.
            Static m_oTimerCounter As Long
            Try
                ' Disables the timer so ticks cannot overlap while this one runs or while
                ' MainProcessing takes long.
                m_oTimerCheckLock.Change(System.Threading.Timeout.Infinite, 500)

                If CInt(oAS.GetSetting("Settings", "CL", 0)) = 0 Then
                    oAS.SaveSetting("Settings", "CL", iSessionID)
                    ' Read-back check: if two processes wrote CL at nearly the same time, only the
                    ' one whose ID stuck goes on.
                    If CInt(oAS.GetSetting("Settings", "CL", 0)) = iSessionID Then
                        m_oTimerCounter = 0
                        MainProcessing()
                        ' Releases the lock once all queued faces are done so other IDE instances
                        ' can go on.
                        oAS.SaveSetting("Settings", "CL", 0)
                        m_Sbr.SetText("Ready")
                    Else
                        m_Sbr.SetText("Clipboard locked, CodeSMART will have to re-try setting the commandbar button images...")
                        m_oTimerCheckLock.Change(500, 500)
                    End If
                Else
                    If CStr(oAS.GetSetting("Settings", "CLActive", "?")).Equals("Yes") Then
                        m_oTimerCounter = 0
                    Else
                        m_oTimerCounter += 1
                    End If
                    oAS.SaveSetting("Settings", "CLActive", "?")
                    If m_oTimerCounter >= 60 Then
                        m_oTimerCounter = 0
                        oAS.SaveSetting("Settings", "CL", 0)
                    End If
                    m_Sbr.SetText("Clipboard locked, CodeSMART will have to re-try setting the commandbar button images...")
                    m_oTimerCheckLock.Change(500, 500)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces any earlier timer with one whose 50-second period only serves as a safety net,
        ''' then runs one attempt at once on the calling thread. If the lock is busy, that attempt
        ''' rearms the timer to 500 ms.
        ''' </summary>
        Public Sub ProcessAll()
            Dim oWaitCallBack As TimerCallback = New TimerCallback(AddressOf TimerCheckLockDelegate)
            If m_oTimerCheckLock IsNot Nothing Then
                m_oTimerCheckLock.Dispose()
            End If
            m_oTimerCheckLock = New System.Threading.Timer(oWaitCallBack, Nothing, 50000, 50000)
            TimerCheckLockDelegate(Nothing)
        End Sub

        ''' <summary>
        ''' Copies the source control's face to the clipboard and retries after each exception,
        ''' since the clipboard may be busy. Returns True once the copy succeeds, and False for a
        ''' Nothing source or when the per-button or overall attempt limit is reached.
        ''' </summary>
        Private Shared Function CopyFaceToClp(ByVal CbbSource As CommandBarButton) As Boolean
            Dim bCounterOK As Boolean = True
            Dim iCbbLoopCounter As Integer = 0
            If CbbSource Is Nothing Then
                Return False
            End If

            While bCounterOK
                Try
                    CbbSource.CopyFace()
                    Exit While
                Catch
                    iCbbLoopCounter += 1
                    m_iLoopProtection += 1
                    If iCbbLoopCounter >= m_iCbbMaxLoop Or m_iLoopProtection >= m_iCbbMaxAllLoops Then
                        bCounterOK = False
                    Else
                        System.Threading.Thread.Sleep(m_iCbbSleep)
                    End If
                End Try
            End While
            Return bCounterOK
        End Function

        ''' <summary>
        ''' Pastes the face already on the clipboard onto the destination button, with the same
        ''' retry limits as CopyFaceToClp. After giving up it sets FaceId 59 and returns False.
        ''' </summary>
        Private Shared Function PasteFaceFromClp(ByVal CbbDest As CommandBarButton, ByVal CbbSource As CommandBarButton) As Boolean
            Dim bCounterOK As Boolean = True
            Dim iCbbLoopCounter As Integer = 0

            If CbbDest Is Nothing Then
                Return False
            End If

            Try
                While bCounterOK
                    Try
                        CbbDest.PasteFace()
                        Exit While
                    Catch
                        iCbbLoopCounter += 1
                        m_iLoopProtection += 1
                        If iCbbLoopCounter >= m_iCbbMaxLoop Or m_iLoopProtection >= m_iCbbMaxAllLoops Then
                            CbbDest.FaceId = 59 'Red Question Mark
                            bCounterOK = False
                        Else
                            System.Threading.Thread.Sleep(m_iCbbSleep)
                        End If
                    End Try
                End While

                ' Heartbeat that tells waiting processes this lock holder is still making
                ' progress.
                oAS.SaveSetting("Settings", "CLActive", "Yes")

            Catch
                'not too serious components, that will just mean a red question mark will appear on the button
                '(for ExtendedFind1 & 2 button; FormMain results, Error List,...)
            End Try
            Return bCounterOK
        End Function


        ''' <summary>
        ''' Runs while the lock is held. It builds the hidden toolbar and then, for each image
        ''' index, creates a temporary command carrying that image, puts a control for it on the
        ''' toolbar, copies its face, pastes it to every queued button and deletes the command. At
        ''' the end the timer is disposed, since the work is done.
        ''' </summary>
        Private Shared Sub MainProcessing()
            CreateFakeToolbar(m_dteMain, m_addInMain)

            Dim oTableSnapshot As Hashtable
            ' Taking a snapshot and clearing the table sends buttons queued during processing into
            ' a fresh table for the next ProcessAll, so they are not lost and the loop's
            ' collection does not change under it.
            SyncLock TableToProcess
                oTableSnapshot = CType(TableToProcess.Clone(), Hashtable)
                TableToProcess.Clear()
            End SyncLock

            For Each thisKey As Object In CType(oTableSnapshot.Keys, IEnumerable)

                Dim ImageIndex As EResImage = CType(thisKey, EResImage)
                Dim qKeyResults As Queue = CType(oTableSnapshot(thisKey), Queue)

                'Copy The Face of an ExtWizNewCmd.TMP### Command
                Dim oCmd As Command = AddTemporaryCommand(ImageIndex)
                If Not oCmd Is Nothing Then
                    Try
                        Dim CbbSource As CommandBarButton = Nothing
                        Dim CbbDest As CommandBarButton
                        Dim bCounterOK As Boolean

                        Try
                            ' The control on the hidden toolbar shows the command's bitmap, which
                            ' is what CopyFace copies. If AddControl fails, CbbSource stays
                            ' Nothing and CopyFaceToClp returns False.
                            CbbSource = CType(oCmd.AddControl(GlobalTypes.oFakeToolbar, 1), CommandBarButton)
                        Catch
                        End Try

                        bCounterOK = CopyFaceToClp(CbbSource)

                        'PASTE THE FACE TO ALL REGISTERED BUTTONS
                        While qKeyResults.Count > 0
                            CbbDest = Nothing
                            Try
                                CbbDest = CType(qKeyResults.Dequeue, CommandBarButton)
                            Catch
                            End Try
                            ' When the copy failed, every button in this queue gets FaceId 59
                            ' without any paste attempt.
                            If bCounterOK = False Then
                                CbbDest.FaceId = 59
                            Else
                                PasteFaceFromClp(CbbDest, CbbSource)
                            End If
                        End While

                        Try
                            ' The temporary command exists only to supply a face, so it is removed
                            ' once its buttons are painted.
                            oCmd.Delete()
                        Catch
                        End Try

                    Catch
                    End Try

                End If
            Next

            m_oTimerCheckLock.Dispose()
            m_oTimerCheckLock = Nothing
            oTableSnapshot.Clear()
            DestroyFakeToolbar()
        End Sub

        ''' <summary>
        ''' Disposes the timer, sets CL back to 0 only when this process owns it so another IDE's
        ''' lock is left alone, drops all queued buttons and removes the hidden toolbar.
        ''' </summary>
        Public Shared Sub ForceFullStop()
            If m_oTimerCheckLock IsNot Nothing Then
                m_oTimerCheckLock.Dispose()
                m_oTimerCheckLock = Nothing
            End If

            If CInt(oAS.GetSetting("Settings", "CL", 0)) = iSessionID Then
                oAS.SaveSetting("Settings", "CL", 0)
            End If
            TableToProcess.Clear()
            DestroyFakeToolbar()
        End Sub

        ''' <summary>
        ''' Creates a hidden add-in command named TMP plus the image index, so that its control
        ''' shows bitmap ImageIndex. Str puts a leading space before a positive number, which Trim
        ''' removes, so index 12 gives TMP12. A leftover command with the full name is deleted first
        ''' so that the add does not collide with it. Returns Nothing if creation fails.
        ''' </summary>
        Private Shared Function AddTemporaryCommand(ByVal ImageIndex As EResImage) As Command
            Dim cmdX As Command
            'IS THIS COMMAND ALREADY EXISTING?
            cmdX = NamedCommandByName(m_dteMain, m_addInMain.ProgID & ".TMP" & Trim(Str(ImageIndex)))
            Try
                If Not (cmdX Is Nothing) Then
                    Try
                        cmdX.Delete()
                    Catch
                    End Try
                    cmdX = Nothing
                End If

                ' vsCommandStatusInvisible keeps the temporary command hidden from the user.
                cmdX = m_dteMain.Commands.AddNamedCommand(m_addInMain, "TMP" & Trim(Str(ImageIndex)), "", "", False, ImageIndex, Nothing, vsCommandStatus.vsCommandStatusInvisible)
            Catch
                cmdX = Nothing
            End Try
            Return cmdX
        End Function
    End Class


    ''' <summary>
    ''' Set by CommandbarFaceCopierEngine_Init; CommandbarFaceCopierEngine_Process and
    ''' SetCommandBarButtonImage need it set first.
    ''' </summary>
    Private Shared oEngine As CommandbarFaceCopierEngine

    Public Shared Sub CommandbarFaceCopierEngine_Init(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByVal oAS_HKCU As SolvaRen.CAppSettings)
        oEngine = New CommandbarFaceCopierEngine(dteMain, addInMain, oAS_HKCU)
    End Sub

    Public Shared Sub CommandbarFaceCopierEngine_Process()
        ' Starts painting every queued button, so call it after the buttons have been created.
        oEngine.ProcessAll()
    End Sub

    Public Shared Sub CommandbarFaceCopierEngine_ForceFullStop()
        CommandbarFaceCopierEngine.ForceFullStop()
    End Sub

    ''' <summary>
    ''' Picks a tab image for a tool window from a fixed mapping of image indexes. Any index not
    ''' listed, eciNone included, gets the task list image.
    ''' </summary>
    Public Shared Sub SetWindowTabPicture(ByVal wndX As Window, ByVal ImageIndex As EResImage)
        Dim oTabImages As New AxCsTinyToolsNet2K3.CTabImages
        Select Case ImageIndex
            Case EResImage.eciFindBookmarks
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpOutliningExpand))
            Case EResImage.eciCodeExplorer
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpClassView))
            Case EResImage.eciCodeFlow
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpObjectBrowser))
            Case EResImage.eciCodeLibraryManager
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpDocumentOutline))
            Case EResImage.eciDesignerExplorer
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpPending))
            Case EResImage.eciFindTypeRefs
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpReferences))
            Case EResImage.eciExtendedFind1
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpFind))
            Case EResImage.eciExtendedFind2
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpXmlTools))
            Case EResImage.eciPreviewXML
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpPreview))
            Case EResImage.eciReviewStrings
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpToolbox))

            Case EResImage.eciSpellingChecker
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpBlueInfoBubble))
            Case EResImage.eciCodeCommentingConformity
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpYellowSmileys))
            Case EResImage.eciXMLAnalyzer
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpSourceIcon))
            Case EResImage.eciCodeAnalyzer
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpXmlToSql))
            Case EResImage.eciDesignerAnalyzer
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpFilteredDgsMgr))

            Case Else 'SyvoRix
                wndX.SetTabPicture(oTabImages.GetTabImage(AxCsTinyToolsNet2K3.ETabPicture.etpTaskList))
        End Select
        oTabImages = Nothing
    End Sub

    ''' <summary>
    ''' Queues the button for the face copier, so the image appears only after
    ''' CommandbarFaceCopierEngine_Process runs. eciNone is ignored.
    ''' </summary>
    Public Shared Sub SetCommandBarButtonImage(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByRef MainObject As CommandBarButton, ByVal ImageIndex As EResImage)
        If ImageIndex <> EResImage.eciNone Then
            oEngine.Enqueue(MainObject, ImageIndex)
        End If
    End Sub

    ''' <summary>
    ''' Returns the command's shortcut text. For an existing command it reads the first binding, and
    ''' a Global binding has its scope removed, so Global::Ctrl+Alt+K becomes Ctrl+Alt+K. A new
    ''' command gets DefaultShortcutText bound in the Global scope. An empty string comes back when
    ''' there is no binding or the binding fails.
    ''' </summary>
    Public Shared Function AddCustomCommand(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByVal CommandName As String, _
            ByVal Text As String, ByVal TooltipText As String, ByVal PictureIndex As Integer, _
            ByVal DefaultShortcutText As String) As String
        Dim oCmd As Command = Nothing
        Dim aBindings As Array
        Dim sCurrentShortcut As String = ""

        Try
            ' The lookup uses the full name under a fixed Connect prefix, while AddNamedCommand
            ' below takes only the short name and prefixes it with the add-in's ProgID.
            oCmd = NamedCommandByName(dteMain, "AxtCs2008_2K3.Connect." & CommandName)
        Catch ex As Exception
            oCmd = Nothing
        End Try
        If oCmd Is Nothing Then

            Try
                oCmd = dteMain.Commands.AddNamedCommand(addInMain, CommandName, Text, TooltipText, False, PictureIndex, Nothing, vsCommandStatus.vsCommandStatusSupported + vsCommandStatus.vsCommandStatusEnabled)
            Catch ex As Exception
                oCmd = Nothing
            End Try

            If Not oCmd Is Nothing AndAlso _
                    DefaultShortcutText IsNot Nothing AndAlso _
                    DefaultShortcutText.Length > 0 Then
                Try
                    oCmd.Bindings = "Global::" & DefaultShortcutText
                    sCurrentShortcut = DefaultShortcutText
                Catch ex As Exception
                    sCurrentShortcut = ""
                End Try
            End If
        Else
            ' Each binding is a string of the form Scope::Keys, and only the first entry is read.
            aBindings = CType(oCmd.Bindings, Array)
            Try
                sCurrentShortcut = CStr(aBindings.GetValue(0))
            Catch ex As Exception
                sCurrentShortcut = ""
            End Try
            If sCurrentShortcut.Length > 0 AndAlso sCurrentShortcut.LastIndexOf("Global::") > -1 Then
                sCurrentShortcut = sCurrentShortcut.Substring(sCurrentShortcut.LastIndexOf("::") + 2)
            End If
        End If
        Return sCurrentShortcut
    End Function


    ''' <summary>
    ''' Replaces any leftover hidden toolbar of the same name with a fresh one. Item throws when the
    ''' name is absent, which leaves oFakeToolbar Nothing. The new toolbar is hidden and locked
    ''' against customizing or being shown, so users never see the temporary controls.
    ''' </summary>
    Private Shared Sub CreateFakeToolbar(ByVal dteMain As DTE, ByVal addInMain As AddIn)
        Try
            GlobalTypes.oFakeToolbar = CType(dteMain.CommandBars, CommandBars).Item("Fake - by CodeSMART")
            DestroyFakeToolbar()
        Catch ex As Exception
            GlobalTypes.oFakeToolbar = Nothing
        End Try
        Try
            GlobalTypes.oFakeToolbar = CType(dteMain.CommandBars, CommandBars).Add("Fake - by CodeSMART", MsoBarPosition.msoBarTop)
            GlobalTypes.oFakeToolbar.Visible = False
            GlobalTypes.oFakeToolbar.Protection = MsoBarProtection.msoBarNoCustomize Or MsoBarProtection.msoBarNoChangeVisible
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub DestroyFakeToolbar()
        Dim I As Integer
        Try
            If Not (GlobalTypes.oFakeToolbar Is Nothing) Then
                ' Controls(1) is deleted Count times because the collection shrinks and renumbers
                ' after each delete.
                For I = 1 To GlobalTypes.oFakeToolbar.Controls.Count
                    GlobalTypes.oFakeToolbar.Controls(1).Delete()
                Next I
                GlobalTypes.oFakeToolbar.Delete()
                GlobalTypes.oFakeToolbar = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Adds a button to the given control collection and queues its image when ImageIndex is above
    ''' zero. If the add fails, it reports the exception and returns Nothing.
    ''' </summary>
    Public Shared Function CSharp_InitCommandBarButton(ByVal dteMain As DTE, ByVal addInMain As AddIn, _
                                          ByVal ParentObjectControls As CommandBarControls, _
                                          ByVal sCaption As String, _
                                          ByVal sTTText As String, _
                                          ByVal ImageIndex As EResImage, _
                                          ByVal CbbStyle As MsoButtonStyle, _
                                          ByVal BeginGroup As Boolean) As CommandBarButton
        Dim oCBB As CommandBarButton = Nothing
        Try
            oCBB = CType(ParentObjectControls.Add(MsoControlType.msoControlButton), CommandBarButton)
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObjectControls.Parent.Name, ex)
        End Try

        If Not oCBB Is Nothing Then
            With oCBB
                .Caption = sCaption
                .TooltipText = sTTText
                .Style = CbbStyle
                .BeginGroup = BeginGroup

                If CInt(ImageIndex) > 0 Then
                    SetCommandBarButtonImage(dteMain, addInMain, oCBB, ImageIndex)
                End If
            End With
        End If
        Return oCBB
    End Function

    ''' <summary>
    ''' Adds a button to a command bar, at position AddBefore when that is positive. It sets the
    ''' button's text, style, tag and optional shortcut text, queues its image and returns its event
    ''' source through EventObject. If the add throws, MainObject is left as the caller passed it.
    ''' </summary>
    Public Shared Sub InitCommandBarButtonEx(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByVal ParentObject As Microsoft.VisualStudio.CommandBars.CommandBar, ByRef MainObject As CommandBarButton, ByRef EventObject As CommandBarEvents, _
    ByVal sCaption As String, ByVal sTTText As String, _
    Optional ByVal ImageIndex As EResImage = EResImage.eciNone, _
    Optional ByVal CbbStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption, _
    Optional ByVal BeginGroup As Boolean = False, _
    Optional ByVal ShortcutString As String = "", _
    Optional ByVal AddBefore As Integer = 0, _
    Optional ByVal Tag As String = "")
        Try
            If AddBefore > 0 Then
                MainObject = CType(ParentObject.Controls.Add(MsoControlType.msoControlButton, , , AddBefore), CommandBarButton)
            Else
                MainObject = CType(ParentObject.Controls.Add(MsoControlType.msoControlButton), CommandBarButton)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObject.Name, ex)
        End Try

        If Not MainObject Is Nothing Then
            With MainObject
                .Caption = sCaption
                .TooltipText = sTTText
                If ShortcutString.Length > 0 Then
                    Try
                        .ShortcutText = ShortcutString
                    Catch
                    End Try
                End If
                .Style = CbbStyle
                .BeginGroup = BeginGroup
                .Tag = Tag

                If CInt(ImageIndex) > 0 Then
                    SetCommandBarButtonImage(dteMain, addInMain, MainObject, ImageIndex)
                End If
            End With
            ' Returned through EventObject so the caller can handle the button's Click event.
            EventObject = CType(dteMain.Events.CommandBarEvents(MainObject), CommandBarEvents)
        End If
    End Sub
    ''' <summary>
    ''' Same as the CommandBar overload but for a popup menu; the error message names the popup's
    ''' caption.
    ''' </summary>
    Public Shared Sub InitCommandBarButtonEx(ByVal dteMain As DTE, ByVal addInMain As AddIn, ByVal ParentObject As Microsoft.VisualStudio.CommandBars.CommandBarPopup, ByRef MainObject As CommandBarButton, ByRef EventObject As CommandBarEvents, _
    ByVal sCaption As String, ByVal sTTText As String, _
    Optional ByVal ImageIndex As EResImage = EResImage.eciNone, _
    Optional ByVal CbbStyle As MsoButtonStyle = MsoButtonStyle.msoButtonIconAndCaption, _
    Optional ByVal BeginGroup As Boolean = False, _
    Optional ByVal ShortcutString As String = "", _
    Optional ByVal AddBefore As Integer = 0, _
    Optional ByVal Tag As String = "")
        Try
            If AddBefore > 0 Then
                MainObject = CType(ParentObject.Controls.Add(MsoControlType.msoControlButton, , , AddBefore), CommandBarButton)
            Else
                MainObject = CType(ParentObject.Controls.Add(MsoControlType.msoControlButton), CommandBarButton)
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObject.Caption, ex)
        End Try

        If Not MainObject Is Nothing Then
            With MainObject
                .Caption = sCaption
                .TooltipText = sTTText
                If ShortcutString.Length > 0 Then
                    Try
                        .ShortcutText = ShortcutString
                    Catch
                    End Try
                End If
                .Style = CbbStyle
                .BeginGroup = BeginGroup
                .Tag = Tag

                If CInt(ImageIndex) > 0 Then
                    SetCommandBarButtonImage(dteMain, addInMain, MainObject, ImageIndex)
                End If
            End With
            EventObject = CType(dteMain.Events.CommandBarEvents(MainObject), CommandBarEvents)
        End If
    End Sub

    ''' <summary>
    ''' Looks up a command by its full name in a cache built on the first call from all DTE
    ''' commands. For a duplicate name the first command seen wins, and the cache is not rebuilt
    ''' afterwards. Returns Nothing when the name is absent.
    ''' </summary>
    Private Shared Function NamedCommandByName(ByVal dteMain As DTE, ByVal sCmdName As String) As Command
        Dim cmdX As Command
        'Cache all commands by name to speed up any later call
        Static hshCommands As Hashtable
        If hshCommands Is Nothing Then
            hshCommands = New Hashtable
            For Each cmdX In dteMain.Commands
                If Not hshCommands.ContainsKey(cmdX.Name) Then
                    Try
                        hshCommands.Add(cmdX.Name, cmdX)
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
        Try
            cmdX = CType(hshCommands(sCmdName), Command)
        Catch ex As Exception
        End Try
        Return cmdX
    End Function

End Class
