Public Class ReceiveTests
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

    <Fact>
    Sub BrowsingAddsFilesAndWholeFoldersToTheQueue()
        Prepare()
        Device("SER1", "sdcard/Music/a song.mp3", "sdcard/Music/Sub/b.mp3", "sdcard/Music/Sub/Deeper/c.mp3")
        Dim explorer As ExploreReceiveForm = Browse("SER1", "sdcard", "Music")
        Assert.Equal("sdcard/Music/", explorer.PathBox.Text)
        Assert.Equal({"...", "Sub"}, explorer.FolderList.Items.Cast(Of String))
        Assert.Equal({"a song.mp3"}, explorer.FileList.Items.Cast(Of String))

        explorer.FileList.SelectedIndex = 0
        explorer.ContextMenuStrip1.Tag = explorer.FileList.Name
        explorer.AddToolStripMenuItem.PerformClick()
        explorer.FolderList.SelectedItem = "Sub"
        explorer.ContextMenuStrip1.Tag = explorer.FolderList.Name
        explorer.AddToolStripMenuItem.PerformClick()
        Assert.Equal({"sdcard/Music/|a song.mp3", "sdcard/Music/|Sub/b.mp3", "sdcard/Music/|Sub/Deeper/c.mp3"}, explorer.ChoosedList.Items.Cast(Of String))
        explorer.ChoosedList.SelectedIndex = 1
        explorer.RemoveToolStripMenuItem.PerformClick()
        Assert.Equal(2, explorer.ChoosedList.Items.Count)

        explorer.FolderList.SelectedItem = "..."
        Run(explorer, "FolderList_DoubleClick")
        Assert.Equal("sdcard/", explorer.PathBox.Text)
        explorer.FolderList.SelectedItem = "Music"
        explorer.ContextMenuStrip1.Tag = explorer.FolderList.Name
        explorer.DeleteToolStripMenuItem.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(Devices, "SER1/sdcard/Music")))
        Assert.Empty(explorer.FolderList.Items.Cast(Of String).Where(Function(f) f = "Music"))
        explorer.Close()
    End Sub

    <Fact>
    Sub OldDeviceThatRefusesLsPIsBrowsedWithLsF()
        Prepare()
        Device("OLD1", "sdcard/Pictures/p.jpg", "app.apk")
        IO.File.WriteAllText(Path.Combine(Devices, "OLD1.old"), "")
        Dim explorer As ExploreReceiveForm = Browse("OLD1")
        Assert.Equal({"sdcard"}, explorer.FolderList.Items.Cast(Of String))
        Assert.Equal({"app"}, explorer.FileList.Items.Cast(Of String))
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
        Dim explorer As ExploreReceiveForm = Browse("SER1")
        Assert.Equal(23 + 22, Run(explorer, "sizeOfElement", "sdcard/Music"))
        explorer.Close()
    End Sub

    <Fact>
    Sub TransferFormPullsEachQueuedFileIntoItsLocalSubfolder()
        Prepare()
        Device("SER1", "sdcard/Music/a song.mp3", "sdcard/Music/Sub/b.mp3")
        Dim local As String = Path.Combine(Home, "out") & "/"
        Dim transfer As TransferForm = My.Forms.TransferForm
        For Each file As String In {"a song.mp3", "Sub/b.mp3"}
            transfer.DGV1.Rows.Add()
            transfer.DGV1(0, transfer.DGV1.Rows.Count - 1).Value = "sdcard/Music/" & file
            transfer.DGV1(0, transfer.DGV1.Rows.Count - 1).ToolTipText = local & "Music/" & file
        Next
        transfer.ProgressBar2.Maximum = 23 + 22
        transfer.filesCount = 2
        transfer.deviceSerial = "SER1"
        My.Forms.StartForm.Tag = "Pull"
        transfer.Show()
        PumpUntil(Function() transfer.DGV1.Rows.Count = 0 And Not transfer.ReceiveTimer.Enabled)
        Assert.Equal("sdcard/Music/a song.mp3", IO.File.ReadAllText(local & "Music/a song.mp3"))
        Assert.Equal("sdcard/Music/Sub/b.mp3", IO.File.ReadAllText(local & "Music/Sub/b.mp3"))
        Assert.Equal(45, transfer.ProgressBar2.Value)
        transfer.Close()
    End Sub
End Class
