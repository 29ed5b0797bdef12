' Drives a form that finds the game install, rebuilds the BH file of each dataN.big archive and
' can then delete BH references for edited files stored directly in the game folders. At load it
' checks the OS and the game path, then bwMaster runs InizializzaSistema while a helper thread
' blinks the status label, and the controls stay disabled until the worker completes. btnGo_Click
' runs each work phase on its own thread, next to a blinking thread and a progress-bar thread, and
' pumps DoEvents until both helpers report that they have stopped. The threads share state only
' through plain fields: snIsMultiThreadsRunning is the stop signal the worker clears, the nBarStep
' values steer the bar, and snStopCommandReceived tells later steps to skip. Closing also goes
' through bwMaster and ends in ChiudiApplicazione, which deletes the service folder and fades the
' form out.
Imports System.IO
Imports lordaRo
Imports lordaRo.i68MsgBox

Public Class Regenerator
    'Definting colors
    Public colorArea As Color = Color.SlateGray
    ''' <summary>
    ''' These colors are applied by InizializzaLayout and by the enable/disable helpers: a button is
    ''' colorGreen or colorRed while usable and colorGrayed while disabled.
    ''' </summary>
    Public colorObjects As Color = Color.Azure
    Public colorText As Color = Color.Beige
    Public colorGrayed As Color = Color.Silver
    Public colorRed As Color = Color.Tomato
    Public colorGreen As Color = Color.LimeGreen

    ''' <summary>
    ''' Some methods declare a local named manager that hides this field.
    ''' </summary>
    Public manager As New SystemManager
    ''' <summary>
    ''' Holds the game state that every thread reads: GamePath, ServicePath, LastBigFileID, and the
    ''' found and required versions. Load, CercaPercorsoPrincipale and InizializzaSistema fill it
    ''' before any worker runs.
    ''' </summary>
    Public fifaManager As New FifaManager

    'Work variables
    Private snWorkCompleted As Boolean = False
    ''' <summary>
    ''' Set by the workers, CercaFile and EstraiListaFiles when they fail, and by the Esc/End
    ''' confirmation during patching. btnGo_Click reads it to skip the second phase and to pick the
    ''' aborted message, and btnCancel_Click reads it to decide whether to ask before closing.
    ''' </summary>
    Private snStopCommandReceived As Boolean = False
    ''' <summary>
    ''' Name of the current phase. Regenerator_KeyDown uses it to decide whether Esc or End is
    ''' ignored, offers an abort, or offers to quit.
    ''' </summary>
    Private strCurrentOperation As String
    ''' <summary>
    ''' Mirrors chboxBar. When True, btnGo_Click runs the second phase, which deletes BH references
    ''' for files stored in folders.
    ''' </summary>
    Private snNeedScanforExternalReferences As Boolean = True
    ''' <summary>
    ''' True shows English texts and False shows Italian. btnFlag_Click flips it, and
    ''' ImpostaToolTips, ImpostaMenuDestro and chboxBar_CheckedChanged read it.
    ''' </summary>
    Private snIsInternationalMode As Boolean = True
    ''' <summary>
    ''' A single ToolTip serves every control, so calling ImpostaToolTips again replaces the earlier
    ''' texts instead of adding more tips.
    ''' </summary>
    Private Tipper As New ToolTip

    'Threads and effects variables
    Private trdExecute As System.Threading.Thread
    ''' <summary>
    ''' The effect threads are kept in fields so that btnGo_Click can Join them and each effect
    ''' thread can see whether the other is still alive before it turns cross-thread checks back on.
    ''' </summary>
    Private trdFlash As System.Threading.Thread
    Private trdBar As System.Threading.Thread
    ''' <summary>
    ''' Stop signal for the effect threads. It is set True before they start and set False by the
    ''' worker at its end, by bwMaster_RunWorkerCompleted or by ChiudiApplicazione. The blinking and
    ''' bar loops exit once they see False.
    ''' </summary>
    Private snIsMultiThreadsRunning As Boolean = False
    ''' <summary>
    ''' Each effect thread clears its own flag when it leaves its loop. btnGo_Click spins until both
    ''' flags are False, and that is how it waits for a phase to end.
    ''' </summary>
    Private snIsFlashingActive As Boolean = False
    Private snIsBarActive As Boolean = False
    ''' <summary>
    ''' Visibility to apply on the next blink. InvertiFlashing flips it on every call.
    ''' </summary>
    Private snFlashLooking As Boolean
    ''' <summary>
    ''' Progress window for the current item. The worker threads write these values and
    ''' SimulaIncrementoBarra reads them: the bar creeps from the minimum toward the maximum, one
    ''' step per nBarStepDelay milliseconds.
    ''' </summary>
    Private nBarStepMinimum As Integer
    Private nBarStepMaximum As Integer
    Private nBarStepDelay As Integer

