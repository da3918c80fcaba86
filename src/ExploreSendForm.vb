''' <summary>
''' Lets the user browse folders on an Android device through adb and pick one, returning the chosen
''' path in senderForm.Tag, and keeps recently chosen folders in My.Settings.recentFolders. Load
''' restores the recent list, then pipes "adb shell ls -p1" into a hidden cmd.exe to fill FolderList
''' with the device's root folders and shellFilesBox with .apk names. If ls rejects that option,
''' Load retries with "ls -F" and sets isAndroid42 so later listings use that format.
''' Double-clicking a folder, or pressing Enter, moves ActualFolder down or up and relists it
''' through the same cmdp object. Closing the form writes the recent list back to settings.
''' </summary>
Public Class ExploreSendForm
    ''' <summary>
    ''' Its Tag receives the chosen path when a folder or a recent entry is selected.
    ''' </summary>
    Public senderForm As Form
    ''' <summary>
    ''' Passed to "adb -s" in every listing so the command targets one device.
    ''' </summary>
    Public deviceSerial As String
    ''' <summary>
    ''' Collects .apk names, with the extension removed, from each listing and is cleared before
    ''' each new listing.
    ''' </summary>
    Private shellFilesBox As New ListBox
    ''' <summary>
    ''' Current device path, grown by "name/" per step down; it starts as Nothing, so the first
    ''' double-click lists from the root.
    ''' </summary>
    Dim ActualFolder As String
    Dim StreamOutput As System.IO.StreamReader
    Dim StreamInput As System.IO.StreamWriter
    ''' <summary>
    ''' One Process object is restarted for every listing, reusing its StartInfo.
    ''' </summary>
    Dim cmdp As New Process
    ''' <summary>
    ''' True when the device's ls rejected -p1; it selects the "ls -F" parsing in
    ''' FolderList_DoubleClick.
    ''' </summary>
    Dim isAndroid42 As Boolean


    ''' <summary>
    ''' Each entry is followed by "|", e.g. "/sdcard/|/data/|", and Load relies on that trailing
    ''' separator.
    ''' </summary>
    Private Sub ExploreSendForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim allRecentFolders As String = ""
        For i As Integer = 0 To ListRecentFolders.Items.Count - 1
            allRecentFolders = allRecentFolders & ListRecentFolders.Items.Item(i).ToString & "|"
        Next

        My.Settings.recentFolders = allRecentFolders
        My.Settings.Save()

    End Sub


    Private Sub ExploreSendForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Focus()
        Me.MinimumSize = Me.Size
        Dim listOffRecentFolders As String()
        Dim index As Integer

        If Not My.Settings.recentFolders = "" Then
            ' Splitting "a/|b/|" gives "a/", "b/" and an empty last element, so the loop stops at
            ' Count - 2 and adds only the two real entries.
            listOffRecentFolders = My.Settings.recentFolders.Split("|")
            For index = 0 To listOffRecentFolders.Count - 2
                ListRecentFolders.Items.Add(listOffRecentFolders(index))
            Next
        End If

        ' The recent-folder button is usable only when there is an entry to pick.
        If ListRecentFolders.Items.Count > 0 Then
            ListRecentFolders.SelectedIndex = 0
            recentFolderSelect.Enabled = True
        Else
            recentFolderSelect.Enabled = False
        End If

        Dim AttemptRead As Boolean = False
        isAndroid42 = False
        cmdp.StartInfo.CreateNoWindow = True
        cmdp.StartInfo.FileName = System.Environment.GetEnvironmentVariable("Windir") & "\System32\cmd.exe"
        cmdp.StartInfo.WorkingDirectory = My.Settings.adbPath
        cmdp.StartInfo.RedirectStandardInput = True
        cmdp.StartInfo.RedirectStandardOutput = True
        cmdp.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        cmdp.StartInfo.UseShellExecute = False
        cmdp.Close()
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        ' The body runs once, because Exit While at its end leaves the loop.
        While AttemptRead = False

            ' Close releases the previous cmd so the same Process object can start a fresh one
            ' with the same StartInfo. Each listing needs its own cmd because "exit" ends it. The
            ' first one, started above and not used, ends when its input closes.
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput

            FolderList.Items.Clear()
            shellFilesBox.Items.Clear()

            ' "ls -p1" prints one entry per line and marks folders with a trailing "/".
            Dim command As String = "adb -s " & deviceSerial & " shell ls -p1"
            StreamInput.WriteLine(command)
            StreamInput.WriteLine("exit")
            While Not StreamOutput.EndOfStream
                Dim folderName As String = StreamOutput.ReadLine
                ' An ls that rejects -p1 sends control to the "ls -F" retry, and the rest of this
                ' output is ignored.
                If folderName.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = True
                    GoTo CheckAndroid42
                ElseIf Not folderName.StartsWith(My.Settings.adbPath) And folderName.EndsWith("/") Then
                    ' Drops the trailing slash: "sdcard/" becomes "sdcard".
                    FolderList.Items.Add(Mid(folderName, 1, folderName.Length - 1))
                ElseIf folderName.EndsWith(".apk") Then
                    shellFilesBox.Items.Add(Mid(folderName, 1, folderName.Length - 4))
                End If
            End While
            ' Waiting for exit keeps the next Start from running while this cmd is still alive.
            cmdp.WaitForExit()

