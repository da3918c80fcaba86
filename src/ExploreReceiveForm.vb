' Lets the user browse a device's storage through adb, pick files or whole folders, and pass them
' to TransferForm for copying to a local folder. Each device command restarts the shared cmd.exe
' process cmdp, writes one adb line plus "exit" to its input and reads its output to the end.
' StreamInput and StreamOutput are reassigned after every start, so they follow the latest shell.
' cpath and PathBox hold the current device folder, and FolderList and FileList show what it
' contains. ChoosedList collects picks as "folder|relative path" strings that StartBTN_Click
' splits into a source and a destination, and ContextMenuStrip1.Tag tells the menu handlers which
' list opened the menu.
Imports System.IO

Public Class ExploreReceiveForm

    Public senderForm As Form
    ''' <summary>
    ''' Passed to adb -s in every command, so each one targets the same device.
    ''' </summary>
    Public deviceSerial As String
    ''' <summary>
    ''' Current device folder with a trailing "/", or empty or Nothing at the root; PathBox.Text
    ''' mirrors it after each navigation.
    ''' </summary>
    Private cpath As String

    Private StreamOutput As StreamReader
    Private StreamInput As StreamWriter
    Private cmdp As New Process
    ''' <summary>
    ''' Becomes True once a device refuses ls -p1, and from then on listings use ls -F. Only Load
    ''' and the refusal branches change it.
    ''' </summary>
    Private isAndroid42 As Boolean

    Private Sub ExploreReceiveForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' StartBTN_Click sets the tag to "Done" before closing. So StartForm is closed as well
        ' only when this form closes without a transfer being started.
        If StartBTN.Tag = "" Then
            StartForm.Close()
        End If
    End Sub
    ''' <summary>
    ''' Probes which ls form the device accepts. ls -p1 marks folders with a trailing "/". If it
    ''' answers "Unknown option", isAndroid42 becomes True and ls -F is used instead.
    ''' </summary>
    Private Sub ExploreReceiveForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If IsNothing(Owner) = False Then
            Me.CenterToParent()
        End If

        Me.Focus()
        Me.MinimumSize = Me.Size

        isAndroid42 = False

        ' cmd.exe runs hidden in the adb folder with both pipes redirected, so adb is found by
        ' name and its output can be read back. UTF-8 decoding keeps non-ASCII file names intact.
        cmdp.StartInfo.CreateNoWindow = True
        cmdp.StartInfo.FileName = Environ("Windir") & "\System32\cmd.exe"
        cmdp.StartInfo.WorkingDirectory = My.Settings.adbPath
        cmdp.StartInfo.RedirectStandardInput = True
        cmdp.StartInfo.RedirectStandardOutput = True
        cmdp.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        cmdp.StartInfo.UseShellExecute = False

        ' test ls -p
        cmdp.Close()
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput
        ' The loop repeats only through Continue Do, when ls -F is refused as well; every other
        ' path leaves through Exit Do.
        Do
            ' Closing its input ends the shell started above, which nothing uses.
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput

            FolderList.Items.Clear()
            FileList.Items.Clear()
            Dim cmd As String = "adb -s " & deviceSerial & " shell ls -p1"
            StreamInput.WriteLine(cmd)
            StreamInput.WriteLine("exit")

            While (StreamOutput.EndOfStream = False)
                Dim s As String = StreamOutput.ReadLine()
                If s.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = True
                    Exit While
                ElseIf (Not s.StartsWith(My.Settings.adbPath) And s.EndsWith("/")) Then
                    FolderList.Items.Add(Mid(s, 1, s.Length - 1))
                ElseIf s.EndsWith(".apk") Then
                    ' The root listing keeps only .apk files, by the whole names that Add and Delete
                    ' use as device paths.
                    FileList.Items.Add(s)
                End If
            End While
            ' After a refusal the read stopped early, and that shell is closed by the restart
            ' below instead of being waited on.
            If Not isAndroid42 Then
                cmdp.WaitForExit()
            End If

            ' ls -F
            If isAndroid42 Then
                cmdp.Close()
                cmdp.Start()
                StreamOutput = cmdp.StandardOutput
                StreamInput = cmdp.StandardInput

                FolderList.Items.Clear()
                FileList.Items.Clear()
                cmd = "adb -s " & deviceSerial & " shell ls -F"
                StreamInput.WriteLine(cmd)
                StreamInput.WriteLine("exit")

                While (StreamOutput.EndOfStream = False)
                    Dim s As String = StreamOutput.ReadLine()
                    If s.StartsWith("ls: Unknown option ") Then
                        isAndroid42 = False
                        Continue Do
                    ElseIf (Not s.StartsWith(My.Settings.adbPath) And s.StartsWith("d ")) Then
                        FolderList.Items.Add(Mid(s, 3))
                    ElseIf (Not s.StartsWith(My.Settings.adbPath) And s.StartsWith("ld ")) Then
                        FolderList.Items.Add(Mid(s, 4))
                    ElseIf s.StartsWith("- ") And s.EndsWith(".apk") Then
                        ' Example: "- app.apk" gives "app.apk".
                        FileList.Items.Add(Mid(s, 3))
                    End If
                End While
                cmdp.WaitForExit()
            End If

            Exit Do
        Loop

        ' Selecting the first folder lets Enter or a double-click open it straight away.
        If FolderList.Items.Count > 0 Then
            FolderList.SelectedIndex = 0
        End If

    End Sub

    Private Sub FileList_DoubleClick(sender As Object, e As System.EventArgs) Handles FileList.DoubleClick, ChoosedList.DoubleClick

    End Sub

    Private Sub FolderList_DoubleClick(sender As Object, e As System.EventArgs) Handles FolderList.DoubleClick
        ' An error, such as SelectedItem being Nothing when no folder is selected, skips only that
        ' line, and the listing still runs.
        On Error Resume Next

        ' DeleteToolStripMenuItem_Click sets the tag to "Refresh" to relist the current folder
        ' without stepping into the selection.
        If (FolderList.Tag <> "Refresh") Then
            cpath &= FolderList.SelectedItem.ToString() & "/"

            ' Going up: "sdcard/Download/" plus ".../" splits into sdcard, Download, ... and "",
            ' which is 4 parts. The loop runs 0 to 0 and rebuilds "sdcard/". From "sdcard/.../"
            ' there are 3 parts, the loop adds nothing and cpath becomes Nothing, which is the
            ' root.
            If (FolderList.SelectedItem = "...") Then
                Dim s() As String = cpath.Split("/")
                cpath = Nothing

                For i As Integer = 0 To s.Length - 4
                    cpath &= s(i) & "/"
                Next

            End If
            PathBox.Text = cpath
        End If

        FolderList.Tag = ""

        FolderList.Items.Clear()
        FileList.Items.Clear()

        ' A path longer than one character is a subfolder, so "..." is offered to go up. At the
        ' root PathBox is empty.
        If PathBox.TextLength > 1 Then
            FolderList.Items.Add("...")
        End If

        cmdp.StartInfo.CreateNoWindow = True
        cmdp.StartInfo.FileName = Environ("Windir") & "\System32\cmd.exe"
        cmdp.StartInfo.WorkingDirectory = My.Settings.adbPath
        cmdp.StartInfo.RedirectStandardInput = True
        cmdp.StartInfo.RedirectStandardOutput = True
        cmdp.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        cmdp.StartInfo.UseShellExecute = False

        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        ' The form set at Load, or by an earlier refusal, decides which listing runs.
        If Not isAndroid42 Then
ListWithLsP:
            ' ls -p1
            ' Closing its input ends the shell started above, which nothing uses.
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput

            FileList.Items.Clear()
            Dim cmd As String = ""
            ' At the root cpath is empty or Nothing, so ls gets no argument and lists the shell's
            ' start folder.
            If (cpath <> "") Then
                cmd = "adb -s " & deviceSerial & " shell ls -p1 " & QuoteArg(cpath)
            Else
                cmd = "adb -s " & deviceSerial & " shell ls -p1 " & cpath
            End If
            StreamInput.WriteLine(cmd)
            StreamInput.WriteLine("exit")

            While (StreamOutput.EndOfStream = False)
                Dim s As String = StreamOutput.ReadLine()
                If s.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = True
                    ' The jump skips WaitForExit and ends this listing. The ls -F form takes over
                    ' from the next listing.
                    GoTo LsPRefused
                ElseIf (Not s.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And s.EndsWith("/")) Then
                    FolderList.Items.Add(Mid(s, 1, s.Length - 1))
                ElseIf (Not s.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And s <> "") Then
                    FileList.Items.Add(s)
                End If
            End While
            cmdp.WaitForExit()
LsPRefused:
        Else
            ' ls -F
            StreamInput.Close()
            cmdp.Close()
            cmdp.Start()
            StreamOutput = cmdp.StandardOutput
            StreamInput = cmdp.StandardInput

            FileList.Items.Clear()
            Dim cmd As String = ""
            If (cpath <> "") Then
                cmd = "adb -s " & deviceSerial & " shell ls -F " & QuoteArg(cpath)
            Else
                cmd = "adb -s " & deviceSerial & " shell ls -F " & cpath
            End If
            StreamInput.WriteLine(cmd)
            StreamInput.WriteLine("exit")

            While (StreamOutput.EndOfStream = False)
                Dim s As String = StreamOutput.ReadLine()
                If s.StartsWith("ls: Unknown option ") Then
                    isAndroid42 = False
                    ' If ls -F is refused too, the flag is cleared and listing restarts with ls
                    ' -p1 at ListWithLsP.
                    GoTo ListWithLsP
                ElseIf (Not s.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And s.StartsWith("d ")) Then
                    FolderList.Items.Add(Mid(s, 3))
                ElseIf (Not s.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And s.StartsWith("ld ")) Then
                    FolderList.Items.Add(Mid(s, 4))
                ElseIf (Not s.StartsWith(Mid(My.Settings.adbPath, 1, My.Settings.adbPath.Length - 1)) And s.StartsWith("- ")) Then
                    FileList.Items.Add(Mid(s, 3))
                End If
            End While
            cmdp.WaitForExit()

        End If

        If FolderList.Items.Count > 0 Then
            FolderList.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' A right-click over a selection shows only Remove. The empty tag matches neither list name,
    ''' so Add and Delete do nothing for this list.
    ''' </summary>
    Private Sub ChoosedList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ChoosedList.MouseDown
        If e.Button <> MouseButtons.Right Then
            Exit Sub
        End If

        If ChoosedList.Items.Count = 0 Then
            Exit Sub
        End If

        If ChoosedList.SelectedIndex < 0 Then
            Exit Sub
        End If

        ContextMenuStrip1.Tag = ""

        ContextMenuStrip1.Close()

        AddAllToolStripMenuItem.Visible = False
        AddToolStripMenuItem.Visible = False
        DeleteToolStripMenuItem.Visible = False
        RemoveToolStripMenuItem.Visible = True

        ContextMenuStrip1.Show(MousePosition)
    End Sub

    Private Sub ChoosedList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ChoosedList.SelectedIndexChanged

    End Sub

    Private Sub FolderList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FolderList.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            FolderList_DoubleClick(Nothing, Nothing)
        End If
    End Sub

    Private Sub FolderList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FolderList.MouseDown
        If e.Button <> MouseButtons.Right Then
            Exit Sub
        End If

        If FolderList.Items.Count = 0 Then
            Exit Sub
        End If

        If FolderList.SelectedIndex < 0 Then
            Exit Sub
        End If

        ContextMenuStrip1.Tag = ""

        ContextMenuStrip1.Close()

        AddAllToolStripMenuItem.Visible = False
        AddToolStripMenuItem.Visible = True
        DeleteToolStripMenuItem.Visible = True
        RemoveToolStripMenuItem.Visible = False

        ' The tag records which list opened the menu; the Add, Add All and Delete handlers branch
        ' on it.
        ContextMenuStrip1.Tag = FolderList.Name
        ContextMenuStrip1.Show(MousePosition)
    End Sub

    Private Sub FolderList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles FolderList.SelectedIndexChanged

    End Sub

    Private Sub FileList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FileList.MouseDown
        If e.Button <> MouseButtons.Right Then
            Exit Sub
        End If

        If FileList.Items.Count = 0 Then
            Exit Sub
        End If

        If FileList.SelectedIndex < 0 Then
            Exit Sub
        End If

        ContextMenuStrip1.Tag = ""

        ContextMenuStrip1.Close()

        AddAllToolStripMenuItem.Visible = True
        AddToolStripMenuItem.Visible = True
        RemoveToolStripMenuItem.Visible = False
        DeleteToolStripMenuItem.Visible = True

        ContextMenuStrip1.Tag = FileList.Name
        ContextMenuStrip1.Show(MousePosition)
    End Sub

    Private Sub FileList_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles FileList.SelectedIndexChanged

    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles AddToolStripMenuItem.Click
        If ContextMenuStrip1.Tag = FolderList.Name Then
            ' A folder is expanded into its files by AddToList. Selected files are added directly,
            ' e.g. "sdcard/" and "a.apk" give "sdcard/|a.apk".
            AddToList(PathBox.Text & FolderList.SelectedItem)
        ElseIf ContextMenuStrip1.Tag = FileList.Name Then
            For i As Integer = 0 To FileList.SelectedItems.Count - 1
                ChoosedList.Items.Add(PathBox.Text + "|" & FileList.SelectedItems(i))
            Next
        End If

        ContextMenuStrip1.Tag = ""

        StartBTN.Enabled = ChoosedList.Items.Count > 0
    End Sub

    Private Sub AddAllToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles AddAllToolStripMenuItem.Click
        If ContextMenuStrip1.Tag = FileList.Name Then
            For i As Integer = 0 To FileList.Items.Count - 1
                ChoosedList.Items.Add(PathBox.Text + "|" & FileList.Items(i))
            Next
        End If

        ContextMenuStrip1.Tag = ""

        StartBTN.Enabled = ChoosedList.Items.Count > 0
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        ' RemoveAt drops the first selected item each time, so the loop runs until nothing is
        ' selected.
        While ChoosedList.SelectedItems.Count > 0
            ChoosedList.Items.RemoveAt(ChoosedList.SelectedIndex)
        End While

        ContextMenuStrip1.Tag = ""
        StartBTN.Enabled = ChoosedList.Items.Count > 0
    End Sub

    Private Sub StartBTN_Click(sender As Object, e As System.EventArgs) Handles StartBTN.Click
        ' The bars count KiB, since an Integer holds no more than 2 GiB of bytes: each file is
        ' rounded up, as TransferForm rounds it.
        Dim filesCount As Integer = 0

        Dim folderDestDlg As New FolderBrowserDialog
        Dim folderDest As String = ""
        If folderDestDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Forward slashes let the destination join the device-relative part after "|".
            folderDest = folderDestDlg.SelectedPath.Replace("\", "/")
            If (Not folderDest.EndsWith("/")) Then
                folderDest &= "/"
            End If

            ' get file sizes
            For i As Integer = 0 To ChoosedList.Items.Count - 1
                ' The full device path is the entry without "|". A 1500-byte file adds (1500 +
                ' 1023) \ 1024 = 2, and a size of 0 adds 0.
                filesCount += (sizeOfElement(ChoosedList.Items(i).ToString().Replace("|", "")) + 1023) \ 1024

                ' add Data
                TransferForm.DGV1.Rows.Add()
                ' Example: "sdcard/|DCIM/a.jpg" with destination "C:/out/" gives source
                ' "sdcard/DCIM/a.jpg" and tooltip "C:/out/DCIM/a.jpg". The folder structure below
                ' the "|" is rebuilt under the destination.
                TransferForm.DGV1(0, TransferForm.DGV1.Rows.Count - 1).Value = ChoosedList.Items(i).ToString().Replace("|", "")
                TransferForm.DGV1(0, TransferForm.DGV1.Rows.Count - 1).ToolTipText = folderDest & Mid(ChoosedList.Items(i).ToString(), InStr(ChoosedList.Items(i).ToString(), "|") + 1)
            Next

            TransferForm.ProgressBar2.Maximum = filesCount

            ' This is the number of entries, while ProgressBar2.Maximum above holds the total in
            ' KiB.
            TransferForm.filesCount = ChoosedList.Items.Count
            TransferForm.deviceSerial = deviceSerial
            TransferForm.Show()

            StartBTN.Tag = "Done"
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adds up the size column of ls -l -R for a device path, so a folder gives the byte total of
    ''' the lines listed below it. Only lines containing "sdcard_rw" count, and the size is the
    ''' first number after it.
    ''' </summary>
    Private Function sizeOfElement(devicePath As String)
        cmdp.Close()
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        Dim cmd As String = "adb -s " & deviceSerial & " shell ls -l -R " & QuoteArg(devicePath)
        StreamInput.WriteLine(cmd)
        StreamInput.WriteLine("exit")

        Dim result As String = ""
        Dim fileSize As Long = 0
        While (StreamOutput.EndOfStream = False)
            result = StreamOutput.ReadLine()
            Dim compareStr As String = "sdcard_rw"
            If result.Contains(compareStr) Then
                result = Mid(result, InStr(result, compareStr))

                Dim firstNumber As Integer = 0
                For i As Integer = 0 To result.Length - 1
                    If (IsNumeric(result(i))) Then
                        firstNumber = i
                        Exit For
                    End If
                Next

                ' Example: "sdcard_rw     1234 ... a.jpg". The first digit is at index 14, and
                ' Mid, which counts from 1, starts one character earlier at a space. LTrim removes
                ' that space, and cutting at the next space leaves "1234 ".
                result = Mid(result, firstNumber)
                result = LTrim(result)
                result = Mid(result, 1, InStr(result, " "))

                ' A token that is not numeric, such as a date, adds nothing.
                If IsNumeric(result) Then
                    fileSize += Trim(result)
                End If
            End If
        End While
        cmdp.WaitForExit()

        Return fileSize
    End Function

    ''' <summary>
    ''' Expands a device folder into its files. ls -R prints a "path:" header for each folder
    ''' followed by its entries. folders collects the headers and entries collects header/entry
    ''' pairs.
    ''' </summary>
    Private Sub AddToList(devicePath As String)

        Dim folders As New List(Of String)
        Dim entries As New List(Of String)

        ' get structure of folder
        cmdp.Close()
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        Dim cmd As String = "adb -s " & deviceSerial & " shell ls -R " & QuoteArg(devicePath)
        StreamInput.WriteLine(cmd)
        StreamInput.WriteLine("exit")

        Dim result As String = ""
        Dim currentFolder As String = ""
        While (StreamOutput.EndOfStream = False)
            result = StreamOutput.ReadLine()

            ' Lines containing ":\" are Windows paths, such as cmd's echoed prompt, and not device
            ' output.
            If result.Contains(":\") Then
                Continue While
            ElseIf result.EndsWith(":") Then
                ' Every colon is removed and "//" collapsed, e.g. a header "sdcard//DCIM:" becomes
                ' "sdcard/DCIM".
                currentFolder = result.Replace(":", "")
                currentFolder = currentFolder.Replace("//", "/")
                folders.Add(currentFolder)
            End If

            ' The header line itself is not an entry. Example: "a/b:" then "c" adds "a/b/c" to
            ' entries.
            If result <> currentFolder & ":" Then
                ' Blank separator lines and lines before the first header are dropped.
                If result <> "" And currentFolder <> "" Then
                    entries.Add(currentFolder & "/" & result)
                End If
            End If
        End While
        cmdp.WaitForExit()

        ' get files only
        For c1 As Integer = 0 To folders.Count - 1
            For c2 As Integer = 0 To entries.Count - 1
                If folders.Item(c1) = entries.Item(c2) Then
                    entries.RemoveAt(c2)
                    Exit For
                End If
            Next
        Next

        ' load into list
        For c2 As Integer = 0 To entries.Count - 1
            ' Example: PathBox "sdcard/" with entry "sdcard/DCIM/x.jpg" gives
            ' "sdcard/|DCIM/x.jpg", so the picked folder's name is kept in the destination.
            ChoosedList.Items.Add(PathBox.Text & "|" & Mid(entries.Item(c2), PathBox.TextLength + 1))
        Next

    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        cmdp.Close()
        cmdp.Start()
        StreamOutput = cmdp.StandardOutput
        StreamInput = cmdp.StandardInput

        If ContextMenuStrip1.Tag = FolderList.Name Then
            Dim cmd As String = "adb -s " & deviceSerial & " shell rm -r "
            StreamInput.WriteLine(cmd & QuoteArg(PathBox.Text & FolderList.SelectedItem))
            StreamInput.WriteLine("exit")

            ' Reading the output to the end before WaitForExit keeps a full output pipe from
            ' stalling the shell.
            StreamOutput.ReadToEnd()
            cmdp.WaitForExit()
        ElseIf ContextMenuStrip1.Tag = FileList.Name Then

            ' Every selected file gets its own rm in the same shell, and one exit follows them
            ' all.
            For i As Integer = 0 To FileList.SelectedItems.Count - 1
                Dim cmd As String = "adb -s " & deviceSerial & " shell rm -r "
                StreamInput.WriteLine(cmd & QuoteArg(PathBox.Text & FileList.SelectedItems(i)))
            Next

            StreamInput.WriteLine("exit")

            StreamOutput.ReadToEnd()
            cmdp.WaitForExit()
        End If

        ' Relists the current folder so that removed entries disappear.
        FolderList.Tag = "Refresh"
        FolderList_DoubleClick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Quotes a device path twice: in single quotes for the device shell, with ' written as '\'',
    ''' and in double quotes so it reaches adb as one argument. Example: "a b" becomes 'a b', then
    ''' "'a b'", then ^"'a b'^".
    ''' </summary>
    Private Function QuoteArg(value As String) As String
        Dim arg As String = "'" & value.Replace("'", "'\''") & "'"
        ' A double quote becomes \", and any backslashes just before it are doubled, so adb's
        ' argument parsing gives back the same text.
        arg = System.Text.RegularExpressions.Regex.Replace(arg, "(\\*)""", "$1$1\""")
        arg = """" & arg & """"
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In arg
            ' The line is parsed by cmd.exe, and escaped quotes do not open a quoted region for
            ' it. So every cmd metacharacter, including the outer quotes, gets a caret, and "&" or
            ' "|" in a name cannot split the command.
            If "()%!^""<>&|".IndexOf(ch) >= 0 Then
                sb.Append("^"c)
            End If
            sb.Append(ch)
        Next
        Return sb.ToString()
    End Function
End Class