#Region "Operators and effects"

    ''' <summary>
    ''' Greys out both buttons and hides the option checkbox while work runs, so no second operation
    ''' can start. InizializzaLayout also calls it, which keeps the buttons off until the system has
    ''' opened.
    ''' </summary>
    Private Sub DisabilitaControlli()
        'Disables actions control
        btnCancel.ForeColor = colorGrayed : btnCancel.Enabled = False
        btnGo.ForeColor = colorGrayed : btnGo.Enabled = False
        chboxBar.Visible = False
    End Sub

    ''' <summary>
    ''' Re-enables the controls after a phase ends. Once snWorkCompleted is True, Go and the
    ''' game-folder menu stay disabled, so a finished regeneration cannot be repeated in the same
    ''' session.
    ''' </summary>
    Private Sub AbilitaControlli()

        If snWorkCompleted = False Then
            'Enables actions control before work is done
            btnGo.ForeColor = colorGreen : btnGo.Enabled = True
            chboxBar.Visible = True
            boxBar.Visible = True
        Else
            btnGo.ForeColor = colorGrayed : btnGo.Enabled = False
            mnuDxGameFolder.Enabled = False
        End If
        'Enables cancel button in any case
        btnCancel.ForeColor = colorRed : btnCancel.Enabled = True

    End Sub

    Private Sub AggiornaSegnalazioniStato()
        'Refreshes status labels and their layout
        lblMain.Resize()
        lblStatus.Resize()
        ' Places lblStatus 5 pixels below lblMain after both labels have resized: lblMain at Top
        ' 20 with Height 60 puts lblStatus at 85. Callers run this after changing either text,
        ' because a multi-line lblMain grows taller.
        lblStatus.Top = lblMain.Top + lblMain.Height + 5
        lblDescriptor.Refresh()
    End Sub

    ''' <summary>
    ''' Runs on its own thread and blinks lblStatus every 250 ms until snIsMultiThreadsRunning turns
    ''' False. It sets the label directly, so cross-thread checks are switched off first.
    ''' </summary>
    Private Sub SimulaEffettoFlashing()
        'Creates a Blinking effect on top status messages
        Control.CheckForIllegalCrossThreadCalls = False
        Do
            InvertiFlashing(lblStatus)
            Threading.Thread.Sleep(250)
            ' The stop flag is read only after each blink, so the loop can run one more 250 ms
            ' sleep after the worker ends and may leave the label hidden.
            ' bwMaster_RunWorkerCompleted sets it visible again.
            If snIsMultiThreadsRunning = False Then
                snIsFlashingActive = False : Exit Do
            End If
        Loop
        ' Cross-thread checks are restored here only when the bar thread exists and has already
        ' ended. Otherwise the bar thread restores them in its own last lines.
        If trdBar Is Nothing = False Then
            If trdBar.IsAlive = False Then
                Control.CheckForIllegalCrossThreadCalls = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies snFlashLooking to the control and then flips it, so successive calls alternate
    ''' between shown and hidden. The flag is a field, so the pattern carries on across separate
    ''' blink threads.
    ''' </summary>
    Private Sub InvertiFlashing(ByVal ctrl As Control)
        'Switches the current visible state of a control
        If snFlashLooking = True Then
            ctrl.Visible = True
        Else
            ctrl.Visible = False
        End If

        snFlashLooking = Not snFlashLooking

    End Sub

    ''' <summary>
    ''' Animates pbOperation from the bar thread. Each tick jumps the bar up to nBarStepMinimum if
    ''' it is below it, otherwise adds 1 while it is under nBarStepMaximum, then sleeps
    ''' nBarStepDelay ms. With four data files, the second file sets 25 to 50, so the bar climbs
    ''' from 25 to 50 one step at a time and then waits there for the next window.
    ''' </summary>
    Private Sub SimulaIncrementoBarra()
        'Creates an sequential fill-up effect on the progress bar control
        Control.CheckForIllegalCrossThreadCalls = False
        Dim Pos, Cnt, CurVal As Integer
        Do
            CurVal = pbOperation.Value

            'Should move to lower limit
            If CurVal < nBarStepMinimum Then
                ' A new window from the worker makes the bar jump straight to its start. For
                ' example, it goes from 30 to 50 when the third of four files begins.
                pbOperation.Value = nBarStepMinimum

                'Valid range - increments by 1
            ElseIf CurVal >= nBarStepMinimum AndAlso CurVal <= nBarStepMaximum - 1 Then

                'Increment
                pbOperation.Value = pbOperation.Value + 1

            ElseIf CurVal = pbOperation.Maximum Then
                'Limit reached, ignore
            ElseIf CurVal > pbOperation.Maximum Then
                Stop
            End If

            ' With the 10 ms delay the workers set, a 25-step window takes at least 250 ms to
            ' fill.
            Threading.Thread.Sleep(nBarStepDelay)
            ' Once the worker has signalled the end, the bar is run up to its Maximum in 2 ms
            ' steps, held for 200 ms and reset to 0. Then snIsBarActive is cleared so that
            ' btnGo_Click's wait loop can end.
            If snIsMultiThreadsRunning = False Then
                'If work stops, the bar is filled up and reset here.
                If trdBar.IsAlive = True Then
                    Pos = pbOperation.Value
                    If Pos < pbOperation.Maximum Then
                        For Cnt = Pos To pbOperation.Maximum - 1
                            pbOperation.Value = pbOperation.Value + 1
                            pbOperation.Refresh()
                            Threading.Thread.Sleep(2)
                        Next
                    End If

                    Threading.Thread.Sleep(200)
                    pbOperation.Value = 0

                    snIsBarActive = False
                    Exit Do

                End If
            End If
        Loop
        ' Mirrors the check at the end of SimulaEffettoFlashing: checks are switched back on only
        ' when the trdFlash field is set and that thread has already ended.
        If trdFlash Is Nothing = False Then
            If trdFlash.IsAlive = False Then
                Control.CheckForIllegalCrossThreadCalls = True
            End If

        End If
    End Sub


#End Region

#Region "User Events"

    ''' <summary>
    ''' Startup sequence: install the global exception handlers, check the OS, locate the game, lay
    ''' out the form, then start bwMaster with "AvviaSistema" while a blink thread runs. The
    ''' controls stay disabled until bwMaster_RunWorkerCompleted enables them.
    ''' </summary>
    Private Sub Regenerator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Sets Global error handlers
        AddHandler Application.ThreadException, AddressOf IntercettaErroriINThread
        ' Application.ThreadException covers exceptions on the UI thread. The AppDomain event sees
        ' unhandled exceptions from any thread, including the worker threads that btnGo_Click
        ' starts later.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf IntercettaErroriOUTThread

        'Checks for operating system compatibility
        Dim manager As New SystemManager
        ' The required version is fixed to Fifa11 here. InizializzaSistema later compares it with
        ' GameVersionOn.
        fifaManager.GameVersionFor = FifaManager.GameVersions.Fifa11
        fifaManager.OS = manager.GetOSVersion
        fifaManager.Architecture = manager.GetOSArchitectureLegacy
        ' Three groups of OS names pass without a question. Any other value shows message 1, a
        ' yes/no question, and only No closes the application.
        Select Case fifaManager.OS
            Case "Windows XP"
            Case "Windows Vista", "Windows 2008"
            Case "Windows 7"
            Case Else
                ' ChiudiApplicazione already calls Application.Exit. The End statement then stops
                ' the process at once, so Load does not continue.
                If MostraMessaggio(1, "") = Windows.Forms.DialogResult.No Then
                    ChiudiApplicazione()
                    Application.Exit()
                    End
                End If
        End Select

        InizializzaLayout() 'Optimizes itself for the aplied screen resolution
        lblMain.Text = fifaManager.OS & " " & fifaManager.Architecture & " OS detected"

        ' GameVersionOn is the version fifaManager reports as found, and 0 means nothing was
        ' found. In that case the user gets up to two folder dialogs before the application gives
        ' up with message 2.
        Select Case fifaManager.GameVersionOn
            Case 0 'Game not found, ask user
                MostraMessaggio(4, "")
                CercaPercorsoPrincipale()

                ' CercaPercorsoPrincipale sets GameVersionOn only when the chosen folder contains
                ' game\fifa.exe. A cancelled dialog or a wrong folder leaves the value unchanged
                ' and leads to the second try.
                If fifaManager.GameVersionOn <> FifaManager.GameVersions.Fifa11 Then

                    'Second try
                    CercaPercorsoPrincipale()

                    If fifaManager.GameVersionOn <> FifaManager.GameVersions.Fifa11 Then
                        ' After the second failed try, End stops the process without running
                        ' ChiudiApplicazione.
                        MostraMessaggio(2, "")
                        Application.Exit()
                        End
                    End If
                End If
                lblMain.Text = lblMain.Text & vbCrLf & "FIFA " & fifaManager.GameVersionOn & " found at" & vbCrLf & fifaManager.GamePath

            Case 1 To 5
                ' The label puts a literal 1 before the version number, so a GameVersionOn of 1 is
                ' shown as 11 and a value of 5 as 15.
                lblMain.Text = lblMain.Text & vbCrLf & "FIFA 1" & fifaManager.GameVersionOn & " Demo found at" & vbCrLf & fifaManager.GamePath
            Case 6 To 10
                lblMain.Text = lblMain.Text & vbCrLf & "Old FIFA " & fifaManager.GameVersionOn & " found at" & vbCrLf & fifaManager.GamePath

            Case Is > 10
                lblMain.Text = lblMain.Text & vbCrLf & "FIFA " & fifaManager.GameVersionOn & " found at" & vbCrLf & fifaManager.GamePath

        End Select

        ' The wait cursor and the "Open" operation last until bwMaster_RunWorkerCompleted resets
        ' the cursor and switches the operation to "Wait". Until then Esc and End are ignored.
        Me.Cursor = Cursors.WaitCursor
        strCurrentOperation = "Open"

        lblStatus.Text = "Opening environment..."
        AggiornaSegnalazioniStato()

        ' The flag is raised before the blink thread starts, so the thread's first check does not
        ' see False and quit at once. bwMaster_RunWorkerCompleted clears it.
        snIsFlashingActive = True
        snIsMultiThreadsRunning = True
        ' This local shadows the trdFlash field, which keeps its earlier value. When this blink
        ' thread ends it reads trdBar, which is still Nothing at startup, so cross-thread checks
        ' stay off afterwards.
        Dim trdFlash As New System.Threading.Thread(AddressOf SimulaEffettoFlashing)
        trdFlash.Start()

        ' bwMaster runs InizializzaSistema on a pool thread and then holds for 4 seconds, so the
        ' opening message blinks for at least that long.
        bwMaster.RunWorkerAsync("AvviaSistema")

    End Sub


    ''' <summary>
    ''' Esc or End is ignored during Backup, Restore, Open, Close or Regeneration. During Patching
    ''' it offers to abort by setting snStopCommandReceived. In any other state, such as "Wait", it
    ''' offers to quit through ChiudiApplicazione.
    ''' </summary>
    Private Sub Regenerator_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        'Checks for quit command
        If e.KeyCode = Keys.End Or e.KeyCode = Keys.Escape Then
            Select Case strCurrentOperation
                Case "Backup", "Restore" : Exit Sub
                Case "Open", "Close", "Regeneration" : Exit Sub

                Case "Patching" 'Asks for user confirmation if current operation is patching
                    If MostraMessaggio(11, "") = Windows.Forms.DialogResult.Yes Then
                        snStopCommandReceived = True : AbilitaControlli()
                    End If
                Case Else
                    If MostraMessaggio(10, "") = Windows.Forms.DialogResult.Yes Then
                        ChiudiApplicazione()
                    End If
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Closing also goes through bwMaster. "ChiudiSistema" only waits 3 seconds, and the completion
    ''' handler then calls ChiudiApplicazione.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Asks for confirmation when app is closed while work is still running
        If snStopCommandReceived = True AndAlso MostraMessaggio(13, "") = Windows.Forms.DialogResult.No Then Exit Sub
        ' A second click during the closing pause would start the busy worker again.
        btnCancel.ForeColor = colorGrayed : btnCancel.Enabled = False
        strCurrentOperation = "Close"
        lblStatus.Text = ""
        lblStatus.Refresh()
        lblMain.Text = "Exit command received                "

        AggiornaSegnalazioniStato()
        lblStatus.Text = "Closing environment...             "
        AggiornaSegnalazioniStato()

        bwMaster.RunWorkerAsync("ChiudiSistema")

        ' bwMaster_RunWorkerCompleted runs on the UI thread only after this handler returns. So
        ' raising the running flag after starting the worker still lets the blink thread run until
        ' completion clears it.
        snIsFlashingActive = True
        snIsMultiThreadsRunning = True
        Dim trdFlash As New System.Threading.Thread(AddressOf SimulaEffettoFlashing)
        trdFlash.Start()

    End Sub




    ''' <summary>
    ''' Switches the language: flips snIsInternationalMode, loads the matching flag image from
    ''' PrgData beside the executable, and reapplies every localized tooltip and menu text.
    ''' </summary>
    Private Sub btnFlag_Click(sender As System.Object, e As System.EventArgs) Handles btnFlag.Click
        snIsInternationalMode = Not snIsInternationalMode
        ' The image shown so far is released once the new one is in place.
        Dim imgShown As Image = btnFlag.BackgroundImage

        If snIsInternationalMode = True Then
            ' Image.FromFile throws when the image file is missing, and in that case the old image
            ' has not yet been released.
            Dim imgFlag As Image = Image.FromFile(IO.Path.Combine(Application.StartupPath, "PrgData", "i68FRita.jpg"))
            btnFlag.BackgroundImage = imgFlag
        Else
            Dim imgFlag As Image = Image.FromFile(IO.Path.Combine(Application.StartupPath, "PrgData", "i68FRint.jpg"))
            btnFlag.BackgroundImage = imgFlag
        End If
        imgShown.Dispose()

        ImpostaToolTips()
        ImpostaMenuDestro()

    End Sub

