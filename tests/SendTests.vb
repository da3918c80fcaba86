Imports Microsoft.VisualBasic.ApplicationServices

Public Class SendTests
    ''' <summary>
    ''' The local source files live here, and every argument is prefixed with this folder.
    ''' </summary>
    Private ReadOnly local As String = Path.Combine(Home, "send") & "/"

    ' A start with these arguments, handed to the running instance.
    Private Function Send(ParamArray arguments() As String) As TransferForm
        Directory.CreateDirectory(local)
        For Each argument As String In arguments
            Dim file As String = local & argument.Split("|")(0)
            ' A file made by MakeLocal is kept. Any other file is created holding its own name,
            ' which the content checks rely on.
            If Not IO.File.Exists(file) Then IO.File.WriteAllText(file, argument.Split("|")(0))
        Next
        ' "b.txt|sdcard/New/" becomes "<local>b.txt|sdcard/New/", the "local file|destination"
        ' form the handler splits.
        Dim handed As New StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)(arguments.Select(Function(a) local & a).ToList()), True)
        Run(My.Application, "MyApplication_StartupNextInstance", Nothing, handed)
        Return My.Forms.TransferForm
    End Function

    Private Sub MakeLocal(name As String, size As Integer)
        Directory.CreateDirectory(local)
        IO.File.WriteAllText(local & name, New String("x"c, size))
    End Sub

    Private Sub WaitForQueue(transfer As TransferForm)
        ' The queue is done only when it is empty and SendTimer has also stopped.
        PumpUntil(Function() transfer.DGV1.Rows.Count = 0 And Not transfer.SendTimer.Enabled)
    End Sub

    Private Function OnDevice(file As String) As String
        Return Path.Combine(Devices, "SER1", file)
    End Function

    <Fact>
    Sub QueuedFilesArePushedIntoFoldersMadeLevelByLevel()
        Prepare()
        Device("SER1", "sdcard/x")
        MakeLocal("big song.mp3", 30000)
        Dim transfer As TransferForm = Send("big song.mp3|sdcard/New/Deeper/", "b.txt|sdcard/New/")
        Assert.Equal(2, transfer.filesCount)
        ' 30000 bytes give (30000 + 1023) \ 1024 = 30 KiB, and the 5-byte b.txt adds 1.
        Assert.Equal(30 + 1, transfer.ProgressBar2.Maximum)
        WaitForQueue(transfer)
        ' Neither New nor Deeper exists on the device. The stub's mkdir refuses a path whose
        ' parent is missing, so each level must be made in turn.
        Assert.Equal(30000, New FileInfo(OnDevice("sdcard/New/Deeper/big song.mp3")).Length)
        Assert.Equal("b.txt", IO.File.ReadAllText(OnDevice("sdcard/New/b.txt")))
        Assert.Equal(transfer.ProgressBar2.Maximum, transfer.ProgressBar2.Value)
        Assert.Equal("2/2", transfer.countPorgressLBL.Text)
        transfer.Close()
    End Sub

    <Fact>
    Sub ChooseAsksForADeviceFolderOnceWhenItIsKeptForTheRest()
        Prepare()
        Device("SER1", "sdcard/Music/old.mp3")
        WhenShown(Of ExploreSendForm)(Sub(explorer)
                                          For Each folder As String In {"sdcard", "Music"}
                                              explorer.FolderList.SelectedItem = folder
                                              Run(explorer, "FolderList_DoubleClick")
                                          Next
                                          explorer.selectBTN.PerformClick()
                                      End Sub)
        ' Yes keeps the chosen folder, so the second file is placed without a second browser.
        AnswerMessage(DialogResult.Yes)
        ' The third part, "Sub/", is added below the chosen folder, giving sdcard/Music/Sub/b.mp3.
        Dim transfer As TransferForm = Send("a.mp3|Choose", "b.mp3|Choose|Sub/")
        WaitForQueue(transfer)
        Assert.True(IO.File.Exists(OnDevice("sdcard/Music/a.mp3")))
        Assert.True(IO.File.Exists(OnDevice("sdcard/Music/Sub/b.mp3")))
        ' The chosen folder is recorded in recentFolders, followed by "|".
        Assert.Equal("sdcard/Music/|", My.Settings.recentFolders)
        transfer.Close()
    End Sub

    <Fact>
    Sub AutoFollowsTheExtensionRulesAndAsksWhenNoneMatches()
        Prepare()
        Device("SER1", "sdcard/x")
        My.Forms.SettingForm.Show()
        My.Forms.SettingForm.ExtensionsGrid.Rows.Add("sdcard/Music/", "mp3")
        ' Closing SettingForm saves the rule, which is stored as ".mp3".
        My.Forms.SettingForm.Close()
        Dim asked As String = ""
        WhenShown(Of ExploreSendForm)(Sub(explorer)
                                          asked = explorer.Text
                                          explorer.BackBTN.PerformClick()
                                      End Sub)
        ' "tune.MP3" must match ".mp3" despite the case. "notes.txt" matches no rule, so the
        ' browser opens with the file's name as its title, and Back leaves the file unpushed and
        ' logged.
        Dim transfer As TransferForm = Send("tune.MP3|Auto", "notes.txt|Auto")
        PumpUntil(Function() My.Forms.SettingForm.Visible)
        Assert.True(IO.File.Exists(OnDevice("sdcard/Music/tune.MP3")))
        Assert.Equal("notes.txt", asked)
        Assert.False(IO.File.Exists(OnDevice("notes.txt")))
        Assert.Equal(local & "notes.txt" & vbNewLine, My.Forms.SettingForm.DebugCMD.Text)
        My.Forms.SettingForm.Close()
    End Sub

    <Fact>
    Sub SkipDeletesThePartialCopyAndListsTheFileOnTheLogPage()
        Prepare()
        Device("SER1", "sdcard/x")
        Environment.SetEnvironmentVariable("FASTPUSH_RATE", "20000")
        ' A 3 GiB source at 20000 bytes a second is still being copied when skip is pressed.
        Sparse(local & "slow.bin", 3L << 30)
        Dim transfer As TransferForm = Send("slow.bin|sdcard/", "next.txt|sdcard/")
        ' This waits until the partial copy exists on the device and progress has moved, so skip
        ' interrupts a real copy.
        PumpUntil(Function() IO.File.Exists(OnDevice("sdcard/slow.bin")) AndAlso transfer.ProgressBar1.Value > 0)
        transfer.skipBTN.PerformClick()
        PumpUntil(Function() My.Forms.SettingForm.Visible)
        Assert.False(IO.File.Exists(OnDevice("sdcard/slow.bin")))
        Assert.True(IO.File.Exists(OnDevice("sdcard/next.txt")))
        ' Index 4 is the Log page.
        Assert.Equal(4, My.Forms.SettingForm.ComboBox1.SelectedIndex)
        Assert.Equal(local & "slow.bin" & vbNewLine, My.Forms.SettingForm.DebugCMD.Text)
        My.Forms.SettingForm.Close()
    End Sub

    <Fact>
    Sub CancelEndsTheProgramAndStopsTheAdbServer()
        Prepare()
        Device("127.0.0.1:5555")
        DeviceClass.Connect("127.0.0.1:5555")
        Environment.SetEnvironmentVariable("FASTPUSH_RATE", "20000")
        ' 400000 bytes at 20000 bytes a second take about 20 seconds, so cancel arrives mid-copy.
        MakeLocal("slow.bin", 400000)
        Dim start As StartForm = My.Forms.StartForm
        start.Show()
        Dim transfer As TransferForm = Send("slow.bin|sdcard/")
        PumpUntil(Function() transfer.ProgressBar1.Value > 0)
        transfer.cancelBTN.PerformClick()
        Assert.True(start.IsDisposed)
        ' Cancel must also stop the adb server, which clears the Wi-Fi connection.
        PumpUntil(Function() CType(DeviceClass.ConnectionCheck(), List(Of DeviceClass.device)).Count = 0)
    End Sub

    <Fact>
    Sub TransferWindowGrowsWithTheQueueAndHasACompactView()
        Prepare()
        Dim transfer As TransferForm = My.Forms.TransferForm
        transfer.Show()
        Dim height As Integer = transfer.Height
        For i As Integer = 1 To 8
            transfer.DGV1.Rows.Add("file" & i)
        Next
        ' The window grows 10 pixels per row: 8 rows give 80, and 7 rows give 70.
        Assert.Equal(80 + transfer.DGV1.Top + 100, transfer.Height)
        transfer.DGV1.Rows.RemoveAt(0)
        Assert.Equal(70 + transfer.DGV1.Top + 100, transfer.Height)
        Run(transfer, "progressBar2_Click")
        ' The first click shrinks the window to the overall bar and hides the per-file bar. The
        ' second click restores the height for the current rows.
        Assert.Equal(transfer.ProgressBar2.Height + 20, transfer.Height)
        Assert.False(transfer.ProgressBar1.Visible)
        Run(transfer, "progressBar2_Click")
        Assert.Equal(70 + transfer.DGV1.Top + 100, transfer.Height)
        transfer.Close()
    End Sub
End Class
