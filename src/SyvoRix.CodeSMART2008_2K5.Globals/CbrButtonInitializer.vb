' Builds and decorates the add-in's command bar buttons. It adds buttons to toolbars and popups,
' registers named commands with their keyboard bindings, and sets button and tool window tab
' images from embedded resource pictures and masks. A nested engine can instead give queued
' buttons their faces through the clipboard: it groups buttons by image index, registers a hidden
' temporary command per index, places it on a hidden toolbar, copies that face once and pastes it
' onto each queued button. Because the clipboard is shared between Visual Studio processes, the
' engine first takes a lock kept in the settings store under "CL", retrying every 500 ms and
' breaking a lock whose holder has written no "CLActive" heartbeat for 60 checks. The constructor
' must run before ProcessAll, since the lock check reads the settings object it stores. Buttons
' must be enqueued before the lock is won, because MainProcessing clears the table when it
' finishes.
Option Strict On
Option Explicit On 

Imports VsCommandBars = Microsoft.VisualStudio.CommandBars
Imports EvCommandBar = EnvDTE.CommandBarEvents
Imports SyvoRix.CodeSMART2008_2K5.Utility

Public Partial Class CbrButtonInitializer

  'On a per SESSION basis
  'for every BUTTON QUEUE
  Private Shared oEngine As CommandbarFaceCopierEngine

  ''' <summary>
  ''' Gives buttons their images by copying the face of a temporary button to the clipboard and
  ''' pasting it onto each waiting button, one image index at a time. The work runs only while this
  ''' process holds the cross-process lock kept in the settings store. Copy and paste calls are
  ''' retried on exception, with a short sleep between tries.
  ''' </summary>
  Private Class CommandbarFaceCopierEngine
    'The current session
    Private Shared oAS As CyvaTor.CAppSettings
    ''' <summary>
    ''' Current process id, written to the "CL" setting as the lock owner's token; 0 in that setting
    ''' means no session holds the lock.
    ''' </summary>
    Private Shared iSessionID As Int32
    Private Shared m_dteMain As EnvDTE.DTE
    Private Shared m_addInMain As EnvDTE.AddIn
    ''' <summary>
    ''' Drives lock retries: ProcessAll creates it, each callback first stops it, a failed attempt
    ''' re-arms it for 500 ms, and MainProcessing disposes it when done.
    ''' </summary>
    Private Shared m_oTimerCheckLock As System.Threading.Timer
    ''' <summary>
    ''' Maps each EResImage to a Queue of buttons waiting for that image, so a single copy of a face
    ''' serves every button that shares it.
    ''' </summary>
    Private Shared TableToProcess As Hashtable = New Hashtable()

    ''' <summary>
    ''' Status bar wrapper that tells the user when the clipboard lock forces a retry and when
    ''' processing has finished.
    ''' </summary>
    Private Shared m_Sbr As New IdeStatusBar
    ''' <summary>
    ''' Milliseconds slept between failed copy or paste attempts; setting CLSleep, default 5.
    ''' </summary>
    Private Shared m_iCbbSleep As Int32
    ''' <summary>
    ''' Most attempts a single copy or paste call makes before giving up; setting CLMaxLoop, default
    ''' 400. With the defaults a call sleeps at most 399 times 5 ms, about 2 seconds.
    ''' </summary>
    Private Shared m_iCbbMaxLoop As Int32
    ''' <summary>
    ''' Failed attempts summed over every copy and paste call, checked against m_iCbbMaxAllLoops so
    ''' that many failing buttons cannot add up to an unbounded wait.
    ''' </summary>
    Private Shared m_iLoopProtection As Int32 = 0
    ''' <summary>
    ''' Cap for m_iLoopProtection; setting CLMaxAllLoops, default 6000. While the shared total is at
    ''' or above it, a single failure ends a call's retries.
    ''' </summary>
    Private Shared m_iCbbMaxAllLoops As Int32

    ''' <summary>
    ''' Stores the IDE objects and the settings store in Shared fields, so constructing a second
    ''' engine overwrites them for every instance.
    ''' </summary>
    Public Sub New(ByVal dteMain As EnvDTE.DTE, _
                   ByVal addInMain As EnvDTE.AddIn, _
                   ByVal oAS_HKCU As CyvaTor.CAppSettings)

      oAS = oAS_HKCU

      m_Sbr.InitSimple(dteMain)
      m_dteMain = dteMain
      m_addInMain = addInMain
      iSessionID = System.Diagnostics.Process.GetCurrentProcess().Id

      ' Each tuning value falls back to its default when the setting is absent, then is written
      ' back so it exists in the store after the first run and can be tuned there.
      m_iCbbSleep = CInt(oAS.GetSetting("Settings", "CLSleep", 5))
      m_iCbbMaxLoop = CInt(oAS.GetSetting("Settings", "CLMaxLoop", 400))
      m_iCbbMaxAllLoops = CInt(oAS.GetSetting("Settings", "CLMaxAllLoops", 6000))

      oAS.SaveSetting("Settings", "CLSleep", CObj(m_iCbbSleep))
      oAS.SaveSetting("Settings", "CLMaxLoop", CObj(m_iCbbMaxLoop))
      oAS.SaveSetting("Settings", "CLMaxAllLoops", CObj(m_iCbbMaxAllLoops))

    End Sub

    'Table of all the buttons to process
    Public Sub Enqueue(ByVal o_Cbb As VsCommandBars.CommandBarButton, ByVal ImageIndex As EResImage)
      ' The first button for an index creates its queue and later ones join it; a button enqueued
      ' twice is pasted twice.
      If TableToProcess.ContainsKey(ImageIndex) Then
        Dim oQ As Queue = CType(TableToProcess(ImageIndex), Queue)
        oQ.Enqueue(o_Cbb)
      Else
        Dim oQ As New Queue()
        oQ.Enqueue(o_Cbb)
        TableToProcess.Add(ImageIndex, oQ)
      End If
    End Sub

    Public Sub ProcessAll()

      Dim oTCB As New System.Threading.TimerCallback(AddressOf Me.TimerCheckLockDelegate)
      ' Created before the first attempt because TimerCheckLockDelegate calls Change on it at
      ' once; without it that attempt would throw and be swallowed.
      m_oTimerCheckLock = New System.Threading.Timer(oTCB, Nothing, 50000, 50000)

      ' The first lock attempt runs synchronously, so when no other session holds the lock, all
      ' faces are set before ProcessAll returns.
      TimerCheckLockDelegate(Nothing)

    End Sub

    ''' <summary>
    ''' Timer callback and first attempt. Takes the "CL" lock when it is free and runs
    ''' MainProcessing; otherwise it reschedules itself in 500 ms while watching the holder's
    ''' "CLActive" heartbeat. Any exception is swallowed, and because the timer was stopped first,
    ''' no further attempt is then scheduled.
    ''' </summary>
    Private Shared Sub TimerCheckLockDelegate(ByVal state As Object)

      Try
        'And prevent it from running again (reentrancy protection)
        m_oTimerCheckLock.Change(System.Threading.Timeout.Infinite, 500)

        ' Lock protocol: 0 means free. This session writes its process id, reads it back, and
        ' proceeds only if the value is still its own. If another session wrote after it, the read
        ' returns that session's id and this one backs off.
        If CInt(oAS.GetSetting("Settings", "CL", 0)) = 0 Then
          oAS.SaveSetting("Settings", "CL", CObj(iSessionID))
          If CInt(oAS.GetSetting("Settings", "CL", 0)) = iSessionID Then
            MainProcessing()    'Start processing...
            ' Released only after MainProcessing, which has already disposed the timer, so this
            ' session makes no further attempts.
            oAS.SaveSetting("Settings", "CL", 0)    'Release the "Lock"
            m_Sbr.SetText("Ready")
          Else
            ' Another session's id replaced ours between the write and the read-back; try again in
            ' 500 ms.
            m_Sbr.SetText("Clipboard locked, CodeSMART will have to re-try setting the commandbar button images...")
            m_oTimerCheckLock.Change(500, 500)
          End If
        Else
          ' The holder writes "Yes" to CLActive after each paste, and this check resets it to "?",
          ' so each tick learns whether any paste happened since the previous tick.
          If CStr(oAS.GetSetting("Settings", "CLActive", "?")).Equals("Yes") Then
            iNotActive = 0
          Else
            iNotActive += 1
          End If
          oAS.SaveSetting("Settings", "CLActive", "?")
          ' Example: a holder that pastes nothing for 60 ticks in a row, about 30 seconds, has its
          ' lock reset to 0 here.
          If iNotActive >= 60 Then    '30 seconds blocked (60*500ms check time)
            oAS.SaveSetting("Settings", "CL", 0)
            iNotActive = 0
          End If
          m_Sbr.SetText("Clipboard locked, CodeSMART will have to re-try setting the commandbar button images...")
          ' Retry in 500 ms whether or not a stale lock was just cleared; if it was, the next tick
          ' finds it free and can take it.
          m_oTimerCheckLock.Change(500, 500)
        End If
      Catch
      End Try

    End Sub
    ''' <summary>
    ''' Count of consecutive lock checks that found no "CLActive" heartbeat; reset by a heartbeat or
    ''' when a stale lock is broken.
    ''' </summary>
    Private Shared iNotActive As Long

    ''' <summary>
    ''' Runs with the lock held. For each image index it registers a temporary command carrying that
    ''' image, adds it to the hidden toolbar, copies its face once, pastes it onto every queued
    ''' button, then deletes the command. When the copy fails, the queued buttons get FaceId 59
    ''' instead. Finally it disposes the timer, clears all queues and removes the hidden toolbar.
    ''' </summary>
    Private Shared Sub MainProcessing()
      Dim oRes As EResImage
      Dim oCbb As VsCommandBars.CommandBarButton
      Dim oCommand As EnvDTE.Command
      Dim oQ As Queue
      Dim oiK As Object

      Dim bCopyResult As Boolean
      ' The hidden toolbar must exist before the loop. If it could not be made, AddControl throws,
      ' oCbb stays Nothing, CopyFaceToClp returns False and every queued button gets the fallback
      ' face.
      CreateFakeToolbar(m_dteMain, m_addInMain)

      For Each oiK In TableToProcess.Keys
        oRes = CType(oiK, EResImage)
        oQ = CType(TableToProcess(oiK), Queue)
        oCommand = Nothing
        oCommand = AddTemporaryCommand(oRes)
        ' When the temporary command cannot be registered, this index is skipped and its buttons
        ' keep their current face; the table is still cleared at the end.
        If oCommand IsNot Nothing Then
          Try
            'Here add the button, read it and use it for the copy face
            'To a temporary button - then delete the command and the button
            oCbb = Nothing

            Try
              ' Placed at position 1 on the hidden toolbar; a failure leaves oCbb Nothing, which
              ' CopyFaceToClp reports as a failed copy.
              oCbb = CType(oCommand.AddControl(oFakeToolbar, 1), VsCommandBars.CommandBarButton)
            Catch
            End Try

            ' One copy per image index. The clipboard must then hold this face for every paste in
            ' the loop below, which is why the whole pass runs under the cross-process lock.
            bCopyResult = CopyFaceToClp(oCbb)

            Dim CbbToBePasted As VsCommandBars.CommandBarButton
            ' Each queued button is removed as it is handled. The paste result is not checked,
            ' because PasteFaceFromClp sets the fallback face itself when it gives up.
            While oQ.Count > 0
              CbbToBePasted = Nothing
              Try
                CbbToBePasted = CType(oQ.Dequeue(), VsCommandBars.CommandBarButton)
              Catch
              End Try
              If Not bCopyResult Then
                CbbToBePasted.FaceId = 59 'Set question-mark (i.e. unknown image)
              Else
                PasteFaceFromClp(CbbToBePasted, oCbb)
              End If
            End While

            Try
              ' The temporary command is deleted per index; DestroyFakeToolbar later removes
              ' whatever controls remain on the hidden toolbar.
              oCommand.Delete()
            Catch
            End Try

          Catch
          End Try
        End If
      Next

      ' Disposing here ends all later attempts by this session; TimerCheckLockDelegate then
      ' releases the lock.
      m_oTimerCheckLock.Dispose()
      m_oTimerCheckLock = Nothing

      ' Cleared only after every index is processed, because the For Each enumerates the table's
      ' keys and clearing during it would break the enumeration.
      TableToProcess.Clear()
      DestroyFakeToolbar()

    End Sub

    ''' <summary>
    ''' Stops the engine from outside. It disposes the timer and frees the "CL" lock only when this
    ''' process owns it, so another session's lock is left alone. It then drops every queued button
    ''' and removes the hidden toolbar. The Nothing check lets it run when the timer was never
    ''' created or is already disposed.
    ''' </summary>
    Public Shared Sub ForceFullStop()

      If m_oTimerCheckLock IsNot Nothing Then
        m_oTimerCheckLock.Dispose()
        m_oTimerCheckLock = Nothing
      End If
      Try
        If CInt(oAS.GetSetting("Settings", "CL", 0)) = iSessionID Then
          oAS.SaveSetting("Settings", "CL", 0)
        End If
      Catch
      End Try

      TableToProcess.Clear()
      DestroyFakeToolbar()

    End Sub

    ''' <summary>
    ''' Copies the source button's face to the clipboard, retrying on exception with m_iCbbSleep ms
    ''' between tries. It stops on success, at the per-call limit m_iCbbMaxLoop, or at the shared
    ''' limit m_iCbbMaxAllLoops. Returns False for a Nothing button or when a limit is reached, and
    ''' True once CopyFace succeeds.
    ''' </summary>
    Private Shared Function CopyFaceToClp(ByVal CbbSource As VsCommandBars.CommandBarButton) As Boolean

      Dim bRes As Boolean = True

      Dim interations As Int32 = 0
      If CbbSource Is Nothing Then
        bRes = False
      Else
        ' bRes doubles as the loop condition: reaching a limit sets it False and ends the loop,
        ' while a success leaves it True and leaves through Exit While.
        While bRes
          Try
            CbbSource.CopyFace()
            Exit While
          Catch
            interations += 1
            m_iLoopProtection += 1
            ' Example with defaults: the 400th failure of this call stops it, or an earlier
            ' failure does if the shared total reaches 6000 first.
            If interations >= m_iCbbMaxLoop Or m_iLoopProtection >= m_iCbbMaxAllLoops Then
              bRes = False
            Else
              System.Threading.Thread.Sleep(m_iCbbSleep)
            End If
          End Try
        End While
      End If

      Return bRes

    End Function

    ''' <summary>
    ''' Pastes the clipboard face onto CbbDest with the same retries and limits as CopyFaceToClp;
    ''' when it gives up, it sets FaceId 59 on the button. After the loop, whether or not the paste
    ''' succeeded, it writes the "CLActive" heartbeat that waiting sessions check, so a long pass
    ''' keeps its lock from being broken.
    ''' </summary>
    Private Shared Function PasteFaceFromClp(ByVal CbbDest As VsCommandBars.CommandBarButton, _
                                             ByVal CbbSource As VsCommandBars.CommandBarButton) As Boolean

      Dim bRes As Boolean = True
      Dim interations As Int32 = 0

      ' A Nothing button returns False without touching the clipboard or writing the heartbeat.
      If CbbDest Is Nothing Then
        bRes = False
      Else

        Try
          While bRes
            Try
              CbbDest.PasteFace()
              Exit While
            Catch
              interations += 1
              m_iLoopProtection += 1
              ' Example with defaults: a button whose PasteFace keeps throwing is tried 400 times
              ' over about 2 seconds, then shown with FaceId 59.
              If interations >= m_iCbbMaxLoop Or m_iLoopProtection >= m_iCbbMaxAllLoops Then
                CbbDest.FaceId = 59
                bRes = False
              Else
                System.Threading.Thread.Sleep(m_iCbbSleep)
              End If
            End Try
          End While
          'Signal it at the end of each copy/paste...
          oAS.SaveSetting("Settings", "CLActive", "Yes")
        Catch
        End Try

      End If

      Return bRes

    End Function

    ''' <summary>
    ''' Registers a command named TMP plus the image index, using the index as its bitmap id.
    ''' MSOButton False makes that id refer to the add-in's own bitmaps rather than a built-in
    ''' Office face. Example: index 12 gives TMP12, found under the add-in ProgID followed by
    ''' .TMP12; Trim drops the leading space Str adds to positive numbers. A command with that name
    ''' is deleted first. Returns Nothing when the deletion or the registration throws.
    ''' </summary>
    Private Shared Function AddTemporaryCommand(ByVal ImageIndex As EResImage) As EnvDTE.Command
      Dim oCmdI As EnvDTE.Command = CbrButtonInitializer.NamedCommandByName(m_dteMain, (m_addInMain.ProgID & ".TMP" & Trim(Str(ImageIndex))))

      Try
        If oCmdI IsNot Nothing Then
          oCmdI.Delete()
          oCmdI = Nothing
        End If

        oCmdI = m_dteMain.Commands.AddNamedCommand(m_addInMain, "TMP" & Trim(Str(ImageIndex)), "", "", False, CInt(ImageIndex), _
                                                   Nothing, EnvDTE.vsCommandStatus.vsCommandStatusInvisible)
      Catch ex As Exception
        oCmdI = Nothing
      End Try

      Return oCmdI
    End Function

  End Class

  Public Shared Sub CommandbarFaceCopierEngine_Init(ByVal dteMain As EnvDTE.DTE, _
                                                    ByVal addInMain As EnvDTE.AddIn, _
                                                    ByVal oAS_HKCU As CyvaTor.CAppSettings)
  End Sub
  Public Shared Sub CommandbarFaceCopierEngine_Process()
  End Sub
  Public Shared Sub CommandbarFaceCopierEngine_ForceFullStop()
  End Sub
  ''' <summary>
  ''' Win32 OutputDebugStringA, the ANSI form, which sends a string to an attached debugger's
  ''' output.
  ''' </summary>
  Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

  ''' <summary>
  ''' Sets a tool window's tab icon for the image indexes that have a matching tab picture; any
  ''' other index leaves the tab unchanged.
  ''' </summary>
  Public Shared Sub SetWindowTabPicture(ByVal wndX As EnvDTE.Window, ByVal ImageIndex As EResImage)
    Dim oTabImgs As New AxCsTinyToolsNet2K5.CTabImages
    Select Case ImageIndex
      Case EResImage.eciFindBookmarks
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eBookmarks))
      Case EResImage.eciCodeExplorer
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eCodeExplorer))
      Case EResImage.eciCodeFlow
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eCodeFlow))
      Case EResImage.eciCodeLibraryManager
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eCodeLibs))
      Case EResImage.eciControlsTree
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eControlsTree))
      Case EResImage.eciFindTypeRefs
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eFindTypeRef))
      Case EResImage.eciExtendedFind1
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eFind1))
      Case EResImage.eciExtendedFind2
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eFind2))
      Case EResImage.eciPreviewXML
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.ePreviewXml))
      Case EResImage.eciReviewStrings
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eReviewStrings))
      Case EResImage.eciSpellingChecker
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eSpelling))
      Case EResImage.eciCodeCommentingConformity
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eVerifyComments))
      Case EResImage.eciXMLAnalyzer
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eXmlAnalyzer))
      Case EResImage.eciCodeAnalyzer
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eCodeAnalyzer))
      Case EResImage.eciDesignerAnalyzer
        wndX.SetTabPicture(oTabImgs.GetTabImage(AxCsTinyToolsNet2K5.ETabPicture.eDesignerAnalyzer))
    End Select
    oTabImgs = Nothing
  End Sub

  ''' <summary>
  ''' Maps an image index to its resource bitmap and mask, both converted to StdPicture objects that
  ''' command bar buttons accept. Several indexes share a pair: eciOptions, eciCommentTemplates and
  ''' eciTryCatchManager use Customize, and eciViewCode and eciOpenItem use Open.
  ''' </summary>
  Private Overloads Shared Sub GetPictureAndMask(ByVal ImageIndex As EResImage, ByRef oPicture As stdole.StdPicture, _
                                                                                ByRef oMask As stdole.StdPicture)
    Select Case ImageIndex

      Case EResImage.eciAutoTextManager
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.AutoText)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.AutoTextMask)
      Case EResImage.eciCodeLibraryManager
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeLibrary)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeLibraryMask)
      Case EResImage.eciStandardsManager
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NamingStandards)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NamingStandardsMask)
      Case EResImage.eciTextSuggest
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.SmartComplete)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.SmartCompleteMask)
      Case EResImage.eciChangeNameAndText
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.ChangeNameAndText)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.ChangeNameAndTextMask)
      Case EResImage.eciCodeExplorer
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeExplorer)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeExplorerMask)
      Case EResImage.eciDesignerExplorer
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.DesignerExplorer)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.DesignerExplorerMask)
      Case EResImage.eciCodeAnalyzer
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeAnalyzer)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeAnalyzerMask)
      Case EResImage.eciDesignerAnalyzer
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.DesignerAnalyzer)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.DesignerAnalyzerMask)
      Case EResImage.eciCodeFlow
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeFlow)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeFlowMask)

      Case EResImage.eciCodeReformatter
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeFormatter)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeFormatterMask)

      Case EResImage.eciCommentBlock
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CommentBlock)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CommentBlockMask)

      Case EResImage.eciOptions
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Customize)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CustomizeMask)

      Case EResImage.eciCopyToClipboard
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Copy)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CopyMask)

      Case EResImage.eciImplementCSharpEventDefinition
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CsEvent)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CsEventMask)

      Case EResImage.eciDelete
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Delete)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.DeleteMask)

      Case EResImage.eciShowDifferences
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.FileDifs)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.FileDifsMask)

      Case EResImage.eciExtendedFind
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Find)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.FindMask)

      Case EResImage.eciExtendedFind1
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Find1)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.Find1Mask)

      Case EResImage.eciExtendedFind2
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Find2)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.Find2Mask)

      Case EResImage.eciExtendedFindLocally
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.FindLocally)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.FindLocallyMask)

      Case EResImage.eciFindBookmarks
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.FindBmks)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.FindBmksMask)

      Case EResImage.eciFindTypeRefs
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.FindRefs)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.FindRefsMask)

      Case EResImage.eciGoToCodeEndPoint
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.GoToEndPoint)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.GoToEndPointMask)

      Case EResImage.eciGoToCodeStartPoint
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.GoToStartPoint)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.GoToStartPointMask)

      Case EResImage.eciHelp
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Help)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.HelpMask)

      Case EResImage.eciHotKeyDesigner
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Hotkey)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.HotkeyMask)

      Case EResImage.eciImplementInterface
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.ImplementInterface)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.ImplementInterfaceMask)

      Case EResImage.eciInsertCustomExceptionClass
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertExceptionClass)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertExceptionClassMask)

      Case EResImage.eciCustomCodeInsert
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertIterativeCode)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertIterativeCodeMask)

      Case EResImage.eciInsertClass
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertNewClass)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertNewClassMask)

      Case EResImage.eciNewMeth
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewMethod)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewMethodMask)

      Case EResImage.eciNewProp
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewProperty)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewPropertyMask)

      Case EResImage.eciRefresh
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Refresh)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.RefreshMask)

      Case EResImage.eciReviewStrings
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.ReviewStrings)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.ReviewStringsMask)

      Case EResImage.eciProcedureSorter
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.SortProc)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.SortProcMask)

      Case EResImage.eciSpellingChecker
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Spelling)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.SpellingMask)

      Case EResImage.eciCodeStatistics
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Statistics)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.StatisticsMask)

      Case EResImage.eciTabOrderDesigner
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.TabOrder)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.TabOrderMask)

      Case EResImage.eciDefTryCatch
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.TryCatchEncloseCode)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.TryCatchEncloseCodeMask)

      Case EResImage.eciTryCatchBulk
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.TryCatchInsertBulk)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.TryCatchInsertBulkMask)

      Case EResImage.eciUncommentBlock
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.UncommentBlock)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.UncommentBlockMask)


      Case EResImage.eciCommentTemplates, EResImage.eciTryCatchManager
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Customize)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CustomizeMask)


      Case EResImage.eciCreateRegion
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CreateRegion)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CreateRegionMask)

      Case EResImage.eciCreateZone
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CreateZone)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CreateZoneMask)


      Case EResImage.eciCloseAllButActive
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CloseAllCode)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CloseAllCodeMask)
      Case EResImage.eciCloseDesignerWindows
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CloseAllDesigner)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CloseAllDesignerMask)


      Case EResImage.eciNewCClass
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertCollectionClass)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertCollectionClassMask)


      Case EResImage.eciCodeCommentingConformity
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeCommConf)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeCommConfMask)

      Case EResImage.eciInsertBookmark
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertBookmark)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.InsertBookmarkMask)


      Case EResImage.eciXMLAnalyzer
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.XMLAnalyzer)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.XmlAnalyzerMask)

      Case EResImage.eciPreviewXML
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.XMLPreview)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.XmlPreviewMask)


      Case EResImage.eciSwitchAssignmentValues
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.SwitchAssignValues)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.SwitchAssignValuesMask)


      Case EResImage.eciAddNewItem
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewItem)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewItemMask)
      Case EResImage.eciAddExistingItem
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.ExistingItem)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.ExistingItemMask)
      Case EResImage.eciAddNewSolFolder
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewSolutionFolder)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewSolutionFolderMask)
      Case EResImage.eciViewCode
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Open)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.OpenMask)
      Case EResImage.eciUnhideFolders
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.UnhideFolders)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.UnhideFoldersMask)

      Case EResImage.eciWorkbench
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Workbench)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.WorkbenchMask)

      Case EResImage.eciCodeLibraryItem
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewCodeLibItem)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewCodeLibItemMask)
      Case EResImage.eciCodeLibraryFolder
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.NewCodeLibFolder)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.NewCodeLibFolderMask)

      Case EResImage.eciGroupByBox
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.GroupByBox)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.GroupByBoxMask)
      Case EResImage.eciGroupByThisField
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.GroupByField)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.GroupByFieldMask)

      Case EResImage.eciPrint
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Print)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.PrintMask)

      Case EResImage.eciMultipleCopyAndPaste
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.MCPB)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.MCPBMask)


      Case EResImage.eciCodeViewAssistant
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeViewAssistant)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.CodeViewAssistantMask)

      Case EResImage.eciGoToControl
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.OpenComponent)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.OpenComponentMask)

      Case EResImage.eciBringToFront
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.BringToFront)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.BringToFrontMask)


      Case EResImage.eciProperties
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Properties)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.PropertiesMask)
      Case EResImage.eciSendToBack
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.SendToBack)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.SendToBackMask)

      Case EResImage.eciOpenItem
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.Open)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.OpenMask)

      ' Unlisted indexes still fill both ByRef outputs, falling back to the AutoText pair that
      ' eciAutoTextManager uses.
      Case Else
        oPicture = AxHost2.GetIPictureDispFromPicture(My.Resources.AutoText)
        oMask = AxHost2.GetIPictureDispFromPicture(My.Resources.AutoTextMask)

    End Select
  End Sub

  ''' <summary>
  ''' Sets a button's Picture and Mask from GetPictureAndMask; eciNone leaves the button untouched.
  ''' Errors are shown through Utils.ExceptionMessage with the button's caption and are not
  ''' rethrown.
  ''' </summary>
  Public Shared Sub SetCommandBarButtonImage(ByRef MainObject As VsCommandBars.CommandBarButton, _
      ByVal ImageIndex As Globals.EResImage)
    If ImageIndex <> Globals.EResImage.eciNone Then
      Try
        Dim oPic As stdole.StdPicture = Nothing
        Dim oMask As stdole.StdPicture = Nothing

        GetPictureAndMask(ImageIndex, oPic, oMask)
        MainObject.Picture = oPic
        MainObject.Mask = oMask
      Catch ex As Exception
        Utils.ExceptionMessage("Error while setting '" & MainObject.Caption & "' commandbar image.", ex)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Ensures a named command exists and returns the shortcut text in effect for it. A new command
  ''' gets DefaultShortcutText bound in the Global scope, and that text is returned. For an existing
  ''' command, its first binding is returned with the Global:: prefix removed. The result is "" when
  ''' the command cannot be made, no shortcut is given, binding fails or the command has no
  ''' bindings.
  ''' </summary>
  Public Shared Function AddCustomCommand(ByVal dteMain As EnvDTE.DTE, _
      ByVal addInMain As EnvDTE.AddIn, _
      ByVal CommandName As String, _
      ByVal Text As String, _
      ByVal TooltipText As String, _
      ByVal PictureIndex As Int32, _
      ByVal DefaultShortcutText As String) As String

    'If the "addincmd_CommandName" exists already
    'Then retrieve its current shortcut keys -
    'Else
    'Create "addincmd_CommandName" with the default
    'shortcut keys provided by sDefaultKeys ("e.g. "Ctrl+R, 1"
    'Return with the actual shortcuts being used

    Dim txtBinding As String = "" 'string for command bindings

    Dim oCmd As EnvDTE.Command = Nothing
    Dim aBindings As Array

    Try
      ' NamedCommandByName already returns Nothing for an unknown name, so this Catch only covers
      ' other failures.
      oCmd = NamedCommandByName(dteMain, "AxtCs2008_2K5.Connect." & CommandName)
    Catch
      oCmd = Nothing
    End Try

    If oCmd Is Nothing Then
      Try
        ' Supported plus Enabled: the two flags are distinct bits, so adding them equals combining
        ' them with Or.
        oCmd = dteMain.Commands.AddNamedCommand(addInMain, _
                                                CommandName, _
                                                Text, _
                                                TooltipText, _
                                                False, _
                                                PictureIndex, _
                                                Nothing, _
                                                EnvDTE.vsCommandStatus.vsCommandStatusSupported + EnvDTE.vsCommandStatus.vsCommandStatusEnabled)
      Catch
        oCmd = Nothing
      End Try

      'did this fail?
      If Not (oCmd Is Nothing) Then
        If DefaultShortcutText IsNot Nothing AndAlso DefaultShortcutText.Length > 0 Then
          Try
            ' Bindings takes "scope::keys"; example: "Ctrl+R, 1" becomes "Global::Ctrl+R, 1". If
            ' the IDE rejects the keys, the command has no shortcut and "" is returned.
            oCmd.Bindings = "Global::" & DefaultShortcutText 'add a binding

            txtBinding = DefaultShortcutText  'save the binding as default
          Catch
            txtBinding = ""
          End Try
        End If
      End If

    Else

      ' Only the first binding is reported. Example: "Global::Ctrl+R, 1" becomes "Ctrl+R, 1" by
      ' cutting after the last "::". A binding in another scope, such as "Text Editor::Ctrl+R, 1",
      ' is returned with its scope because it lacks "Global::".
      aBindings = CType(oCmd.Bindings, System.Array)
      Try
        ' An empty or missing Bindings value makes GetValue(0) throw, which turns into an empty
        ' result.
        txtBinding = CType(aBindings.GetValue(0), String) 'current binding
      Catch
        txtBinding = ""
      End Try
      If txtBinding.Length > 0 Then
        If txtBinding.LastIndexOf("Global::") > -1 Then
          txtBinding = txtBinding.Substring(txtBinding.LastIndexOf("::") + 2)
        End If
      End If

    End If

    Return txtBinding

  End Function

  ''' <summary>
  ''' Reaches AxHost.GetIPictureDispFromPicture, which is Protected Shared and so callable only from
  ''' a derived class; Shadows republishes it as a Public Shared method returning a StdPicture.
  ''' </summary>
  Private Class AxHost2
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
      ' The base class requires a class id argument, and this constructor only satisfies it.
      MyBase.New(Nothing)
    End Sub

    Public Shared Shadows Function GetIPictureDispFromPicture(ByVal image As System.Drawing.Image) As stdole.StdPicture
      Return CType(System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image), stdole.StdPicture)
    End Function

  End Class

  ''' <summary>
  ''' Looks a command up by its full name. Commands.Item throws for an unknown name, which becomes
  ''' Nothing here, so callers test for Nothing instead of catching. The -1 is the default id
  ''' argument, which matters only for lookups by GUID.
  ''' </summary>
  Private Shared Function NamedCommandByName(ByVal dteX As EnvDTE.DTE, ByVal sCmdName As String) As EnvDTE.Command
    Dim oCmd As EnvDTE.Command
    Try
      oCmd = dteX.Commands.Item(sCmdName, -1)
    Catch
      oCmd = Nothing
    End Try
    Return oCmd
  End Function

  ''' <summary>
  ''' Makes the hidden toolbar that the face copier adds its temporary buttons to, first removing
  ''' one left over under the same name.
  ''' </summary>
  Private Shared Sub CreateFakeToolbar(ByVal dteMain As EnvDTE.DTE, ByVal addInMain As EnvDTE.AddIn)
    Try
      ' Item throws when no toolbar with this name exists, leaving the field Nothing; a found one
      ' is torn down by DestroyFakeToolbar before a new one is added.
      oFakeToolbar = CType(dteMain.CommandBars, VsCommandBars.CommandBars).Item("Face copier - by CodeSMART")
      DestroyFakeToolbar()
    Catch ex As Exception
      oFakeToolbar = Nothing
    End Try
    Try
      ' Added hidden and locked against customizing or showing, so its temporary buttons are not
      ' displayed. If Add throws, oFakeToolbar stays Nothing, MainProcessing's AddControl calls
      ' fail, and every queued button gets the fallback face.
      oFakeToolbar = CType(dteMain.CommandBars, VsCommandBars.CommandBars).Add("Face copier - by CodeSMART", VsCommandBars.MsoBarPosition.msoBarTop)
      oFakeToolbar.Visible = False
      oFakeToolbar.Protection = VsCommandBars.MsoBarProtection.msoBarNoCustomize Or VsCommandBars.MsoBarProtection.msoBarNoChangeVisible
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' A Nothing field makes this do nothing, so a second call, as when ForceFullStop follows
  ''' MainProcessing, has no effect.
  ''' </summary>
  Private Shared Sub DestroyFakeToolbar()
    Try
      If oFakeToolbar IsNot Nothing Then
        ' Controls are 1-based and deleting one shifts later indexes down, so the loop runs from
        ' last to first. Example: with 3 controls it deletes items 3, 2, 1; counting up would skip
        ' every second control and run past the end.
        For iCtr As Int32 = oFakeToolbar.Controls.Count To 1 Step -1
          ' System.Type.Missing omits Delete's optional Temporary argument.
          oFakeToolbar.Controls.Item(iCtr).Delete(System.Type.Missing)
        Next
        oFakeToolbar.Delete()
        oFakeToolbar = Nothing
      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Appends a plain button to the given control collection and sets its caption, tooltip, style,
  ''' group separator and image. Returns Nothing, after reporting the error, when the button cannot
  ''' be added. Unlike InitCommandBarButtonEx, it creates no CommandBarEvents object, and it sets
  ''' the image only when ImageIndex is greater than 0.
  ''' </summary>
  Public Shared Function CSharp_InitCommandBarButton( _
                                  ByVal dteMain As EnvDTE.DTE, _
                                  ByVal addInMain As EnvDTE.AddIn, _
                                  ByVal ParentObjectControls As VsCommandBars.CommandBarControls, _
                                  ByVal sCaption As String, _
                                  ByVal sTTText As String, _
                                  ByVal ImageIndex As Globals.EResImage, _
                                  ByVal CbbStyle As VsCommandBars.MsoButtonStyle, _
                                  ByVal BeginGroup As Boolean) As VsCommandBars.CommandBarButton

    Dim oCbb As VsCommandBars.CommandBarButton = Nothing

    Try
      ' Before is Missing, so the button is appended after the existing controls.
      oCbb = CType(ParentObjectControls.Add(VsCommandBars.MsoControlType.msoControlButton, _
                                            System.Type.Missing, System.Type.Missing, _
                                            System.Type.Missing, System.Type.Missing), _
                                                  VsCommandBars.CommandBarButton)
    Catch ex As Exception
      ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObjectControls.Parent.Name, ex)
    End Try

    If oCbb IsNot Nothing Then
      With oCbb
        .Caption = sCaption
        .TooltipText = sTTText
        .Style = CbbStyle
        .BeginGroup = BeginGroup
        If ImageIndex > 0 Then SetCommandBarButtonImage(oCbb, ImageIndex)
      End With
    End If

    Return oCbb

  End Function

  ''' <summary>
  ''' Adds a button to a CommandBar and fills in its caption, tooltip, optional shortcut text,
  ''' style, group separator, tag and image. The button is inserted at the 1-based position
  ''' AddBefore when that is above 0, and appended otherwise. The new button and its
  ''' CommandBarEvents object come back through the ByRef parameters. When the add fails and
  ''' MainObject is Nothing, the error is reported and EventObject is left as it was.
  ''' </summary>
  Public Shared Sub InitCommandBarButtonEx(ByVal dteMain As EnvDTE.DTE, _
                                           ByVal addInMain As EnvDTE.AddIn, _
                                           ByVal ParentObject As VsCommandBars.CommandBar, _
                                           ByRef MainObject As VsCommandBars.CommandBarButton, _
                                           ByRef EventObject As EnvDTE.CommandBarEvents, _
                                           ByVal sCaption As String, _
                                           ByVal sTTText As String, _
                                           ByVal ImageIndex As Globals.EResImage, _
                                           ByVal CbbStyle As VsCommandBars.MsoButtonStyle, _
                                           ByVal BeginGroup As Boolean, _
                                           Optional ByVal ShortcutString As String = "", _
                                           Optional ByVal AddBefore As Int32 = 0, _
                                           Optional ByVal Tag As String = "")

    Try
      If AddBefore > 0 Then
        ' AddBefore goes into the Before argument; example: 1 makes the button the first control
        ' on the bar.
        MainObject = CType(ParentObject.Controls.Add(VsCommandBars.MsoControlType.msoControlButton, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     AddBefore, _
                                                     System.Type.Missing), _
                                                     VsCommandBars.CommandBarButton)
      Else
        MainObject = CType(ParentObject.Controls.Add(VsCommandBars.MsoControlType.msoControlButton, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing), _
                                                     VsCommandBars.CommandBarButton)
      End If
    Catch ex As Exception
      ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObject.Name, ex)
    End Try
    If MainObject Is Nothing Then Exit Sub

    With MainObject
      .Caption = sCaption
      .TooltipText = sTTText
      ' ShortcutText only changes the text shown beside the caption, not the real key binding;
      ' errors while setting it are ignored.
      If ShortcutString.Length > 0 Then
        Try
          .ShortcutText = ShortcutString
        Catch ex As Exception
        End Try
      End If
      .Style = CbbStyle
      .BeginGroup = BeginGroup
      .Tag = Tag
      ' The check here is ImageIndex > 0, while SetCommandBarButtonImage itself skips only
      ' eciNone.
      If ImageIndex > 0 Then SetCommandBarButtonImage(MainObject, ImageIndex)
    End With

    ' The CommandBarEvents object for this button raises its Click; it is returned ByRef so the
    ' caller can keep it and attach a handler.
    EventObject = CType(dteMain.Events.CommandBarEvents(MainObject), EvCommandBar)
  End Sub
  ''' <summary>
  ''' Same steps as the CommandBar overload, for a button inside a CommandBarPopup; the error
  ''' message names the popup by its Caption.
  ''' </summary>
  Public Shared Sub InitCommandBarButtonEx(ByVal dteMain As EnvDTE.DTE, _
                                           ByVal addInMain As EnvDTE.AddIn, _
                                           ByVal ParentObject As VsCommandBars.CommandBarPopup, _
                                           ByRef MainObject As VsCommandBars.CommandBarButton, _
                                           ByRef EventObject As EnvDTE.CommandBarEvents, _
                                           ByVal sCaption As String, _
                                           ByVal sTTText As String, _
                                           ByVal ImageIndex As Globals.EResImage, _
                                           ByVal CbbStyle As VsCommandBars.MsoButtonStyle, _
                                           ByVal BeginGroup As Boolean, _
                                           Optional ByVal ShortcutString As String = "", _
                                           Optional ByVal AddBefore As Int32 = 0, _
                                           Optional ByVal Tag As String = "")

    Try
      If AddBefore > 0 Then
        MainObject = CType(ParentObject.Controls.Add(VsCommandBars.MsoControlType.msoControlButton, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     AddBefore, _
                                                     System.Type.Missing), _
                                                     VsCommandBars.CommandBarButton)
      Else
        MainObject = CType(ParentObject.Controls.Add(VsCommandBars.MsoControlType.msoControlButton, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing, _
                                                     System.Type.Missing), _
                                                     VsCommandBars.CommandBarButton)
      End If
    Catch ex As Exception
      ExceptionMessage("Exception when mounting button: " & sCaption & " on commandbar: " & ParentObject.Caption, ex)
    End Try
    If MainObject Is Nothing Then Exit Sub

    With MainObject
      .Caption = sCaption
      .TooltipText = sTTText
      If ShortcutString.Length > 0 Then
        Try
          .ShortcutText = ShortcutString
        Catch ex As Exception

        End Try
      End If
      .Style = CbbStyle
      .BeginGroup = BeginGroup
      .Tag = Tag
      If ImageIndex > 0 Then SetCommandBarButtonImage(MainObject, ImageIndex)
    End With

    EventObject = CType(dteMain.Events.CommandBarEvents(MainObject), EvCommandBar)
  End Sub

End Class