#End Region

#Region "Main Commands"

    ''' <summary>
    ''' Runs the regeneration in up to two phases from the UI thread. Each phase starts a worker
    ''' thread plus the blink and bar threads, then pumps DoEvents until both effect threads have
    ''' cleared their flags. That happens only after the worker sets snIsMultiThreadsRunning to
    ''' False.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        'Handles the continue for confirm operation
        Me.Cursor = Cursors.WaitCursor

        DisabilitaControlli()
        snStopCommandReceived = False
        If snStopCommandReceived = False Then
            strCurrentOperation = "Regeneration"
            lblMain.Text = "Regeneration procedure in progress...        "
            lblStatus.Text = "wait..."
            AggiornaSegnalazioniStato()

            snIsMultiThreadsRunning = True
            ' A foreground thread at highest priority keeps the process alive until the BH work it
            ' is doing has finished.
            trdExecute = New System.Threading.Thread(AddressOf AvviaRigenerazione)
            trdExecute.IsBackground = False
            trdExecute.Priority = System.Threading.ThreadPriority.Highest
            ' The worker writes labels before its helper threads switch the check off.
            Control.CheckForIllegalCrossThreadCalls = False
            trdExecute.Start()

            snIsFlashingActive = True
            trdFlash = New System.Threading.Thread(AddressOf SimulaEffettoFlashing)
            trdFlash.IsBackground = True
            trdFlash.Start()

            snIsBarActive = True
            trdBar = New System.Threading.Thread(AddressOf SimulaIncrementoBarra)
            trdBar.IsBackground = True
            trdBar.Start()

            ' A busy wait that keeps the form responsive. And evaluates both sides, so the loop
            ' ends only when both effect threads have finished their final animation.
            Do Until snIsBarActive = False And snIsFlashingActive = False
                System.Windows.Forms.Application.DoEvents()
            Loop
        End If

        ' The second phase runs only when the first was not aborted and the checkbox says edited
        ' files stored in folders must be handled.
        If snStopCommandReceived = False And snNeedScanforExternalReferences = True Then

            'Operates on files if needed
            lblMain.Text = "Deleting references for external files   "
            lblStatus.Text = "Wait...                                "
            AggiornaSegnalazioniStato()

            ' The flag is raised again for the second worker, because the first worker cleared it
            ' when it ended.
            snIsMultiThreadsRunning = True
            trdExecute = New System.Threading.Thread(AddressOf AvviaRimozioneReferenzeFilesEsterni)
            ' The first phase's helper threads switch the check back on in their last lines, so
            ' they must have ended before it is switched off for this worker.
            trdFlash.Join() : trdBar.Join()
            Control.CheckForIllegalCrossThreadCalls = False
            trdExecute.Start()

            snIsFlashingActive = True
            trdFlash = New System.Threading.Thread(AddressOf SimulaEffettoFlashing)
            trdFlash.IsBackground = True
            trdFlash.Start()

            snIsBarActive = True
            trdBar = New System.Threading.Thread(AddressOf SimulaIncrementoBarra)
            trdBar.IsBackground = True
            trdBar.Start()

            Do Until snIsBarActive = False And snIsFlashingActive = False
                System.Windows.Forms.Application.DoEvents()
            Loop

        End If

        ' Success sets snWorkCompleted. That makes AbilitaControlli keep Go disabled and makes
        ' both workers skip their loops on any later call.
        If snStopCommandReceived = False Then
            'Work done succesfully
            snWorkCompleted = True
            strCurrentOperation = "Wait"
            lblMain.Text = "Process done succesfully.              "
            lblStatus.Text = "                  " : lblDescriptor.Text = ""
            boxBar.Visible = False
        Else
            'Iterrupted intentionally
            strCurrentOperation = "Wait"
            lblMain.Text = "Operation aborted.                     "
            lblStatus.Text = "Ready!            " : lblDescriptor.Text = ""
        End If
        AggiornaSegnalazioniStato()
        AbilitaControlli()

        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Runs on a pool thread. The argument names the job, and the result tells
    ''' bwMaster_RunWorkerCompleted what to do next. An unknown argument is returned unchanged and
    ''' matches no case there.
    ''' </summary>
    Private Sub bwMaster_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwMaster.DoWork
        Dim strPassedArgument, strCustomResult As String

        strPassedArgument = e.Argument.ToString()
        strCustomResult = e.Argument.ToString()

        Select Case strPassedArgument
            Case "AvviaSistema"
                ' InizializzaSistema may show dialogs and end the process from this pool thread
                ' when the version check or the write-access check fails.
                If snStopCommandReceived = False Then
                    InizializzaSistema()
                End If
                strCustomResult = "SistemaAperto"
                System.Threading.Thread.Sleep(4000)

            Case "ChiudiSistema"
                strCustomResult = "SistemaChiuso"
                System.Threading.Thread.Sleep(3000)
        End Select

        'Declare what to complete given work when
        e.Result = strCustomResult

    End Sub


    ''' <summary>
    ''' Raised on the UI thread. Clearing snIsMultiThreadsRunning stops the blink thread, and
    ''' lblStatus is made visible because the last blink may have hidden it.
    ''' </summary>
    Private Sub bwMaster_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwMaster.RunWorkerCompleted
        'System ran, executes completion command
        snIsMultiThreadsRunning = False
        lblStatus.Visible = True

        ' e.Result is the string set at the end of bwMaster_DoWork, so only its two known results
        ' are handled here.
        Select Case e.Result
            'This define the result
            Case "SistemaAperto"
                strCurrentOperation = "Wait"
                lblMain.Text = "System open.                          "
                lblStatus.Text = "Ready!                              "

                AggiornaSegnalazioniStato()
                AbilitaControlli()

            Case "SistemaChiuso"
                'Forces application exit
                strCurrentOperation = "Close"
                lblMain.Text = "System Closed.                        "
                lblStatus.Text = "Bye!                                "

                AggiornaSegnalazioniStato()
                ChiudiApplicazione()
        End Select

        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region "Options"

    ''' <summary>
    ''' Keeps the checkbox caption in the active language and copies its state to
    ''' snNeedScanforExternalReferences, which btnGo_Click reads to decide whether to run the second
    ''' phase.
    ''' </summary>
    Private Sub chboxBar_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chboxBar.CheckedChanged

        If chboxBar.Checked = True Then
            If snIsInternationalMode = True Then
                chboxBar.Text = "Take care of edited files stored directly in folders"
            Else
                chboxBar.Text = "Tieni conto dei files editati salvati nelle cartelle"
            End If

            snNeedScanforExternalReferences = True
        Else
            If snIsInternationalMode = True Then
                chboxBar.Text = "Ignore all edited files stored directly in folders"
            Else
                chboxBar.Text = "Ignora i files editati salvati nelle cartelle"
            End If

            snNeedScanforExternalReferences = False
        End If

    End Sub

#End Region

#Region "Private Subs & Functions"

    ''' <summary>
    ''' Asks the user for the game root and accepts it only when root\game\fifa.exe exists. It then
    ''' records Fifa11 as the found version, stores the path and asks fifaManager for the highest
    ''' data file index. Cancel changes nothing, and a wrong folder shows message 5.
    ''' </summary>
    Public Sub CercaPercorsoPrincipale()
        'Finds wich application root is being used for the game.
        Dim passedFolder As String
        Dim dlgOpen As New FolderBrowserDialog
        Try
            dlgOpen.ShowNewFolderButton = False
            dlgOpen.Description = "Browse for your "" Fifa 11"" Folder..."

            If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The lowercased copy is used only for the existence test. GamePath keeps the
                ' selected path exactly as the dialog returned it.
                passedFolder = System.IO.Path.GetFullPath(dlgOpen.SelectedPath).ToLower
                passedFolder = passedFolder & "\game\fifa.exe"

                If System.IO.File.Exists(passedFolder) = True Then
                    fifaManager.GameVersionOn = FifaManager.GameVersions.Fifa11
                    fifaManager.GamePath = dlgOpen.SelectedPath
                    fifaManager.LastBigFileID = fifaManager.FindLastBigFile()
                Else
                    MostraMessaggio(5, "")
                End If
            End If
        Finally
            If dlgOpen Is Nothing = False Then dlgOpen.Dispose()
        End Try

    End Sub

