Imports System.Linq
Imports System.Threading
Imports alveNix

''' <summary>
''' The Regenerator's jobs, run through its own handlers on a copy of the stand-in game folder.
''' The working folder lands in My Documents, so the test command points HOME at a temporary folder.
''' </summary>
Public Class RegeneratorTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder in the temp directory, made unique by a GUID. xUnit
    ''' creates a new instance for each test, so tests never share game files.
    ''' </summary>
    Private ReadOnly game As String = Path.Combine(Path.GetTempPath(), "alveNixGame" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' One Regenerator per test, disposed in Dispose.
    ''' </summary>
    Private ReadOnly form As New Regenerator
    ''' <summary>
    ''' Goes four folders up from the test binary's folder to the stubs folder, which holds the
    ''' sample game and the xdg-open used by the links test.
    ''' </summary>
    Private Shared ReadOnly stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))

    ''' <summary>
    ''' The inner quotes keep paths that contain spaces as single cp arguments, and WaitForExit
    ''' makes the copy finish before any test body runs.
    ''' </summary>
    Public Sub New()
        'cp keeps the folder's "game" link to "Game"
        Process.Start("cp", "-a """ & Path.Combine(stubs, "FifaGame") & """ """ & game & """").WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is disposed before its game folder is deleted. Delete with True removes the
        ' copied tree recursively.
        form.Dispose()
        Directory.Delete(game, True)
    End Sub

    Private Function Run(ByVal name As String, ParamArray args As Object()) As Object
        ' Delegates to the reflection helper so the form's private handlers can be called by name.
        Return LordaRoTests.Run(form, name, args)
    End Function

    Private Function GameFile(ByVal name As String) As String
        Return Path.Combine(game, "Game", name)
    End Function

    ''' <summary>
    ''' A .bh is 8 header bytes plus 12 per record, so 3 records give 44 bytes. Only byte 7, the low
    ''' byte of the big-endian count, is read, which holds while the count stays under 256.
    ''' </summary>
    Private Shared Function RecordCount(ByVal bhFile As String) As Integer
        Dim bh As Byte() = File.ReadAllBytes(bhFile)
        Assert.Equal(bh.Length, 8 + 12 * bh(7))
        Return bh(7)
    End Function

    ''' <summary>
    ''' What the start does once the game folder is known: the background open job, then its completion.
    ''' </summary>
    Private Sub OpenSystem()
        ' Sets the manager as its constructor would after finding an installation, without
        ' touching the registry.
        form.fifaManager.GameVersionFor = FifaManager.GameVersions.Fifa11
        form.fifaManager.GameVersionOn = FifaManager.GameVersions.Fifa11
        form.fifaManager.GamePath = game
        ' The copy has data0.big and data2.big but no data1.big, so the scan returns 2.
        form.fifaManager.LastBigFileID = form.fifaManager.FindLastBigFile()
        ' The background job's body runs on the test thread. Its completion handler is then called
        ' by hand with the result "SistemaAperto", the value a BackgroundWorker would otherwise
        ' deliver.
        Run("InizializzaSistema")
        Run("bwMaster_RunWorkerCompleted", form.bwMaster, New ComponentModel.RunWorkerCompletedEventArgs("SistemaAperto", Nothing, False))
    End Sub

    <Fact>
    Public Sub Start_TheOpenJobWritesOneListPerArchiveAndGetsReady()
        OpenSystem()
        Dim workingPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "alveNix")
        ' Each list holds normalised names, in lower case with "/", in archive order. data1 has no
        ' archive, so it gets no list.
        Assert.Equal({"data/ui/flag.png", "data/sceneassets/ball.rx3", "data/audio/crowd.sbr"}, File.ReadAllLines(Path.Combine(workingPath, "data0.txt")))
        Assert.Equal({"data/ui/flag.png", "data/fonts/main.ttf"}, File.ReadAllLines(Path.Combine(workingPath, "data2.txt")))
        Assert.False(File.Exists(Path.Combine(workingPath, "data1.txt")))
        Assert.StartsWith("System open.", form.lblMain.Text)
        Assert.True(form.btnGo.Enabled)
    End Sub

    <Fact>
    Public Sub Go_RebuildsEveryBhAndDropsTheLooseFileFromTheHighestArchive()
        OpenSystem()
        Run("btnGo_Click", form.btnGo, EventArgs.Empty)
        Assert.StartsWith("Process done succesfully.", form.lblMain.Text)
        Assert.Equal(3, RecordCount(GameFile("data0.bh")))
        Assert.Equal(1, RecordCount(GameFile("data2.bh")))
        Assert.False(File.Exists(GameFile("data1.bh")))
    End Sub

    <Fact>
    Public Sub CheckBox_SwitchesTheModeAndGoThenKeepsEveryEntry()
        OpenSystem()
        ' Unchecking switches to the mode that ignores loose files, so after Go data2 keeps both
        ' of its records.
        form.chboxBar.Checked = False
        Assert.Equal("Ignore all edited files stored directly in folders", form.chboxBar.Text)
        Run("btnGo_Click", form.btnGo, EventArgs.Empty)
        Assert.Equal(2, RecordCount(GameFile("data2.bh")))
        form.chboxBar.Checked = True
        Assert.Equal("Take care of edited files stored directly in folders", form.chboxBar.Text)
    End Sub

    <Fact>
    Public Sub Flag_SwitchesTextsMenusAndFlagBetweenEnglishAndItalian()
        ' The old flag image is kept so the swap can be checked by reference.
        Dim englishFlag As Image = form.btnFlag.BackgroundImage
        ' Two clicks make a round trip: Italian first, then English again.
        Run("btnFlag_Click", form.btnFlag, EventArgs.Empty)
        Assert.Equal("Informazioni", form.mnuDxInfo.Text)
        Assert.Equal("Click per cambiare modo di rigenerare...", form.lblDescriptor.Text)
        Assert.NotSame(englishFlag, form.btnFlag.BackgroundImage)
        Run("btnFlag_Click", form.btnFlag, EventArgs.Empty)
        Assert.Equal("Set main Game folder", form.mnuDxGameFolder.Text)
        Assert.Equal("Click to change the program behavior...", form.lblDescriptor.Text)
    End Sub

    <Fact>
    Public Sub Info_OpensTheInformerWhichEscCloses()
        Run("mnuDxInfo_Click", form.mnuDxInfo, EventArgs.Empty)
        ' The Informer is found through Application.OpenForms, and Single also proves that exactly
        ' one was opened.
        Dim info As Informer = Application.OpenForms.OfType(Of Informer)().Single()
        ' Controls(0) is the bevel box and its Controls(0) is the label, in the order Informer's
        ' constructor adds them.
        Assert.StartsWith("alveNix" & vbCrLf & "version 1.0", info.Controls(0).Controls(0).Text)
        LordaRoTests.Run(info, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        Assert.Empty(Application.OpenForms.OfType(Of Informer)())
    End Sub

    <Fact>
    Public Sub GameFolder_AfterBrowsingRebuildsTheListsAndShowsThePath()
        OpenSystem()
        Dim workingPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "alveNix")
        ' Deleting data2.txt lets the test see that browsing rebuilds the lists.
        File.Delete(Path.Combine(workingPath, "data2.txt"))
        'The folder browser is cancelled as soon as it shows; GamePath then stays as it was
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        ' Each tick cancels every open form except the main window, which ends the modal browser
        ' the handler shows.
        AddHandler closer.Tick, Sub()
                                    For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        dialog.DialogResult = DialogResult.Cancel
                                    Next
                                End Sub
        closer.Start()
        Run("mnuDxGameFolder_Click", form.mnuDxGameFolder, EventArgs.Empty)
        ' The handler returns only after the browser has closed, so the timer can be disposed
        ' here.
        closer.Dispose()
        Assert.True(File.Exists(Path.Combine(workingPath, "data2.txt")))
        ' The label shows the unchanged path, because a cancelled browse keeps GamePath.
        Assert.Equal("FIFA 11 found at" & vbCrLf & game, form.lblMain.Text)
    End Sub

    <Fact>
    Public Sub Links_EachEntryOpensItsPageInTheBrowser()
        Dim log As String = Path.Combine(game, "xdg-open.log")
        ' XDG_OPEN_LOG names the log the stubs' xdg-open is expected to fill. Putting stubs first
        ' on PATH makes the Unix branch of ShowWebPage start that xdg-open.
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Environment.SetEnvironmentVariable("PATH", stubs & ":" & Environment.GetEnvironmentVariable("PATH"))
        For Each entry As ToolStripItem In form.mnuDxLinks.DropDownItems
            entry.PerformClick()
        Next
        ' The started processes are not awaited, so the loop polls for up to 10 seconds until the
        ' log has six lines, one per menu entry.
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until File.Exists(log) AndAlso File.ReadAllLines(log).Length = 6 OrElse Date.Now > deadline
            Thread.Sleep(100)
        Loop
        ' The lines are sorted ordinally because the processes may write in any order.
        Assert.Equal({"http://italia.soccergaming.com/forum/index.php?showforum=163", "http://www.fifa-master.com/",
                      "http://www.fifamania.it/", "http://www.fifasoccer.ru/en", "http://www.rsssf.com/nersssf.html",
                      "http://www.soccergaming.com/forums/forumdisplay.php?f=239"}, File.ReadAllLines(log).OrderBy(Function(l) l, StringComparer.Ordinal).ToArray())
    End Sub

    <Fact>
    Public Sub Exit_DeletesTheWorkingFolderAndClosesTheWindow()
        OpenSystem()
        ' Cancel must disable itself at once while the window closes later. The loop pumps
        ' messages for up to 15 seconds until the form is disposed.
        Run("btnCancel_Click", form.btnCancel, EventArgs.Empty)
        Assert.False(form.btnCancel.Enabled)
        Dim deadline As Date = Date.Now.AddSeconds(15)
        Do Until form.IsDisposed OrElse Date.Now > deadline
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        Assert.True(form.IsDisposed)
        ' The working folder must be gone once the form has closed.
        Assert.False(Directory.Exists(form.fifaManager.ServicePath))
    End Sub

    <Fact>
    Public Sub Worker_BhHoldsTheNameHashOffsetAndSizeOfEachEntryInArchiveOrder()
        ' The worker is used on its own, and FifaPath with CurrentBigFile is all GenerateBHFile
        ' needs.
        Dim worker As New FifaFSWorker With {.FifaPath = game, .CurrentBigFile = "data0"}
        worker.GenerateBHFile()
        Dim bh As Byte() = File.ReadAllBytes(GameFile("data0.bh"))
        Assert.Equal("BHVC", Text.Encoding.ASCII.GetString(bh, 0, 4))
        'FNV-1 of "data/ui/flag.png", then the entry's offset 104 and size 13, then the next entry
        Assert.Equal(New Byte() {0, 0, 0, 3, &H9C, &HB, &HE, &H2C, 0, 0, 0, 104, 0, 0, 0, 13, &H1C, &H62, &H2A, &HE6}, bh.Skip(4).Take(20).ToArray())
        ' data0 has three entries, so the file is 8 + 3 × 12 = 44 bytes.
        Assert.Equal(8 + 3 * 12, bh.Length)
    End Sub

    <Fact>
    Public Sub Worker_DeleteRemovesOnlyThatRecordAndLeavesABhWithoutItAsItIs()
        Dim worker As New FifaFSWorker With {.FifaPath = game, .CurrentBigFile = "data0"}
        worker.GenerateBHFile()
        Dim before As Byte() = File.ReadAllBytes(GameFile("data0.bh"))
        ' A name not in the archive matches no record's hash, so the file must stay the same byte
        ' for byte.
        worker.WorkingFile = "data/none.txt"
        worker.DeleteBHReference()
        Assert.Equal(before, File.ReadAllBytes(GameFile("data0.bh")))

        worker.WorkingFile = "data/sceneassets/ball.rx3"
        ' Removing the second of three records: byte 7 goes from 3 to 2. Apart from that byte, the
        ' new file must equal the old bytes 0 to 6, then the first record (bytes 8 to 19), then
        ' the third (bytes 32 onward).
        worker.DeleteBHReference()
        Dim after As Byte() = File.ReadAllBytes(GameFile("data0.bh"))
        Assert.Equal(2, after(7))
        Assert.Equal(before.Take(7).Concat(before.Skip(8).Take(12)).Concat(before.Skip(32)), after.Take(7).Concat(after.Skip(8)))
    End Sub

    <Fact>
    Public Sub CercaFile_GivesTheHighestArchiveListingTheFileOrMinusOne()
        OpenSystem()
        ' CercaFile takes a backslash path in any case and returns the highest archive whose list
        ' holds it. flag.png is in data0 and data2, giving 2; ball.rx3 is only in data0, giving 0;
        ' a name in no list gives -1.
        Assert.Equal(2, Run("CercaFile", "data\UI\flag.png"))
        Assert.Equal(0, Run("CercaFile", "data\sceneassets\ball.rx3"))
        Assert.Equal(-1, Run("CercaFile", "fifa.exe"))
    End Sub

    <Fact>
    Public Sub FifaManager_FindsTheGameThroughTheRegistryAndTheLastArchiveAcrossAGap()
        ' The registry key and value that the FifaManager constructor reads.
        Const key As String = "HKEY_LOCAL_MACHINE\SOFTWARE\EA Sports\FIFA 11"
        Try
            Microsoft.Win32.Registry.SetValue(key, "Install Dir", game)
            Dim found As New FifaManager
            Assert.Equal(FifaManager.GameVersions.Fifa11, found.GameVersionOn)
            Assert.Equal(game, found.GamePath)
            Assert.Equal(2, found.LastBigFileID)

            ' Pointing the value at the Game folder itself leaves no fifa.exe where the
            ' constructor looks, so GameVersionOn stays 0.
            Microsoft.Win32.Registry.SetValue(key, "Install Dir", Path.Combine(game, "Game"))
            Assert.Equal(0, CInt(New FifaManager().GameVersionOn))
        Finally
            ' Deleting the subtree in Finally removes the key even if an assertion fails. False
            ' stops a missing key from throwing.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\EA Sports", False)
        End Try
        ' With no key, GetValue returns Nothing, so no installation is recorded.
        Assert.Equal(0, CInt(New FifaManager().GameVersionOn))
    End Sub

    <Fact>
    Public Sub SystemManager_NamesOnlyWindowsVersionsListsFilesInSubfoldersAndClearsReadOnly()
        ' The test host is none of the three named Windows versions, so the raw VersionString
        ' comes back.
        Assert.Equal(Environment.OSVersion.VersionString, New SystemManager().GetOSVersion())
        Dim files As New List(Of String)
        Dim manager As New SystemManager
        manager.SearchPathFiles(Path.Combine(game, "Game"), files)
        Assert.Contains(GameFile(Path.Combine("data", "ui", "flag.png")), files)
        ' Four files are found under Game, subfolders included.
        Assert.Equal(4, files.Count)

        ' One archive is made read-only, so ChangeAttributes on the whole copy must reach it
        ' through the recursive file list.
        File.SetAttributes(GameFile("data2.big"), FileAttributes.ReadOnly)
        Assert.True(manager.IsReadOnly(GameFile("data2.big")))
        Assert.True(manager.ChangeAttributes(game))
        Assert.False(manager.IsReadOnly(GameFile("data2.big")))
    End Sub

End Class
