''' <summary>
''' Tests the pull side. ExploreReceiveForm browses a device folder by folder, queues files and
''' whole folders, deletes on the device and sizes folders, and TransferForm pulls the queue into
''' local folders and lists failures on SettingForm's log page. Browse and Pull are the shared entry
''' points. Both work on the default My.Forms instances, and each test closes them at its end.
''' </summary>
Public Class ReceiveTests
    ''' <summary>
    ''' Shows the browser at the device root and double-clicks each named folder in turn, so the
    ''' folders must be given from the root downwards.
    ''' </summary>
    Private Function Browse(serial As String, ParamArray folders() As String) As ExploreReceiveForm
        Dim explorer As ExploreReceiveForm = My.Forms.ExploreReceiveForm
        explorer.deviceSerial = serial
        explorer.Show()
        For Each folder As String In folders
            explorer.FolderList.SelectedItem = folder
            Run(explorer, "FolderList_DoubleClick")
        Next
        Return explorer
    End Function

    ' Queues "device file|local file" rows in TransferForm, as ExploreReceiveForm's Start does, and
    ' starts the pull.
    Private Function Pull(totalKiB As Integer, ParamArray rows() As String) As TransferForm
        Dim transfer As TransferForm = My.Forms.TransferForm
        For Each row As String In rows
            transfer.DGV1.Rows.Add()
            transfer.DGV1(0, transfer.DGV1.Rows.Count - 1).Value = row.Split("|")(0)
            transfer.DGV1(0, transfer.DGV1.Rows.Count - 1).ToolTipText = row.Split("|")(1)
        Next
        ' The bar counts KiB, and the caller supplies the total itself.
        transfer.ProgressBar2.Maximum = totalKiB
        transfer.filesCount = rows.Length
        transfer.deviceSerial = "SER1"
        ' The tag and the rows are set before Show, because showing TransferForm starts the work.
        My.Forms.StartForm.Tag = "Pull"
        transfer.Show()
        Return transfer
    End Function

    <Fact>
    Sub BrowsingAddsFilesAndWholeFoldersToTheQueue()
        Prepare()
        Device("SER1", "sdcard/Music/a song.mp3", "sdcard/Music/Sub/b.mp3", "sdcard/Music/Sub/Deeper/c.mp3")
        Dim explorer As ExploreReceiveForm = Browse("SER1")
        explorer.FolderList.SelectedItem = "sdcard"
        ' Setting the menu's Tag to a list's Name stands for opening the menu over that list, and
        ' the items then act on that list's selection.
        explorer.ContextMenuStrip1.Tag = explorer.FolderList.Name
        explorer.AddToolStripMenuItem.PerformClick()
        ' An entry is "current path|path below it". The current path is empty at the root, hence
        ' the leading "|". Finding c.mp3 two folders deep shows that adding a folder walks it
        ' recursively.
        Assert.Contains("|sdcard/Music/Sub/Deeper/c.mp3", explorer.ChoosedList.Items.Cast(Of String))
        explorer.ChoosedList.Items.Clear()
        Browse("SER1", "sdcard", "Music")
        Assert.Equal("sdcard/Music/", explorer.PathBox.Text)
        ' Inside a folder, "..." is listed first to go back up.
        Assert.Equal({"...", "Sub"}, explorer.FolderList.Items.Cast(Of String))
        Assert.Equal({"a song.mp3"}, explorer.FileList.Items.Cast(Of String))

        explorer.FileList.SelectedIndex = 0
        explorer.ContextMenuStrip1.Tag = explorer.FileList.Name
        explorer.AddToolStripMenuItem.PerformClick()
        explorer.FolderList.SelectedItem = "Sub"
        explorer.ContextMenuStrip1.Tag = explorer.FolderList.Name
        explorer.AddToolStripMenuItem.PerformClick()
        ' A file adds its own name, and a folder adds every file below it prefixed with the
        ' folder's name.
        Assert.Equal({"sdcard/Music/|a song.mp3", "sdcard/Music/|Sub/b.mp3", "sdcard/Music/|Sub/Deeper/c.mp3"}, explorer.ChoosedList.Items.Cast(Of String))
        explorer.ChoosedList.SelectedIndex = 1
        explorer.RemoveToolStripMenuItem.PerformClick()
        Assert.Equal(2, explorer.ChoosedList.Items.Count)

        explorer.FolderList.SelectedItem = "..."
        Run(explorer, "FolderList_DoubleClick")
        Assert.Equal("sdcard/", explorer.PathBox.Text)
        explorer.FolderList.SelectedItem = "Music"
        explorer.ContextMenuStrip1.Tag = explorer.FolderList.Name
        ' Deleting removes the folder on the device as well as from FolderList.
        explorer.DeleteToolStripMenuItem.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(Devices, "SER1/sdcard/Music")))
        Assert.Empty(explorer.FolderList.Items.Cast(Of String).Where(Function(f) f = "Music"))
        explorer.Close()
    End Sub

    <Fact>
    Sub OldDeviceThatRefusesLsPIsBrowsedWithLsF()
        Prepare()
        Device("OLD1", "sdcard/Pictures/p.jpg", "app.apk")
        ' The empty OLD1.old file makes the stub refuse ls -p, so the browser has to fall back to
        ' ls -F and still tell folders from files.
        IO.File.WriteAllText(Path.Combine(Devices, "OLD1.old"), "")
        Dim explorer As ExploreReceiveForm = Browse("OLD1")
        Assert.Equal({"sdcard"}, explorer.FolderList.Items.Cast(Of String))
        Assert.Equal({"app.apk"}, explorer.FileList.Items.Cast(Of String))
        explorer.FileList.SelectedIndex = 0
        explorer.ContextMenuStrip1.Tag = explorer.FileList.Name
        explorer.DeleteToolStripMenuItem.PerformClick()
        Assert.False(IO.File.Exists(Path.Combine(Devices, "OLD1/app.apk")))
        Browse("OLD1", "sdcard", "Pictures")
        Assert.Equal({"p.jpg"}, explorer.FileList.Items.Cast(Of String))
        explorer.FileList.SelectedIndex = 0
        explorer.ContextMenuStrip1.Tag = explorer.FileList.Name
        explorer.AddAllToolStripMenuItem.PerformClick()
        Assert.Equal({"sdcard/Pictures/|p.jpg"}, explorer.ChoosedList.Items.Cast(Of String))
        explorer.Close()
    End Sub

    <Fact>
    Sub SizeOfAFolderSumsItsFilesAndSkipsItsFolders()
        Prepare()
        Device("SER1", "sdcard/Music/a song.mp3", "sdcard/Music/Sub/b.mp3")
        Sparse(Path.Combine(Devices, "SER1/sdcard/Music/Sub/huge.bin"), 3L << 30)
        Dim explorer As ExploreReceiveForm = Browse("SER1")
        ' The two mp3 files hold their own device paths, 23 and 22 bytes long. Adding the 3 GiB
        ' file needs a Long, because it is beyond Integer's range.
        Assert.Equal(23 + 22 + (3L << 30), Run(explorer, "sizeOfElement", "sdcard/Music"))
        explorer.Close()
    End Sub

    <Fact>
    Sub TransferFormPullsEachQueuedFileIntoItsLocalSubfolder()
        Prepare()
        Device("SER1", "sdcard/Music/a song.mp3", "sdcard/Music/Sub/b.mp3")
        Dim local As String = Path.Combine(Home, "out") & "/"
        ' Each small file rounds up to 1 KiB, so the total is 2.
        Dim transfer As TransferForm = Pull(2, "sdcard/Music/a song.mp3|" & local & "Music/a song.mp3", "sdcard/Music/Sub/b.mp3|" & local & "Music/Sub/b.mp3")
        PumpUntil(Function() transfer.DGV1.Rows.Count = 0 And Not transfer.ReceiveTimer.Enabled)
        ' Neither Music nor Music/Sub exists locally beforehand, so the pull has to create them.
        ' Each file's content is its device path.
        Assert.Equal("sdcard/Music/a song.mp3", IO.File.ReadAllText(local & "Music/a song.mp3"))
        Assert.Equal("sdcard/Music/Sub/b.mp3", IO.File.ReadAllText(local & "Music/Sub/b.mp3"))
        Assert.Equal(2, transfer.ProgressBar2.Value)
        transfer.Close()
    End Sub

    <Fact>
    Sub PullsOfAHugeFileSkippedAndOfAFileThatCannotBeWrittenAreListedOnTheLogPage()
        Prepare()
        Device("SER1", "sdcard/a.txt")
        Sparse(Path.Combine(Devices, "SER1/sdcard/huge.bin"), 3L << 30)
        ' At 20000 bytes a second the stub copies 2000 bytes every 100 ms, so the 3 GiB file is
        ' still coming when skip is pressed.
        Environment.SetEnvironmentVariable("FASTPUSH_RATE", "20000")
        Dim local As String = Path.Combine(Home, "out") & "/"
        Directory.CreateDirectory(local)
        ' A file named "taken" sits where the folder for a.txt would have to be, so that pull
        ' cannot be written.
        IO.File.WriteAllText(local & "taken", "")
        Dim shells As Integer = Running("cmd.exe")
        ' 3 << 20 KiB is the 3 GiB file, and a.txt adds 1 KiB.
        Dim transfer As TransferForm = Pull((3 << 20) + 1, "sdcard/huge.bin|" & local & "huge.bin", "sdcard/a.txt|" & local & "taken/a.txt")
        PumpUntil(Function() transfer.ProgressBar1.Value > 0)
        Dim polled As Date = Now.AddSeconds(2)
        PumpUntil(Function() Now > polled)
        ' Two seconds of progress polling may leave at most one cmd.exe more than before.
        Assert.InRange(Running("cmd.exe"), 0, shells + 1)
        transfer.skipBTN.PerformClick()
        PumpUntil(Function() My.Forms.SettingForm.Visible)
        Assert.False(IO.File.Exists(local & "huge.bin"))
        ' The skipped file and the one that could not be written are both listed, in queue order.
        Assert.Equal("sdcard/huge.bin" & vbNewLine & "sdcard/a.txt" & vbNewLine, My.Forms.SettingForm.DebugCMD.Text)
        My.Forms.SettingForm.Close()
    End Sub
End Class