#Region "Regeneration methods"

    ''' <summary>
    ''' Worker for phase one. It calls GenerateBHFile for each index from 0 to LastBigFileID and
    ''' pauses 250 ms after each file. Any exception ends the loop, shows message 52 and sets
    ''' snStopCommandReceived.
    ''' </summary>
    Private Sub AvviaRigenerazione()

        Dim worker As New FifaFSWorker
        Try
            If snWorkCompleted = False Then
                For snCounter As Integer = 0 To fifaManager.LastBigFileID

                    'Set control behavior
                    nBarStepMinimum = 100 / (fifaManager.LastBigFileID + 1) * snCounter
                    nBarStepMaximum = 100 / (fifaManager.LastBigFileID + 1) * (snCounter + 1)
                    nBarStepDelay = 10

                    ' The same worker object is reused, so its paths are set again on every pass
                    ' and CurrentBigFile selects dataN.
                    worker.ProgramPath = Application.StartupPath & "\PrgData"
                    worker.FifaPath = fifaManager.GamePath
                    worker.WorkingPath = fifaManager.GamePath
                    worker.CurrentBigFile = "data" & snCounter.ToString

                    ' Only archives present under Game are processed, so gaps in the numbering are
                    ' skipped without a message.
                    If System.IO.File.Exists(fifaManager.GamePath & "\Game\" & worker.CurrentBigFile & ".big") Then
                        ' This label is updated from the worker thread. It works only because
                        ' btnGo_Click switches cross-thread checks off before it starts this worker.
                        lblDescriptor.Text = "Regenerating BH File for data" & snCounter.ToString & ".big"
                        lblDescriptor.Refresh()

                        worker.GenerateBHFile()
                        Threading.Thread.Sleep(250)
                    End If

                Next
            End If
        Catch ex As Exception
            Call MostraMessaggio(52, "")
            snStopCommandReceived = True
        End Try

        ' The 1.5 s pause before the stop signal lets the bar show its last window before it is
        ' filled and reset.
        Threading.Thread.Sleep(1500)
        snIsMultiThreadsRunning = False
    End Sub

#End Region

    ''' <summary>
    ''' Worker for phase two. It lists every file under GamePath\Game, finds which dataN text list
    ''' names each relative path, and deletes that reference through DeleteBHReference. Files that
    ''' no list names are left alone.
    ''' </summary>
    Private Sub AvviaRimozioneReferenzeFilesEsterni()
        Dim worker As New FifaFSWorker
        Dim i As Integer
        If snWorkCompleted = False Then
            Try
                lblDescriptor.Text = "Searching for duplicate files references..." : lblDescriptor.Refresh()

                'Load file name list
                Dim manager As New SystemManager
                Dim arrFiles As New List(Of String)()
                ' arrFiles must hold full paths, because the relative name below is cut off by the
                ' length of the prefix. An empty folder makes the loop run zero times.
                manager.SearchPathFiles(fifaManager.GamePath & "\Game", arrFiles)

                worker.ProgramPath = Application.StartupPath & "\PrgData"
                worker.FifaPath = fifaManager.GamePath

                For i = 0 To arrFiles.Count - 1

                    'Set control behavior
                    nBarStepMinimum = 100 / arrFiles.Count * i
                    nBarStepMaximum = 100 / arrFiles.Count * (i + 1)
                    nBarStepDelay = 10

                    ' The relative name is taken by length, not by matching text. GamePath C:\G
                    ' and file C:\G\Game\data\a.dat give a 10-character prefix, leaving
                    ' data\a.dat.
                    Dim RelTempFileName As String = Strings.Right(arrFiles(i), Len(arrFiles(i)) - Len(worker.FifaPath & "\Game\"))
                    Dim idDataNum As Integer = CercaFile(RelTempFileName)

                    ' -1 means no list names the file or the search failed. Either way the file is
                    ' skipped.
                    If idDataNum > -1 Then
                        lblDescriptor.Text = "Deleting " & System.IO.Path.GetFileName(arrFiles(i)) & " from Data" & idDataNum.ToString & ".bh"
                        lblDescriptor.Refresh()
                        worker.CurrentBigFile = "data" & idDataNum
                        ' The BH reference is written with forward slashes, the same form
                        ' CercaFile searches for.
                        worker.WorkingFile = RelTempFileName.Replace("\", "/")

                        worker.DeleteBHReference()

                        ' Each deleted reference pauses for nBarStepDelay, so the bar can advance
                        ' one step per file.
                        Threading.Thread.Sleep(nBarStepDelay)
                    End If
                Next
            Catch ex As Exception
                Call MostraMessaggio(52, "")
                snStopCommandReceived = True
            End Try

        End If
        ' As in phase one, the worker waits 1.5 s before it gives the stop signal to the effect
        ' threads.
        Threading.Thread.Sleep(1500)
        snIsMultiThreadsRunning = False
    End Sub

    ''' <summary>
    ''' Searches ServicePath\dataN.txt for the lowercased, forward-slash form of a relative path,
    ''' from LastBigFileID down to 0, so the highest-numbered list that contains it wins. If data1
    ''' and data3 both list it, 3 is returned. Missing lists are skipped. No match returns -1, and
    ''' an exception shows message 45, sets the stop flag and also returns -1.
    ''' </summary>
    Private Function CercaFile(ByVal FileName As String) As Integer
        'Searches for string in written path files
        'Returns folder index if found
        Dim snCnt As Integer
        Dim txtWork As New TXTFile
        FileName = FileName.ToLower.Replace("\", "/")

        Try
            For snCnt = fifaManager.LastBigFileID To 0 Step -1
                ' The list name is built from ServicePath, the same folder EstraiListaFiles passes
                ' to the worker as WorkingPath.
                txtWork.FullName = fifaManager.ServicePath & "\data" & snCnt.ToString & ".txt"
                If System.IO.File.Exists(txtWork.FullName) Then
                    If txtWork.SearchString(FileName) Then
                        Return snCnt
                    End If
                End If
            Next
        Catch
            MostraMessaggio(45, System.IO.Path.GetFileName(FileName))
            snStopCommandReceived = True
        End Try

        Return -1
    End Function

#Region "Exit work"

    ''' <summary>
    ''' Deletes every file that SearchPathFiles reports in ServicePath, then the folder itself.
    ''' Directory.Delete without recursion throws if anything is left; that is caught and reported
    ''' with message 14, and closing goes on. Afterwards it stops the effect threads, fades the form
    ''' out, disposes it and exits.
    ''' </summary>
    Public Sub ChiudiApplicazione()
        'Clean up environment and prepares application to be unloaded

        'Delete Working path
        Dim snCounter As Integer
        Try
            If Directory.Exists(fifaManager.ServicePath) Then
                Dim manager As New SystemManager
                Dim arrFiles As New List(Of String)()
                manager.SearchPathFiles(fifaManager.ServicePath, arrFiles)

                For snCounter = 0 To arrFiles.Count - 1
                    File.Delete(arrFiles(snCounter))
                Next

                Directory.Delete(fifaManager.ServicePath)
            End If
        Catch ex As Exception
            Call MostraMessaggio(14, "")
        End Try

        ' Clearing the flag lets any blink or bar thread that is still running leave its loop.
        snIsMultiThreadsRunning = False
        Threading.Thread.Sleep(500)

        ' The steps 90, 80, … 0 set opacity from 0.9 down to 0.0 in ten steps. Refresh paints each
        ' step, because no messages are processed in between.
        For snCounter = 90 To 0 Step -10
            Me.Opacity = snCounter / 100
            Me.Refresh()
        Next

        Me.Dispose()
        Application.Exit()

    End Sub

#End Region

    ''' <summary>
    ''' Asks the worker to print a file list into ServicePath for each existing archive from 0 to
    ''' LastBigFileID. Fifa11 and its demo use Game\dataN.big, and any other required version uses
    ''' data\ZDataN.big. An exception shows message 52, sets the stop flag and leaves the remaining
    ''' archives unlisted.
    ''' </summary>
    Public Sub EstraiListaFiles()
        'Extract bh files list in a .txt container
        Dim worker As New FifaFSWorker
        Dim i, n As Integer
        Try
            n = fifaManager.LastBigFileID
            For i = 0 To n
                Select Case fifaManager.GameVersionFor
                    Case FifaManager.GameVersions.Fifa11Demo, FifaManager.GameVersions.Fifa11

                        'Set worker delegate
                        worker.ProgramPath = Application.StartupPath & "\PrgData"
                        worker.FifaPath = fifaManager.GamePath
                        worker.WorkingPath = fifaManager.ServicePath
                        worker.CurrentBigFile = "data" & i.ToString
                        ' WorkingPath is ServicePath here, while AvviaRigenerazione works in
                        ' GamePath.
                        If System.IO.File.Exists(fifaManager.GamePath & "\game\" & worker.CurrentBigFile & ".big") Then worker.PrintFileList()

                    Case Else
                        'Set worker delegate
                        worker.ProgramPath = Application.StartupPath & "\PrgData"
                        worker.FifaPath = fifaManager.GamePath
                        worker.WorkingPath = fifaManager.ServicePath
                        worker.CurrentBigFile = "ZData" & i.ToString
                        If System.IO.File.Exists(fifaManager.GamePath & "\data\" & worker.CurrentBigFile & ".big") Then worker.PrintFileList()

                End Select
            Next
        Catch ex As Exception
            Call MostraMessaggio(52, "")
            snStopCommandReceived = True
            Exit Sub
        End Try

    End Sub

#Region "Initialization"

    ''' <summary>
    ''' Sets the right-click menu captions for the active language. InizializzaLayout and
    ''' btnFlag_Click call it.
    ''' </summary>
    Private Sub ImpostaMenuDestro()
        If snIsInternationalMode = True Then
            mnuDxInfo.Text = "Info"
            mnuDxGameFolder.Text = "Set main Game folder"
            mnuDxLinks.Text = "Links"
            mnuDxExit.Text = "Exit"
        Else
            mnuDxInfo.Text = "Informazioni"
            mnuDxGameFolder.Text = "Imposta la cartella di installazione del gioco"
            mnuDxLinks.Text = "Collegamenti"
            mnuDxExit.Text = "Uscita"
        End If
    End Sub

    ''' <summary>
    ''' Configures the shared ToolTip and applies texts in the active language. It also resyncs the
    ''' checkbox caption and snNeedScanforExternalReferences, so a language switch never leaves the
    ''' flag out of step with the checkbox.
    ''' </summary>
    Private Sub ImpostaToolTips()
        Tipper.AutoPopDelay = 8000 'Nstra la descrizione per un po' piu' a lungo
        Tipper.InitialDelay = 250 'Quanta Tempo attendere prima di comparire
        Tipper.ReshowDelay = 1000 'Quanto attendere prima della riapparizione
        Tipper.ShowAlways = True  'Si presume che il buon senso regni sovrano nel nostro codice, quindi mostriamola sempre
        Tipper.UseAnimation = True 'Aggiunge animazione alla comparsa
        Tipper.UseFading = True    'Aggiunge ombreggiatura alla sparizione

        If snIsInternationalMode = True Then
            lblDescriptor.Text = "Click to change the program behavior..."
            Tipper.SetToolTip(Me, "Click on right mouse button for features and info's")
            Tipper.SetToolTip(boxBar, "Shows the operation progress.")
            Tipper.SetToolTip(btnCancel, "Exits the application.")
            Tipper.SetToolTip(btnGo, "Starts the regeneration procedure.")
            Tipper.SetToolTip(btnFlag, "Switch commands language to italian.")

            ' While the checkbox is hidden during work, its tooltip describes progress instead of
            ' the mode.
            If chboxBar.Visible = True Then
                Tipper.SetToolTip(chboxBar, "Sets the regeneration mode.")

                If chboxBar.Checked = True Then
                    chboxBar.Text = "Take care of edited files stored directly in folders"
                    snNeedScanforExternalReferences = True
                Else
                    chboxBar.Text = "Ignore all edited files stored directly in folders"
                    snNeedScanforExternalReferences = False
                End If
            Else
                Tipper.SetToolTip(chboxBar, "Shows the operation progress.")
            End If

        Else
            lblDescriptor.Text = "Click per cambiare modo di rigenerare..."
            Tipper.SetToolTip(Me, "Premere il tasto destro del mouse per ottenere informazioni e per accedere ad ulteriori funzioni")
            Tipper.SetToolTip(boxBar, "Mostra l'andamento dell'operazione in corso.")
            ' SetToolTip keeps only the last text for a control, so this first chboxBar text is
            ' replaced by one of the calls below.
            Tipper.SetToolTip(chboxBar, "Imposta la modalità di rigenerazione.")
            Tipper.SetToolTip(btnCancel, "Esce dall'applicazione.")
            Tipper.SetToolTip(btnGo, "Avvia la procedura.")
            Tipper.SetToolTip(btnFlag, "Visualizza comandi e menu in inglese.")

            If chboxBar.Visible = True Then
                Tipper.SetToolTip(chboxBar, "Imposta la modalità di rigenerazione.")

                If chboxBar.Checked = True Then
                    chboxBar.Text = "Tieni conto dei files editati salvati nelle cartelle"
                    snNeedScanforExternalReferences = True
                Else
                    chboxBar.Text = "Ignora i files editati salvati nelle cartelle"
                    snNeedScanforExternalReferences = False
                End If
            Else
                Tipper.SetToolTip(chboxBar, "Mostra l'andamento dell'operazione in corso.")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fixes the form at 600 by 360 and lets LayoutManager place it near the top, centred
    ''' horizontally. It then applies the color fields and starts with the action buttons disabled.
    ''' </summary>
    Public Sub InizializzaLayout()
        Dim optimizer As New LayoutManager
        Me.Width = 600
        Me.Height = 360
        Me.Top = optimizer.PlaceControlNearTheTop(Me.Height)
        Me.Left = optimizer.CenterFormHorizontal(Me.Width)
        Me.BackColor = colorArea
        Me.ForeColor = colorText

        btnCancel.Backcolor = colorArea
        btnCancel.BorderColor = colorArea

        btnGo.Backcolor = colorArea
        btnGo.BorderColor = colorArea

        DisabilitaControlli()

        lblMain.Resize()
        lblStatus.Resize()
        lblStatus.Top = lblMain.Top + lblMain.Height + 5

        ImpostaToolTips()
        ImpostaMenuDestro()

    End Sub

    ''' <summary>
    ''' Runs on bwMaster's thread at startup and on the UI thread from the game-folder menu. It
    ''' stops the process if the found version is below the required one, unless it is the demo. It
    ''' then tries to make the game folder writable, creates the service folder and refreshes the
    ''' file lists.
    ''' </summary>
    Private Sub InizializzaSistema()
        'Checks game version and prepares the working folder

        If fifaManager.GameVersionFor > fifaManager.GameVersionOn Then
            ' The enum values are compared by size, so any found version equal to or above
            ' GameVersionFor passes this check.
            If fifaManager.GameVersionOn <> FifaManager.GameVersions.Fifa11Demo Then
                MostraMessaggio(3, "")
                Application.Exit()
                End
            End If
        End If

        'Checks write access to game files
        If System.IO.Directory.Exists(fifaManager.GamePath) Then
            If manager.IsReadOnly(fifaManager.GamePath) = True Then
                If manager.ChangeAttributes(fifaManager.GamePath) = False Then
                    MostraMessaggio(53, "")
                    End
                End If
            Else
                If manager.IsReadOnly(fifaManager.GamePath & "\Game\data" & fifaManager.LastBigFileID & ".big") = True Then
                    If manager.ChangeAttributes(fifaManager.GamePath) = False Then
                        MostraMessaggio(54, "")
                        End
                    End If
                End If
            End If
        End If

        ' Service folder for the text lists. It is created here and deleted again by
        ' ChiudiApplicazione.
        fifaManager.ServicePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\alveNix"
        If System.IO.Directory.Exists(fifaManager.ServicePath) = False Then System.IO.Directory.CreateDirectory(fifaManager.ServicePath)

        'Updates files list
        EstraiListaFiles()

    End Sub


#End Region

#Region "Errors"

    ''' <summary>
    ''' Handles exceptions on the UI thread by showing them in a blocking i68MsgBox and then asking
    ''' the application to exit.
    ''' </summary>
    Private Shared Sub IntercettaErroriINThread(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        'La procedura è statica proprio perchè ogni thread creato(in Windows form) è individualmente
        'responsabile dell'intercettazione delle proprie eccezzioni. Non è possibile intercettare eccezioni
        'lanciate in un thread diverso da quello principale.
        Dim ErrDetail As New i68MsgBox(DialogStyle.BlockingError, "Unhandled exception detected.", e.Exception.Message)
        ErrDetail.ShowDialog()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Runs for unhandled exceptions on any thread, including the worker threads. The runtime ends
    ''' the process after this event anyway, so this message is the last place the details appear.
    ''' </summary>
    Private Shared Sub IntercettaErroriOUTThread(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        'This one is accessory, but can catch errors outside main thread
        MsgBox(e.ExceptionObject.ToString, MsgBoxStyle.Information, "Unhandled exception detected.")
        Application.Exit()
    End Sub

#End Region

#End Region

#Region "MessageBox"

    ''' <summary>
    ''' Maps a code to a dialog style, heading and body, shows them modally in an i68MsgBox and
    ''' returns its DialogResult. Codes 0–29 and 90–99 match directly, while 40–59 and 70–79 are
    ''' matched after subtracting the range start, so 52 selects case 12 and 45 case 5. A code with
    ''' no case still shows a dialog with the default style and empty texts.
    ''' </summary>
    Public Function MostraMessaggio(ByVal MsgCode As Integer, Optional ByVal InfoString As String = "")
        'Displays messages
        Dim DlgStd As i68MsgBox.DialogStyle = Nothing
        Dim MsgHead As String = "", MsgBody As String = ""
        Select Case MsgCode
            Case 0 To 29 'Programs messages
                Select Case MsgCode
                    Case 0
                        DlgStd = DialogStyle.BlockingError
                        MsgHead = "Unsupported SO"
                        MsgBody = "Your OS is not supported:"
                        MsgBody = MsgBody & vbCrLf & "application can't run."
                    Case 1
                        DlgStd = DialogStyle.QuestionYN
                        MsgHead = "Unsupported SO"
                        MsgBody = "Application can run, but has not been"
                        MsgBody = MsgBody & vbCrLf & "tested and operations may fail."
                        MsgBody = MsgBody & vbCrLf & "Do you want to continue?"
                    Case 2
                        DlgStd = DialogStyle.BlockingError
                        MsgHead = "EASport Fifa main files not found."
                        MsgBody = "Any version of the game appears"
                        MsgBody = MsgBody & vbCrLf & "to be installed on this system:"
                        MsgBody = MsgBody & vbCrLf & "application can't run."
                    Case 3
                        DlgStd = DialogStyle.BlockingError
                        MsgHead = "Unsupported Game Version"
                        MsgBody = "Sorry, but this application support only"
                        MsgBody = MsgBody & vbCrLf & "FIFA11 NG game versions (demo too)!"
                        MsgBody = MsgBody & vbCrLf & "Can't run."
                    Case 4
                        DlgStd = DialogStyle.Information
                        MsgHead = "EASport Fifa11 main files not found."
                        MsgBody = "If the game is actually installed"
                        MsgBody = MsgBody & vbCrLf & "on this system, you have to search"
                        MsgBody = MsgBody & vbCrLf & "main folder manually!"
                    Case 5
                        DlgStd = DialogStyle.Information
                        MsgHead = "Exe file not found in the given path."
                        MsgBody = "If the game is actually installed"
                        MsgBody = MsgBody & vbCrLf & "on this system, you have to search"
                        MsgBody = MsgBody & vbCrLf & "main folder again!"
                    Case 10
                        DlgStd = DialogStyle.QuestionYN
                        MsgHead = "Exit command received."
                        MsgBody = "ESC or END key was pressed:"
                        MsgBody = MsgBody & vbCrLf & "do you really want to quit application?"
                    Case 11
                        DlgStd = DialogStyle.QuestionYN
                        MsgHead = "Exit command received."
                        MsgBody = "ESC or END key was pressed:"
                        MsgBody = MsgBody & vbCrLf & "do you really want to abort operation?"
                    Case 12
                        DlgStd = DialogStyle.QuestionYN
                        MsgHead = "Error loading application."
                        MsgBody = "Configuration file missing or corrupted:"
                        MsgBody = MsgBody & vbCrLf & "do you want to continue?"


                    Case 13
                        DlgStd = DialogStyle.QuestionYNC
                        MsgHead = "Quit command received."
                        MsgBody = "Job was not completed yet:"
                        MsgBody = MsgBody & vbCrLf & "do you really want to exit program?"

                    Case 14
                        DlgStd = DialogStyle.Information
                        MsgHead = "Error removing working path."
                        MsgBody = "Working folder seems to be occuped "
                        MsgBody = MsgBody & vbCrLf & "by another task. Delete manually or"
                        MsgBody = MsgBody & vbCrLf & "close open windows before running. "

                    Case 18
                        DlgStd = DialogStyle.QuestionYNC
                        MsgHead = "Unsaved data changes."
                        MsgBody = "Exiting application now,"
                        MsgBody = MsgBody & vbCrLf & "you'll lose your work:"
                        MsgBody = MsgBody & vbCrLf & "do you want to save changes?"
                    Case 19
                        DlgStd = DialogStyle.Information
                        MsgHead = "Background operation detected."
                        MsgBody = "You can't close application"
                        MsgBody = MsgBody & vbCrLf & "until the process is terminated!"

                End Select
            Case 40 To 59
                Select Case MsgCode - 40
                    Case 0
                        DlgStd = DialogStyle.ExceptionYNC
                        MsgHead = "Backup directory already present."
                        MsgBody = "Operation will overwrite all existing bakfiles:"
                        MsgBody = MsgBody & vbCrLf & "press NO button to skip, CANC to abort."
                        MsgBody = MsgBody & vbCrLf & "Continuing with the backup procedure?"
                    Case 1
                        DlgStd = DialogStyle.QuestionYNC
                        MsgHead = "Restore command received."
                        MsgBody = "Operation will overwrite your current files:"
                        MsgBody = MsgBody & vbCrLf & "with the application backup copy."
                        MsgBody = MsgBody & vbCrLf & "Continuing with the restore procedure?"
                    Case 2
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Backup directory not found."
                        MsgBody = "If you have already used application without skipping"
                        MsgBody = MsgBody & vbCrLf & "backup operations, check if you have not "
                        MsgBody = MsgBody & vbCrLf & "deleted or moved. Can't perform command."
                    Case 3
                        DlgStd = DialogStyle.QuestionYNC
                        MsgHead = "Regeneration procedure requested."
                        MsgBody = "Operation will rebuild all your BH files"
                        MsgBody = MsgBody & vbCrLf & "fixing game from patching errors and"
                        MsgBody = MsgBody & vbCrLf & "avoiding most of the crashes, continue?"
                    Case 4
                        DlgStd = DialogStyle.Alert
                        ' InfoString appears only in the headings of codes 44, 46, 47 and 49.
                        MsgHead = InfoString & " not found."
                        MsgBody = "Application was unable to find requested file:"
                        MsgBody = MsgBody & vbCrLf & "you must restore correct .big files set, first."
                        MsgBody = MsgBody & vbCrLf & "Can't apply patch!"
                    Case 5
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error detected searching in your .big files"
                        MsgBody = "Application was unable to complete work:"
                        MsgBody = MsgBody & vbCrLf & "you must restore correct data set, first."
                        MsgBody = MsgBody & vbCrLf & "Can't apply patch!"
                    Case 6
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error detected copying " & InfoString
                        MsgBody = "Application was unable to complete work:"
                        MsgBody = MsgBody & vbCrLf & "could be an error occurred extracting files."
                        MsgBody = MsgBody & vbCrLf & "Try to restore correct .big files first."
                    Case 7
                        DlgStd = DialogStyle.Information
                        MsgHead = "Error detected restoring " & InfoString & "."
                        MsgBody = "If you have already run application"
                        MsgBody = MsgBody & vbCrLf & "without skipping backup operations, check"
                        MsgBody = MsgBody & vbCrLf & "if you have not deleted or moved this file."
                    Case 8
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error occured re-importing files."
                        MsgBody = "Application was unable to complete work:"
                        MsgBody = MsgBody & vbCrLf & "If you experiment problems playing the game"
                        MsgBody = MsgBody & vbCrLf & "you must supply a correct .big files set."
                        MsgBody = MsgBody & vbCrLf & "After, retry to run restore procedure."
                    Case 9
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error importing " & InfoString & "."
                        MsgBody = "Application was unable to complete work."
                        MsgBody = MsgBody & vbCrLf & "Run restore command, regenerate BH files"
                        MsgBody = MsgBody & vbCrLf & "and then try to execute program again. "
                    Case 10
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error creating new .big file."
                        MsgBody = "A problem occured during I/O operation:"
                        MsgBody = MsgBody & vbCrLf & "run restore command, regenerate BH files"
                        MsgBody = MsgBody & vbCrLf & "and then try to execute program again. "


                    Case 12
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error accessing data."
                        MsgBody = "A problem occured during I/O operation:"
                        MsgBody = MsgBody & vbCrLf & "could be a generic write-protection error."
                        MsgBody = MsgBody & vbCrLf & "Verify that the destination directory/files wasn't read only."
                    Case 13
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Write test failed."
                        MsgBody = "Fifa main path appears to be read-only."
                        MsgBody = MsgBody & vbCrLf & "Check file's attributes and make all writable"
                        MsgBody = MsgBody & vbCrLf & "or application shall not apply any changes."
                    Case 14
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Write test failed."
                        MsgBody = "Fifa main files appear to be read-only."
                        MsgBody = MsgBody & vbCrLf & "Check file's attributes and make all writable"
                        MsgBody = MsgBody & vbCrLf & "or application shall not apply any changes."
                End Select
            Case 70 To 79
                Select Case MsgCode - 70
                    Case 0
                        DlgStd = DialogStyle.Information
                        MsgHead = "Error loading data."
                        MsgBody = "The file you tried to open"
                        MsgBody = MsgBody & vbCrLf & "seems to be corrupted or incompatible."
                        MsgBody = MsgBody & vbCrLf & "Can't perform operation."
                    Case 1
                        DlgStd = DialogStyle.Information
                        MsgHead = "Error loading data."
                        MsgBody = "The database you tried to open"
                        MsgBody = MsgBody & vbCrLf & "seems to be corrupted or incompatible."
                        MsgBody = MsgBody & vbCrLf & "Can't perform operation."
                    Case 2
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error saving data."
                        MsgBody = "An unmanaged error occured:"
                        MsgBody = MsgBody & vbCrLf & "could be a generic violation of data integrity."
                        MsgBody = MsgBody & vbCrLf & "Verify your changes and retry, data was unsaved."
                    Case 3
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Error saving data."
                        MsgBody = "A problem occured during operation:"
                        MsgBody = MsgBody & vbCrLf & "could be a generic output error."
                        MsgBody = MsgBody & vbCrLf & "Verify that the destination file wasn't read only or still open."
                    Case 4
                        DlgStd = DialogStyle.QuestionYNC
                        MsgHead = "Restore DB command received."
                        MsgBody = "Your current db will be overwritten"
                        MsgBody = MsgBody & vbCrLf & "with the AgeTrasformer backup copy, continue?"
                    Case 5
                        DlgStd = DialogStyle.Alert
                        MsgHead = "Backup file not found."
                        MsgBody = "If you have already used AgeTrasformer"
                        MsgBody = MsgBody & vbCrLf & "check if you have not deleted or moved"
                        MsgBody = MsgBody & vbCrLf & "'fifa.db.i68AT'. Can't perform operation."
                End Select
            Case 90 To 99 'i68Games messages
                Select Case MsgCode
                    Case 90
                        DlgStd = DialogStyle.Information
                        MsgHead = "Foxy's error..."
                        MsgBody = "If you chose a ZERO spread..."
                        MsgBody = MsgBody & vbCrLf & "what ever we do?"
                        MsgBody = MsgBody & vbCrLf & "Change the spread and try again!"
                End Select
        End Select

        ' ShowDialog blocks the calling thread until the user closes the box. That includes worker
        ' threads that call this on errors.
        Dim ErrDetail As New i68MsgBox(DlgStd, MsgHead, MsgBody)
        ErrDetail.ShowDialog()
        Return ErrDetail.DialogResult
    End Function

#End Region

#Region "Information"

    ''' <summary>
    ''' Show returns at once, so the information window stays open beside this form.
    ''' </summary>
    Private Sub mnuDxInfo_Click(sender As Object, e As EventArgs) Handles mnuDxInfo.Click
        Informer.Show()
    End Sub

#End Region

#Region "Links"

    ''' <summary>
    ''' Closes at once through ChiudiApplicazione, without the confirmation or the bwMaster pause
    ''' that btnCancel_Click uses.
    ''' </summary>
    Private Sub mnuDxExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDxExit.Click
        ChiudiApplicazione()
    End Sub

    ''' <summary>
    ''' Each link item creates its own SystemManager and passes a fixed address to ShowWebPage.
    ''' </summary>
    Private Sub mnuDxLinksFMania_Click(sender As Object, e As EventArgs) Handles mnuDxLinksFMania.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://www.fifamania.it/")

    End Sub

    Private Sub mnuDxLinksFManiaForum_Click(sender As Object, e As EventArgs) Handles mnuDxLinksFManiaForum.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://italia.soccergaming.com/forum/index.php?showforum=163")

    End Sub
    Private Sub mnuDxLinksFifaMaster_Click(sender As Object, e As EventArgs) Handles mnuDxLinksFifaMaster.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://www.fifa-master.com/")

    End Sub
    Private Sub mnuDxLinksFifasoccer_Click(sender As Object, e As EventArgs) Handles mnuDxLinksFifasoccer.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://www.fifasoccer.ru/en")
    End Sub

    Private Sub mnuDxLinksRSSSF_Click(sender As Object, e As EventArgs) Handles mnuDxLinksRSSSF.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://www.rsssf.com/nersssf.html")
    End Sub
    Private Sub mnuDxLinksSGForum_Click(sender As Object, e As EventArgs) Handles mnuDxLinksSGForum.Click
        Dim gestore As New SystemManager
        gestore.ShowWebPage("http://www.soccergaming.com/forums/forumdisplay.php?f=239")
    End Sub

#End Region

#Region "Game Folder"


    ''' <summary>
    ''' Lets the user pick the game folder again and reruns InizializzaSistema on the UI thread, so
    ''' its checks can still end the process. A cancelled dialog keeps the current path. lblMain is
    ''' rewritten from scratch, which drops the OS line shown at load.
    ''' </summary>
    Private Sub mnuDxGameFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDxGameFolder.Click

        CercaPercorsoPrincipale()
        InizializzaSistema()

        lblMain.Text = "FIFA " & fifaManager.GameVersionOn & " found at" & vbCrLf & fifaManager.GamePath
        lblMain.Refresh()
        AggiornaSegnalazioniStato()

    End Sub

#End Region

End Class