CheckAndroid42:
            ' In "ls -F" output each line starts with a type mark: "d " for a folder, "ld " for a
            ' link, "- " for a file, so Mid(folderName, 3) turns "d sdcard" into "sdcard".
            If isAndroid42 = True Then

                cmdp.Close()
                cmdp.Start()
                StreamOutput = cmdp.StandardOutput
                StreamInput = cmdp.StandardInput

                FolderList.Items.Clear()
                shellFilesBox.Items.Clear()

                Dim command2 As String = "adb -s " & deviceSerial & " shell ls -F"
                StreamInput.WriteLine(command2)
                StreamInput.WriteLine("exit")
                Do While Not StreamOutput.EndOfStream
                    Dim folderName As String = StreamOutput.ReadLine
                    If folderName.StartsWith("ls: Unknown option ") Then
                        isAndroid42 = False
                        Continue While
                    ElseIf Not folderName.StartsWith(My.Settings.adbPath) And folderName.StartsWith("d ") Then
                        FolderList.Items.Add(Mid(folderName, 3))
                    ElseIf Not folderName.StartsWith(My.Settings.adbPath) And folderName.StartsWith("ld ") Then
                        FolderList.Items.Add(Mid(folderName, 4))
                    ElseIf folderName.StartsWith("- ") And folderName.EndsWith(".apk") Then
                        ' "- app.apk" loses ".apk" first, then its two-character mark, leaving
                        ' "app".
                        shellFilesBox.Items.Add(Mid(Mid(folderName, 1, folderName.Length - 4), 3))
                    End If
                Loop
                cmdp.WaitForExit()

            End If
            Exit While
        End While
        If FolderList.Items.Count > 0 Then
            FolderList.SelectedIndex = 0
        End If

    End Sub


    Private Sub LabelRecent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub selectBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectBTN.Click

        ' A folder must be selected, but the stored path is PathBox.Text, and duplicates are
        ' matched case-insensitively, so "/SDCard/" counts as "/sdcard/".
        If FolderList.SelectedIndex >= 0 Then
            Dim validEntry As Boolean = True
            For index = 0 To ListRecentFolders.Items.Count - 1
                If PathBox.Text.ToLower = ListRecentFolders.Items.Item(index).ToString.ToLower Then
                    validEntry = False
                    Exit For
                End If
            Next
            If validEntry = True Then
                ListRecentFolders.Items.Add(PathBox.Text)
            End If
            senderForm.Tag = PathBox.Text

            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' With nothing selected, RemoveAt(-1) throws and the empty Catch ignores it.
    ''' </summary>
    Private Sub ListRecentFolders_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListRecentFolders.KeyDown
        If e.KeyCode = Keys.Delete Then
            Try
                ListRecentFolders.Items.RemoveAt(ListRecentFolders.SelectedIndex)
                recentFolderSelect.Enabled = ListRecentFolders.Items.Count > 0
            Catch ex As Exception
            End Try


        End If
    End Sub

    Private Sub ListRecentFolders_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListRecentFolders.KeyPress

    End Sub

    Private Sub ListRecentFolders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListRecentFolders.SelectedIndexChanged

    End Sub

    Private Sub BackBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackBTN.Click

        Me.Close()

    End Sub

    Private Sub FolderList_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderList.DockChanged

    End Sub


    ''' <summary>
    ''' On Error Resume Next lets a missing selection pass without stopping the handler.
    ''' </summary>
    Private Sub FolderList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderList.DoubleClick
        On Error Resume Next

        ActualFolder = ActualFolder & FolderList.SelectedItem.ToString & "/"

        ' "..." is first appended like a folder, then removed with the last real level:
        ' "sdcard/Download/.../" splits into four parts, the loop keeps only index 0, and
        ' ActualFolder becomes "sdcard/".
        If FolderList.SelectedItem = "..." Then
            Dim actualFolderArray As String() = ActualFolder.Split("/")
            ActualFolder = Nothing
            For i = 0 To actualFolderArray.Length - 4
                ActualFolder = ActualFolder & actualFolderArray(i) & "/"
            Next
        End If

        PathBox.Text = ActualFolder
        FolderList.Items.Clear()
        shellFilesBox.Items.Clear()
        ' "..." is offered only below the root; going up from a single level leaves PathBox empty
        ' and no "..." entry.
        If PathBox.TextLength > 1 Then
            FolderList.Items.Add("...")
        End If


        cmdp.StartInfo.CreateNoWindow = True
        cmdp.StartInfo.FileName = System.Environment.GetEnvironmentVariable("Windir") & "\System32\cmd.exe"
        cmdp.StartInfo.WorkingDirectory = My.Settings.adbPath
        cmdp.StartInfo.RedirectStandardInput = True
        cmdp.StartInfo.RedirectStandardOutput = True
        cmdp.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        cmdp.StartInfo.UseShellExecute = False
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        ' Closing its input ends the cmd started above, which nothing uses.
        If isAndroid42 Then
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput
            shellFilesBox.Items.Clear()
            Dim command As String = ""

            ' The folder is single-quoted for the device shell, then the whole ls command is
            ' quoted as one cmd argument: "My Files/" becomes ^"ls -F 'My Files/'^".
            If ActualFolder <> "" Then
                command = "adb -s " & deviceSerial & " shell " & QuoteForCommandLine("ls -F " & QuoteForDeviceShell(ActualFolder))
            Else
                ' Only reached with an empty ActualFolder, which lists the root.
                command = "adb -s " & deviceSerial & " shell ls -F " & ActualFolder
            End If
            StreamInput.WriteLine(command)
            StreamInput.WriteLine("exit")
            While Not StreamOutput.EndOfStream
                Dim folderName As String = StreamOutput.ReadLine
                If folderName.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = False
                    Continue While
                ElseIf Not folderName.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And folderName.StartsWith("d ") Then
                    FolderList.Items.Add(Mid(folderName, 3))
                ElseIf Not folderName.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And folderName.StartsWith("ld ") Then
                    FolderList.Items.Add(Mid(folderName, 4))
                ElseIf folderName.EndsWith(".apk") Then
                    ' Unlike Load, this branch needs no "- " mark, and it strips the first two
                    ' characters of any line ending in ".apk".
                    shellFilesBox.Items.Add(Mid(Mid(folderName, 1, folderName.Length - 4), 3))
                End If
            End While
            cmdp.WaitForExit()

        Else
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput
            shellFilesBox.Items.Clear()
            Dim command As String = ""

            If ActualFolder <> "" Then
                command = "adb -s " & deviceSerial & " shell " & QuoteForCommandLine("ls -p1 " & QuoteForDeviceShell(ActualFolder))
            Else
                command = "adb -s " & deviceSerial & " shell ls -p1 " & ActualFolder
            End If
            StreamInput.WriteLine(command)
            StreamInput.WriteLine("exit")
            While Not StreamOutput.EndOfStream
                Dim folderName As String = StreamOutput.ReadLine
                ' Setting the flag makes the next double-click use "ls -F"; this listing stops
                ' here.
                If folderName.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = True
                    Exit While
                ElseIf Not folderName.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And folderName.EndsWith("/") Then
                    FolderList.Items.Add(Mid(folderName, 1, folderName.Length - 1))
                ElseIf folderName.EndsWith(".apk") Then
                    shellFilesBox.Items.Add(Mid(folderName, 1, folderName.Length - 4))
                End If
            End While
            cmdp.WaitForExit()

        End If

        If FolderList.Items.Count > 0 Then
            FolderList.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Wraps the value in single quotes, and each embedded quote closes, escapes and reopens them:
    ''' it's becomes 'it'\''s'.
    ''' </summary>
    Private Shared Function QuoteForDeviceShell(ByVal value As String) As String
        Return "'" & value.Replace("'", "'\''") & "'"
    End Function

    ''' <summary>
    ''' Builds one double-quoted argument where backslashes stay literal except before a quote, then
    ''' caret-escapes cmd's special characters: a\"b gives "a\\\"b", which becomes ^"a\\\^"b^".
    ''' </summary>
    Private Shared Function QuoteForCommandLine(ByVal value As String) As String
        Dim quoted As New System.Text.StringBuilder("""")
        Dim backslashes As Integer = 0
        For Each c As Char In value
            If c = "\"c Then
                backslashes += 1
            ElseIf c = """"c Then
                ' Backslashes before a quote are doubled and one more escapes the quote itself.
                quoted.Append("\"c, backslashes * 2 + 1)
                backslashes = 0
                quoted.Append(c)
            Else
                quoted.Append("\"c, backslashes)
                backslashes = 0
                quoted.Append(c)
            End If
        Next
        ' Trailing backslashes are doubled so the closing quote is not escaped: ab\ becomes
        ' "ab\\".
        quoted.Append("\"c, backslashes * 2)
        quoted.Append(""""c)
        Dim escaped As New System.Text.StringBuilder()
        For Each c As Char In quoted.ToString()
            ' The caret makes cmd pass these characters through to adb instead of acting on them.
            If "()%!^""<>&|".IndexOf(c) >= 0 Then
                escaped.Append("^"c)
            End If
            escaped.Append(c)
        Next
        Return escaped.ToString()
    End Function

    Private Sub FolderList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderList.KeyDown
        On Error Resume Next
        ' Enter opens the selected folder exactly as a double-click does.
        If e.KeyCode = Keys.Enter Then
            FolderList_DoubleClick(Nothing, Nothing)
        End If

    End Sub

    Private Sub FolderList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderList.SelectedIndexChanged

    End Sub


    Private Sub PathBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PathBox.TextChanged
        ' Empty text, as at the root, disables selecting.
        selectBTN.Enabled = PathBox.Text.Length > 0
    End Sub

    Private Sub recentFolderSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles recentFolderSelect.Click

        If ListRecentFolders.SelectedIndex >= 0 Then
            ' The recent entry is returned as stored, without going through PathBox or the
            ' duplicate check.
            senderForm.Tag = ListRecentFolders.SelectedItem
            Me.Close()
        End If

    End Sub

    Private Sub RecentClearBTN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RecentClearBTN.Click

        ' The cleared list is saved at once, not only when the form closes.
        ListRecentFolders.Items.Clear()
        recentFolderSelect.Enabled = False
        My.Settings.recentFolders = ""
        My.Settings.Save()

    End Sub


End Class
