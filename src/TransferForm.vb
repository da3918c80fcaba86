' Moves a queue of files between this computer and an Android device through adb, one file at a
' time, with a bar for the file and a bar for the whole queue. Each row of DGV1 holds a source in
' its value and a destination in its tooltip. PushFile or PullFile takes the first row, removes
' it, starts a long-running adb push or pull in mainP and turns on a timer. Each tick starts a
' background worker, unless one is still running, which measures how much has arrived and posts
' progress to the UI thread through Invoke. The worker's completion handler decides whether the
' file is finished or skipped, kills mainP and starts the next row, so the queue drains through
' this chain of calls.
Imports System.IO
Imports System.Threading
Imports System.Xml
''' <summary>
''' One instance serves both directions, and StartForm.Tag, read on load, decides which. Me.Tag is
''' also the return channel of the device and folder dialogs: they are handed this form, and their
''' answer is read from Me.Tag after they close.
''' </summary>
Public Class TransferForm
    ''' <summary>
    ''' Set by the skip button, by PushFile when no folder is chosen and by a worker after too many
    ''' empty readings; the next poll reads it, abandons the file and leaves the move to the next
    ''' row to the completion handler.
    ''' </summary>
    Dim stopUserPush As Boolean
    ''' <summary>
    ''' Source of the transfer: a local file for a push, a device path for a pull.
    ''' </summary>
    Dim currentFile As String
    ''' <summary>
    ''' Destination: for a push, a device folder ending in a slash, to which the file name is
    ''' appended; for a pull, a full local file path.
    ''' </summary>
    Dim choosePath As String

    ''' <summary>
    ''' KiB last reported for the current file, so each poll adds only its own growth to the overall
    ''' bar; reset to 0 for each file.
    ''' </summary>
    Dim sizeTotal As Integer
    ''' <summary>
    ''' Byte size of the current file, used to tell a partial reading, which rounds down, from a
    ''' complete one, which rounds up.
    ''' </summary>
    Dim _fileLenght As Long
    ''' <summary>
    ''' Polls that found no data for the current file; reset per file but not on a good reading, so
    ''' the zero readings need not be consecutive.
    ''' </summary>
    Dim errCount As Integer
    Public filesCount As Integer
    ''' <summary>
    ''' One-based position of the file in progress, shown as fileCurrent/filesCount and raised once
    ''' per started file.
    ''' </summary>
    Public fileCurrent As Integer

    Public deviceSerial As String
    ''' <summary>
    ''' Device folder the user agreed to reuse for the remaining files; while it is empty, the next
    ''' file that needs a folder asks again.
    ''' </summary>
    Public choosenPath As String

    ''' <summary>
    ''' The adb push or pull for the current file; it keeps running across polls and is killed when
    ''' the file ends or is skipped.
    ''' </summary>
    Dim mainP As New Process
    Public Delegate Sub UpdateProgressDelegate(ByVal Value1 As Integer, ByVal Value2 As Integer)
    ''' <summary>
    ''' Workers pass this to Invoke so that UpdateStatus runs on the UI thread.
    ''' </summary>
    Dim upd_Progress As New UpdateProgressDelegate(AddressOf UpdateStatus)
    ''' <summary>
    ''' Never shown; it only gathers the paths of skipped files, one per line, for the final report.
    ''' </summary>
    Dim ignoredOut As New TextBox

    ''' <summary>
    ''' Docks the window at the bottom-right of the working area and fixes its designed size as the
    ''' minimum before the first transfer starts.
    ''' </summary>
    Private Sub TransferForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Left = My.Computer.Screen.WorkingArea.Width - Me.Width
        Me.Top = My.Computer.Screen.WorkingArea.Height - Me.Height
        Me.MinimumSize = Me.Size
        Me.statusLBL.Text = ""
        Me.connectStatusLBL.Text = ""
        Me.countPorgressLBL.Text = ""
        If StartForm.Tag = "Pull" Then
            PullFile()
        Else
            If DGV1.Rows.Count > 0 Then
                PushFile()
            End If
        End If
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Starts sending the first queued row. It resolves the device and then the folder, creates
    ''' missing folders on the device, removes the row and launches adb push without waiting;
    ''' SendTimer and SendWorker then follow its progress. While a worker or the timer is active,
    ''' the guard below makes the call do nothing.
    ''' </summary>
    Public Sub PushFile()
        ' The skip flag, the skip tag and the retry count are cleared for the new file even when
        ' the guard returns early.
        stopUserPush = False
        Me.skipBTN.Tag = ""
        errCount = 0
        'Check for connected devices
        If SendWorker.IsBusy Or DGV1.Rows.Count = 0 Or SendTimer.Enabled Then
            Exit Sub
        End If
        Me.ProgressBar1.Value = 0
        Dim dev As New List(Of device)
        If connectStatusLBL.Text = "" Then
            connectStatusLBL.Text = "Connecting..."
        End If
        ' With auto-connect on, a connect to the saved address is tried first; the one-second
        ' pause then blocks the UI thread before the device list is read.
        If My.Settings.autoConnect And My.Settings.deviceIP <> "" Then
            Connect(My.Settings.deviceIP)
        End If
        Threading.Thread.Sleep(1000)
        dev = ConnectionCheck()
        Dim selected As New device
        ' With no device, the whole transfer ends by closing StartForm.
        If Not dev.Any Then
            Me.connectStatusLBL.Text = "Not connected"
            MsgBox("Device not found" + vbNewLine + "Make sure USB debbuging is checked in device")
            StartForm.Close()
            Exit Sub
        End If
        ' With several devices, the remembered serial is kept if the list holds a matching entry.
        ' Otherwise the user picks one in DeviceSelectForm, and an empty answer leaves the row in
        ' the queue and starts nothing.
        If dev.Count > 1 Then
            selected = New device
            If Not IsNothing(deviceSerial) Then
                selected.Serial = deviceSerial
                If deviceSerial.Contains(":") Then
                    selected.ConnectType = "wifi"
                Else
                    selected.ConnectType = "usb"
                End If
            End If
            If Not IsNothing(selected) Then
                If Not dev.Contains(selected) Then
                    DeviceSelectForm.Close()
                    For Each item In dev
                        DeviceSelectForm.DGV1.Rows.Add()
                        DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).ToolTipText = item.Serial
                        DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).Value = item.Serial
                    Next
                    DeviceSelectForm.senderForm = Me
                    DeviceSelectForm.ShowDialog()
                    deviceSerial = Tag
                    Tag = ""
                    If deviceSerial = "" Then
                        Exit Sub
                    End If
                End If
            End If
        Else
            ' A single device is used without asking and replaces any earlier serial.
            deviceSerial = dev(0).Serial
        End If
        If IsNothing(dev) Then
            Me.connectStatusLBL.Text = "Not connected"
        Else
            ' A serial that holds a colon, as an address with a port does, is reported as a Wi-Fi
            ' connection.
            If deviceSerial.Contains(":") Then
                Me.connectStatusLBL.Text = "Connected via WI-FI"
                skipBTN.Enabled = True
            Else
                Me.connectStatusLBL.Text = "Connected via USB"
                skipBTN.Enabled = True
            End If
        End If
        sizeTotal = 0
        ' The first row's value is the file and its tooltip the destination rule: Auto, Choose,
        ' Choose| followed by a subfolder, or a literal device folder.
        currentFile = DGV1.Item(0, 0).Value
        choosePath = DGV1.Item(0, 0).ToolTipText
        Dim pathOk As Boolean = True
        ' Auto looks up the file's extension in Extensions.xml; with no such file, or no match, it
        ' falls back to asking, as Choose does.
        If choosePath = "Auto" Then
            If My.Computer.FileSystem.FileExists(StartForm.userPath + "Extensions.xml") Then
                Dim extensionsfile As New XmlDocument
                ' With no resolver, the document cannot pull in external resources while it loads.
                extensionsfile.XmlResolver = Nothing
                Try
                    extensionsfile.Load(StartForm.userPath + "Extensions.xml")
                Catch ex As Exception
                    ' A file that fails to load matches no extension, so the folder is asked for.
                    GoTo ExtensionNotFound
                End Try
                Dim f As Integer = -1
                ' Each child of the root is a group holding a Path element and other elements
                ' whose children list extensions, dot included, compared without regard to case.
                ' For photo.JPG an entry .jpg matches and the group's Path becomes the folder; the
                ' first match wins.
                For Each x As XmlNode In extensionsfile.DocumentElement
                    For Each y As XmlNode In x.ChildNodes
                        For f = 0 To y.ChildNodes.Count - 1
                            If y.ChildNodes.Item(f).InnerText.ToLower = IO.Path.GetExtension(currentFile).ToLower Then
                                If Not IsNothing(y.ParentNode("Path").InnerText) Then
                                    choosePath = y.ParentNode("Path").InnerText
                                End If
                                GoTo ExtensionFound
                            End If
                        Next
                    Next
                Next
ExtensionNotFound:
                ' Reached when nothing matched: a remembered folder is reused, or else the folder
                ' dialog asks.
                If choosePath = "Auto" Then
                    If choosenPath = "" Then
                        ChoosePathForm()
                        choosePath = choosenPath
                        ' Yes keeps the folder for the remaining files. No uses it for this file
                        ' only: choosenPath is cleared and pathOk set false, so no skip is forced.
                        If choosenPath <> "" Then
                            If MsgBox("Do you like use this path for remaining files ?", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                                choosenPath = ""
                                pathOk = False
                            End If
                        End If
                    Else
                        choosePath = choosenPath
                    End If
                    ' An empty choosenPath with pathOk still true means the dialog gave no folder,
                    ' so the file is marked for skipping. The push still starts, and the first
                    ' poll abandons it and removes whatever reached the device.
                    If choosenPath = "" And pathOk Then
                        skipBTN_Click(Nothing, Nothing)
                    End If
                End If
ExtensionFound:
            Else
                If choosenPath = "" Then
                    ChoosePathForm()
                    choosePath = choosenPath
                    If choosenPath <> "" Then
                        If MsgBox("Do you like use this path for remaining files ?", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                            choosenPath = ""
                            pathOk = False
                        End If
                    End If
                Else
                    choosePath = choosenPath
                End If
                If choosenPath = "" And pathOk Then
                    skipBTN_Click(Nothing, Nothing)
                End If
            End If
        ElseIf choosePath = "Choose" Then
            ' The same ask-or-reuse steps as under Auto, without the extension lookup.
            If choosenPath = "" Then
                ChoosePathForm()
                choosePath = choosenPath
                If choosenPath <> "" Then
                    If MsgBox("Do you like use this path for remaining files ?", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                        choosenPath = ""
                        pathOk = False
                    End If
                End If
            Else
                choosePath = choosenPath
            End If
            If choosenPath = "" And pathOk Then
                skipBTN_Click(Nothing, Nothing)
            End If
        ElseIf choosePath.StartsWith("Choose|") Then
            ' Choose| is replaced by the chosen folder, so Choose|Backup/ with /sdcard/ chosen
            ' gives /sdcard/Backup/.
            If choosenPath = "" Then
                ChoosePathForm()
                choosePath = choosePath.Replace("Choose|", choosenPath)
                If choosenPath <> "" Then
                    If MsgBox("Do you like use this path for remaining files ?", MsgBoxStyle.YesNo, Text) = MsgBoxResult.No Then
                        choosenPath = ""
                        pathOk = False
                    End If
                End If
            Else
                choosePath = choosePath.Replace("Choose|", choosenPath)
            End If
            If choosenPath = "" And pathOk Then
                skipBTN_Click(Nothing, Nothing)
            End If
        End If
        ' mainP gets the same settings for every file; StartAdb closes it and starts it again with
        ' new arguments.
        mainP.StartInfo.CreateNoWindow = True
        mainP.StartInfo.FileName = AdbExecutable()
        mainP.StartInfo.WorkingDirectory = My.Settings.adbPath
        mainP.StartInfo.RedirectStandardInput = True
        mainP.StartInfo.RedirectStandardError = True
        mainP.StartInfo.RedirectStandardOutput = True
        mainP.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        mainP.StartInfo.UseShellExecute = False

        'Create the directory if doesn't exists
        Dim folderPath As String = ""
        ' Each prefix ending in a slash is created in turn, parent first, waiting for each mkdir.
        ' For sdcard/Music/Rock/ the split gives four parts, and the loop makes sdcard/,
        ' sdcard/Music/ and sdcard/Music/Rock/; text after the last slash is never made a folder.
        ' The output of mkdir is not read.
        If choosePath <> "" Then
            If choosePath.Contains("/") Then
                For x = 0 To choosePath.Split("/").Length - 2
                    folderPath += choosePath.Split("/")(x) + "/"
                    StartAdb(mainP, "-s", deviceSerial, "shell", "mkdir " + ShellQuote(folderPath))
                    mainP.WaitForExit()
                Next
            End If
        End If

        ' The row leaves the queue only here, after every early exit above; the removal also fires
        ' DGV1_RowsRemoved, which resizes the window.
        DGV1.Rows.RemoveAt(0)
        ' The bars count KiB, since an Integer holds no more than 2 GiB of bytes. The whole file
        ' rounds up.
        _fileLenght = My.Computer.FileSystem.GetFileInfo(currentFile).Length
        ProgressBar1.Maximum = (_fileLenght + 1023) \ 1024
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        fileCurrent += 1

        countPorgressLBL.Text = fileCurrent & "/" & filesCount

        statusLBL.Text = Path.GetFileName(currentFile) + vbNewLine + "to" + vbNewLine + choosePath
        ' Started without waiting; progress comes from SendWorker listing the device, not from
        ' adb's own output.
        StartAdb(mainP, "-s", deviceSerial, "push", currentFile, choosePath + Path.GetFileName(currentFile))
        SendTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Value1 is the file bar's new position and Value2 the amount to add to the overall bar.
    ''' Either is dropped when it would leave its bar's range, because setting a ProgressBar value
    ''' outside Minimum and Maximum throws.
    ''' </summary>
    Public Sub UpdateStatus(ByVal Value1 As Integer, ByVal Value2 As Integer)
        'Safely update progress bar value on UI thread!
        If Value1 >= ProgressBar1.Minimum And Value1 <= ProgressBar1.Maximum Then
            ProgressBar1.Value = Value1
        End If
        If ProgressBar2.Value + Value2 >= ProgressBar2.Minimum And ProgressBar2.Value + Value2 <= ProgressBar2.Maximum Then
            ProgressBar2.Value += Value2
        End If
    End Sub

    ''' <summary>
    ''' The Cancel tag keeps a worker that finds stopUserPush set from deleting the partial file or
    ''' recording a skip.
    ''' </summary>
    Private Sub cancelBTN_Click(sender As System.Object, e As System.EventArgs) Handles cancelBTN.Click
        cancelBTN.Tag = "Cancel"
        StartForm.Close()
    End Sub

    ''' <summary>
    ''' A tick starts a poll only once the previous one has finished, so polls never overlap.
    ''' </summary>
    Private Sub SendTimer_Tick(sender As System.Object, e As System.EventArgs) Handles SendTimer.Tick
        If Not SendWorker.IsBusy Then
            SendWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the flag: the file is dropped at the next poll, and the button stays disabled
    ''' until the next file connects.
    ''' </summary>
    Private Sub skipBTN_Click(sender As System.Object, e As System.EventArgs) Handles skipBTN.Click
        stopUserPush = True
        connectStatusLBL.Text = "Skipping..."
        skipBTN.Enabled = False
    End Sub

    Private Sub DGV1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV1.CellContentClick
    End Sub

    ''' <summary>
    ''' In the full view, the window grows by 10 pixels per queued row until it reaches half the
    ''' working area, then moves so its bottom stays on the working area's bottom. With DGV1.Top at
    ''' 60 and 5 rows, the height becomes 50 + 60 + 100 = 210.
    ''' </summary>
    Private Sub DGV1_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DGV1.RowsAdded
        If ProgressBar1.Visible Then
            If Me.Height < My.Computer.Screen.WorkingArea.Height / 2 Then
                Dim addHeight As Integer = 10 * DGV1.Rows.Count
                Me.Height = addHeight + DGV1.Top + 100
            End If
            Me.Top = My.Computer.Screen.WorkingArea.Height - Me.Height
        End If
    End Sub

    ''' <summary>
    ''' Mirror of DGV1_RowsAdded: it shrinks the window only while it is above the minimum height
    ''' and keeps it docked at the bottom.
    ''' </summary>
    Private Sub DGV1_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DGV1.RowsRemoved
        If ProgressBar1.Visible Then
            If Me.Height > Me.MinimumSize.Height Then
                Dim addHeight As Integer = 10 * DGV1.Rows.Count
                Me.Height = addHeight + DGV1.Top + 100
            End If
            Me.Top = My.Computer.Screen.WorkingArea.Height - Me.Height
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread on each tick. It lists the remote destination, sums the sizes found
    ''' and reports them; five empty readings are tolerated, and the next one abandons the file.
    ''' </summary>
    Private Sub SendWorker_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles SendWorker.DoWork
        Dim pollProcess As New Process
        pollProcess.StartInfo.CreateNoWindow = True
        pollProcess.StartInfo.FileName = AdbExecutable()
        pollProcess.StartInfo.WorkingDirectory = My.Settings.adbPath
        pollProcess.StartInfo.RedirectStandardInput = True
        pollProcess.StartInfo.RedirectStandardError = True
        pollProcess.StartInfo.RedirectStandardOutput = True
        pollProcess.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        pollProcess.StartInfo.UseShellExecute = False
        ' A skip or abandon stops the timer, deletes the partial file on the device and records
        ' the file in skipBTN.Tag for the completion handler. After Cancel nothing is deleted and
        ' the poll goes ahead.
        If stopUserPush Then
            SendTimer.Enabled = False
            If cancelBTN.Tag = "" Then
                Me.skipBTN.Tag = currentFile
                'delete the file
                StartAdb(pollProcess, "-s", deviceSerial, "shell", "rm -r " + ShellQuote(choosePath + Path.GetFileName(currentFile)))
                pollProcess.StandardOutput.ReadToEnd()
                pollProcess.WaitForExit()
                Exit Sub
            End If
        End If

        ' The listing is recursive, so a destination that is a folder adds the sizes of all the
        ' files under it.
        StartAdb(pollProcess, "-s", deviceSerial, "shell", "ls -l -R " + ShellQuote(choosePath + Path.GetFileName(currentFile)))
        Dim pollOutput As StreamReader = pollProcess.StandardOutput

        'Capture operation result
        Dim strResult As String = ""
        Dim size As Long = 0

        While Not pollOutput.EndOfStream
            strResult = pollOutput.ReadLine

            ' Only lines holding sdcard_rw are read, and the size is the first number after that
            ' word. For sdcard_rw 5120 x the digit search stops at index 10, and Mid from
            ' one-based position 10 starts at the space before it. LTrim drops that space, and the
            ' cut up to the next space leaves 5120 plus a space; IsNumeric accepts it, and Trim
            ' removes the space before the value is added.
            If strResult.Contains("sdcard_rw") Then
                strResult = Mid(strResult, InStr(strResult, "sdcard_rw"))
                Dim firstNumberPos As Integer = 0
                For x = 0 To strResult.Length - 1
                    If IsNumeric(strResult(x)) Then
                        firstNumberPos = x
                        Exit For
                    End If
                Next
                strResult = Mid(strResult, firstNumberPos)
                strResult = LTrim(strResult)
                strResult = Mid(strResult, 1, InStr(strResult, " "))
                If IsNumeric(strResult) Then
                    size += Trim(strResult)
                End If
            End If
        End While
        pollProcess.WaitForExit()

        ' Zero covers a missing file as well as an empty listing. errCount climbs to 5, and a
        ' sixth zero reading marks the file abandoned through stopUserPush and skipBTN.Tag.
        If size = 0 Then
            If errCount = 5 Then
                stopUserPush = True
                Me.skipBTN.Tag = currentFile
                Exit Sub
            End If
            errCount += 1
        Else
            ' DoWork runs off the UI thread, so the bars are set through Invoke. The second value
            ' is the growth since the last poll and is added to the overall bar: readings of 400
            ' then 1000 add 400 and then 600. Bars count KiB: a partial copy rounds down and the
            ' whole file up, to the file bar's Maximum.
            Dim sizeKiB As Integer = If(size < _fileLenght, size \ 1024, (size + 1023) \ 1024)
            Invoke(upd_Progress, New Object() {sizeKiB, sizeKiB - sizeTotal})
            sizeTotal = sizeKiB
        End If
    End Sub

    Private Sub SendWorker_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles SendWorker.ProgressChanged
    End Sub

    Private Sub SendWorker_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SendWorker.RunWorkerCompleted
        ' skipBTN.Tag carries a skipped or abandoned file over from the worker. Its name is listed
        ' once, and the overall bar gets the file's unsent bytes so it can still fill: 300 of 1000
        ' sent adds 700.
        ' A skip pressed while a poll was already running is handled by the next poll.
        Dim skipped As Boolean = skipBTN.Tag <> ""
        If Not skipBTN.Tag = "" Then
            If ignoredOut.Text.Contains(skipBTN.Tag) = False Then
                ignoredOut.Text += skipBTN.Tag & vbNewLine
            End If
            'show skipped in form
            Dim dif As Integer = ProgressBar1.Maximum - ProgressBar1.Value
            If ProgressBar2.Value + dif >= ProgressBar2.Minimum And ProgressBar2.Value + dif <= ProgressBar2.Maximum Then
                ProgressBar2.Value += dif
            End If
            skipBTN.Tag = ""
        End If
        ' The file ends when its bar reaches Maximum or it was skipped; otherwise the timer keeps
        ' polling. Kill is wrapped because adb may already have exited.
        If ProgressBar1.Value >= ProgressBar1.Maximum Or skipped Then
            SendTimer.Enabled = False
            Try
                mainP.Kill()
            Catch ex As Exception

            End Try
            ' Chains to the next row. With the queue empty, a non-empty skipped list is put in
            ' SettingForm's DebugCMD box and only this form closes; otherwise StartForm is closed.
            If DGV1.Rows.Count > 0 Then
                PushFile()
            Else
                If ignoredOut.Text <> "" Then
                    SettingForm.Show()
                    SettingForm.DebugCMD.Text = ignoredOut.Text
                    SettingForm.ComboBox1.SelectedIndex = 4
                    Me.Close()
                Else
                    StartForm.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user browse the device for a folder for currentFile. It checks the device list
    ''' again, asking as PushFile does when several devices are present, then shows ExploreSendForm
    ''' modally. A non-empty Me.Tag afterwards becomes choosenPath; with no device or an empty
    ''' answer, choosenPath stays as it was.
    ''' </summary>
    Private Sub ChoosePathForm()
        Dim dev As List(Of device) = ConnectionCheck()
        If Not dev.Any Then
            MsgBox("Device not found")
            Exit Sub
        End If
        If dev.Count > 1 Then
            Dim selected As New device
            If deviceSerial <> "" Then
                selected.Serial = deviceSerial
                If deviceSerial.Contains(":") Then
                    selected.ConnectType = "wifi"
                Else
                    selected.ConnectType = "usb"
                End If
            End If
            ' Me.Tag is cleared before the dialog so that an old value cannot be taken as the
            ' chosen serial.
            If Not dev.Contains(selected) Then
                Me.Tag = ""
                DeviceSelectForm.Close()
                For Each item In dev
                    DeviceSelectForm.DGV1.Rows.Add()
                    DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).ToolTipText = item.Serial
                    DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).Value = item.Serial
                Next
                DeviceSelectForm.senderForm = Me
                DeviceSelectForm.ShowDialog()
                deviceSerial = Tag
                If deviceSerial = "" Then
                    Exit Sub
                End If
            End If
        Else
            deviceSerial = dev(0).Serial
        End If
        ExploreSendForm.Close()
        ' Cleared again so that only a folder set by ExploreSendForm is read below.
        Me.Tag = ""
        ExploreSendForm.senderForm = Me
        ExploreSendForm.Text = IO.Path.GetFileName(currentFile)
        ExploreSendForm.deviceSerial = deviceSerial
        ExploreSendForm.ShowDialog()
        If Tag <> "" Then
            choosenPath = Tag
            Tag = ""
        End If
    End Sub

    ''' <summary>
    ''' Toggles a compact view. If the file bar is hidden, every control is shown again, the overall
    ''' bar returns to its place and DGV1_RowsAdded refits the height. Otherwise every control but
    ''' the overall bar is hidden, and the window shrinks to that bar plus 20 pixels, docked at the
    ''' bottom.
    ''' </summary>
    Private Sub progressBar2_Click(sender As System.Object, e As System.EventArgs) Handles ProgressBar2.Click
        If Not ProgressBar1.Visible Then
            For Each box As Control In Me.Controls
                box.Visible = True
            Next
            ProgressBar2.Top = 29
            Me.MinimumSize = New Drawing.Size(Me.Width, 220)
            DGV1_RowsAdded(Nothing, Nothing)
        Else
            For Each box As Control In Me.Controls
                If box.Name <> ProgressBar2.Name Then
                    box.Visible = False
                End If
            Next
            Me.MinimumSize = New Drawing.Size(Me.Width, ProgressBar2.Height + 20)
            Me.Height = ProgressBar2.Height + 20
            ProgressBar2.Top = 10
            Me.Top = My.Computer.Screen.WorkingArea.Height - Me.Height
        End If
    End Sub

    Private Sub progressBar1_Click(sender As System.Object, e As System.EventArgs) Handles ProgressBar1.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Pull counterpart of PushFile, with the same device steps. The row's value is the device path
    ''' and its tooltip the local file path, so no folder is asked for. The remote size is read
    ''' once, waiting for the listing, before adb pull starts; ReceiveWorker then tracks the local
    ''' file as it grows.
    ''' </summary>
    Public Sub PullFile()
        stopUserPush = False
        Me.skipBTN.Tag = ""
        errCount = 0
        'Check for connected devices
        If ReceiveWorker.IsBusy Or DGV1.Rows.Count = 0 Or ReceiveTimer.Enabled Then
            Exit Sub
        End If
        Me.ProgressBar1.Value = 0
        Dim dev As New List(Of device)
        If connectStatusLBL.Text = "" Then
            connectStatusLBL.Text = "Connecting..."
        End If
        If My.Settings.autoConnect And My.Settings.deviceIP <> "" Then
            Connect(My.Settings.deviceIP)
        End If
        Threading.Thread.Sleep(1000)
        dev = ConnectionCheck()
        Dim selected As New device
        If Not dev.Any Then
            Me.connectStatusLBL.Text = "Not connected"
            MsgBox("Device not found" + vbNewLine + "Make sure USB debbuging is checked in device")
            StartForm.Close()
            Exit Sub
        End If
        If dev.Count > 1 Then
            selected = New device
            If Not IsNothing(deviceSerial) Then
                selected.Serial = deviceSerial
                If deviceSerial.Contains(":") Then
                    selected.ConnectType = "wifi"
                Else
                    selected.ConnectType = "usb"
                End If
            End If
            If Not IsNothing(selected) Then
                If Not dev.Contains(selected) Then
                    DeviceSelectForm.Close()
                    For Each item In dev
                        DeviceSelectForm.DGV1.Rows.Add()
                        DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).ToolTipText = item.Serial
                        DeviceSelectForm.DGV1.Item(0, DeviceSelectForm.DGV1.Rows.Count - 1).Value = item.Serial
                    Next
                    DeviceSelectForm.senderForm = Me
                    DeviceSelectForm.ShowDialog()
                    deviceSerial = Tag
                    Tag = ""
                    If deviceSerial = "" Then
                        Exit Sub
                    End If
                End If
            End If
        Else
            deviceSerial = dev(0).Serial
        End If
        If IsNothing(dev) Then
            Me.connectStatusLBL.Text = "Not connected"
        Else
            If deviceSerial.Contains(":") Then
                Me.connectStatusLBL.Text = "Connected via WI-FI"
                skipBTN.Enabled = True
            Else
                Me.connectStatusLBL.Text = "Connected via USB"
                skipBTN.Enabled = True
            End If
        End If
        sizeTotal = 0
        currentFile = DGV1.Item(0, 0).Value
        choosePath = DGV1.Item(0, 0).ToolTipText

        mainP.StartInfo.CreateNoWindow = True
        mainP.StartInfo.FileName = AdbExecutable()
        mainP.StartInfo.WorkingDirectory = My.Settings.adbPath
        mainP.StartInfo.RedirectStandardInput = True
        mainP.StartInfo.RedirectStandardError = True
        mainP.StartInfo.RedirectStandardOutput = True
        mainP.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        mainP.StartInfo.UseShellExecute = False
        DGV1.Rows.RemoveAt(0)
        ' Here currentFile is the device path and choosePath the full local file path. The row
        ' is removed before its size is read.
        StartAdb(mainP, "-s", deviceSerial, "shell", "ls -l -R " + ShellQuote(currentFile))

        Dim outputV As StreamReader = mainP.StandardOutput

        'Capture operation result
        Dim strResult As String = ""
        Dim size As Long = 0

        ' The same parsing as in SendWorker_DoWork; for a folder, the recursive listing sums every
        ' matching line.
        While Not outputV.EndOfStream
            strResult = outputV.ReadLine

            If strResult.Contains("sdcard_rw") Then
                strResult = Mid(strResult, InStr(strResult, "sdcard_rw"))
                Dim firstNumberPos As Integer = 0
                For x = 0 To strResult.Length - 1
                    If IsNumeric(strResult(x)) Then
                        firstNumberPos = x
                        Exit For
                    End If
                Next
                strResult = Mid(strResult, firstNumberPos)
                strResult = LTrim(strResult)
                strResult = Mid(strResult, 1, InStr(strResult, " "))
                If IsNumeric(strResult) Then
                    size += Trim(strResult)
                End If
            End If
        End While
        mainP.WaitForExit()
        ' When the listing gives no size, Maximum stays 0, so the first completed poll counts the
        ' file as done and kills the pull. The bar counts KiB, as for a push.
        _fileLenght = size
        ProgressBar1.Maximum = (size + 1023) \ 1024
        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        fileCurrent += 1

        countPorgressLBL.Text = fileCurrent & "/" & filesCount

        statusLBL.Text = Path.GetFileName(currentFile) + vbNewLine + "to" + vbNewLine + IO.Path.GetDirectoryName(choosePath)

        ' The local folder is created if it is missing; a failure to create it is swallowed here.
        If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(choosePath)) Then
            Try
                My.Computer.FileSystem.CreateDirectory(IO.Path.GetDirectoryName(choosePath))
            Catch ex As Exception

            End Try
        End If

        ' Started without waiting; ReceiveTimer drives the polls from here on.
        StartAdb(mainP, "-s", deviceSerial, "pull", currentFile, choosePath)
        ReceiveTimer.Enabled = True
    End Sub


    ''' <summary>
    ''' Polls the local file on each ReceiveTimer tick. A skip or abandon deletes the partial local
    ''' file, ignoring errors, and records the file in skipBTN.Tag. Otherwise the local size feeds
    ''' the bars, with the same five-reading tolerance as SendWorker_DoWork.
    ''' </summary>
    Private Sub ReceiveWorker_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles ReceiveWorker.DoWork
        Dim pollProcess As New Process
        pollProcess.StartInfo.CreateNoWindow = True
        pollProcess.StartInfo.FileName = Environ("Windir") + "\System32\cmd.exe"
        pollProcess.StartInfo.WorkingDirectory = My.Settings.adbPath
        pollProcess.StartInfo.RedirectStandardInput = True
        pollProcess.StartInfo.RedirectStandardError = True
        pollProcess.StartInfo.RedirectStandardOutput = True
        pollProcess.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        pollProcess.StartInfo.UseShellExecute = False
        pollProcess.Close()
        pollProcess.Start()

        'Setup reader and writer
        Dim pollOutput As StreamReader = pollProcess.StandardOutput
        Dim pollInput As StreamWriter = pollProcess.StandardInput
        ' Nothing uses this shell: closing its input and output ends it.
        pollInput.Close()
        pollOutput.Close()

        If stopUserPush Then
            ReceiveTimer.Enabled = False
            If cancelBTN.Tag = "" Then
                Me.skipBTN.Tag = currentFile

                Try
                    My.Computer.FileSystem.DeleteFile(choosePath)
                Catch ex As Exception

                End Try
                Exit Sub
            End If
        End If

        Dim size As Long = 0
        ' Progress on a pull is the size of the local file adb is writing. While adb has made no
        ' file, the size counts as 0.
        If My.Computer.FileSystem.FileExists(choosePath) Then
            size = My.Computer.FileSystem.GetFileInfo(choosePath).Length
        End If

        If size = 0 Then
            If errCount = 5 Then
                stopUserPush = True
                Me.skipBTN.Tag = currentFile
                Exit Sub
            End If
            errCount += 1
        Else
            ' A 2,500-byte file has a Maximum of 3. A 2,000-byte reading gives 1, and the full
            ' 2,500 gives 3, which ends the file.
            Dim sizeKiB As Integer = If(size < _fileLenght, size \ 1024, (size + 1023) \ 1024)
            Invoke(upd_Progress, New Object() {sizeKiB, sizeKiB - sizeTotal})
            sizeTotal = sizeKiB
        End If
    End Sub

    Private Sub ReceiveWorker_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ReceiveWorker.RunWorkerCompleted
        ' A skip pressed while a poll was already running is handled by the next poll.
        Dim skipped As Boolean = skipBTN.Tag <> ""
        If Not skipBTN.Tag = "" Then
            If ignoredOut.Text.Contains(skipBTN.Tag) = False Then
                ignoredOut.Text += skipBTN.Tag & vbNewLine
            End If
            'show skipped in form
            Dim dif As Integer = ProgressBar1.Maximum - ProgressBar1.Value
            If ProgressBar2.Value + dif >= ProgressBar2.Minimum And ProgressBar2.Value + dif <= ProgressBar2.Maximum Then
                ProgressBar2.Value += dif
            End If
            skipBTN.Tag = ""
        End If
        If ProgressBar1.Value >= ProgressBar1.Maximum Or skipped Then
            ReceiveTimer.Enabled = False
            Try
                mainP.Kill()
            Catch ex As Exception

            End Try
            If DGV1.Rows.Count > 0 Then
                PullFile()
            Else
                If ignoredOut.Text <> "" Then
                    SettingForm.Show()
                    SettingForm.DebugCMD.Text = ignoredOut.Text
                    SettingForm.ComboBox1.SelectedIndex = 4
                    Me.Close()
                Else
                    StartForm.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a poll only once the last one has finished, as SendTimer_Tick does.
    ''' </summary>
    Private Sub ReceiveTimer_Tick(sender As System.Object, e As System.EventArgs) Handles ReceiveTimer.Tick
        If Not ReceiveWorker.IsBusy Then
            ReceiveWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Prefers adb.exe in the configured folder, as a full path; otherwise the bare name is left to
    ''' the system's search for executables.
    ''' </summary>
    Private Function AdbExecutable() As String
        Dim adbDir As String = My.Settings.adbPath
        If Not String.IsNullOrEmpty(adbDir) Then
            Dim candidate As String = Path.Combine(adbDir, "adb.exe")
            If File.Exists(candidate) Then
                Return Path.GetFullPath(candidate)
            End If
        End If
        Return "adb.exe"
    End Function

    ''' <summary>
    ''' Quotes each argument for the Windows command line, joins them and starts proc. Close
    ''' releases the previous run, so one Process object can be started again for each command.
    ''' Standard input is closed at once so adb never waits on it; output is left to the caller.
    ''' </summary>
    Private Sub StartAdb(ByVal proc As Process, ByVal ParamArray args() As String)
        Dim quoted As New List(Of String)
        For Each arg As String In args
            quoted.Add(AdbArgument(arg))
        Next
        proc.StartInfo.Arguments = String.Join(" ", quoted.ToArray())
        proc.Close()
        proc.Start()
        If proc.StartInfo.RedirectStandardInput Then
            proc.StandardInput.Close()
        End If
    End Sub

    ''' <summary>
    ''' Wraps a value in double quotes so that the usual Windows argument parser hands it back
    ''' unchanged. Backslashes stay literal unless they come before a quote or the end: before a
    ''' quote they are doubled plus one more to escape it, and at the end they are only doubled.
    ''' a\"b becomes "a\\\"b", and C:\dir\ becomes "C:\dir\\".
    ''' </summary>
    Private Function AdbArgument(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Dim sb As New System.Text.StringBuilder("""")
        Dim slashes As Integer = 0
        For Each c As Char In value
            If c = "\"c Then
                slashes += 1
                Continue For
            End If
            If c = """"c Then
                sb.Append("\"c, slashes * 2 + 1)
            Else
                sb.Append("\"c, slashes)
            End If
            slashes = 0
            sb.Append(c)
        Next
        sb.Append("\"c, slashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Wraps a value in single quotes for the device shell, inside which nothing is special. Each
    ''' quote closes the string, adds an escaped quote and reopens it, so it's becomes 'it'\''s'.
    ''' StartAdb then passes the result through AdbArgument as well.
    ''' </summary>
    Private Function ShellQuote(ByVal value As String) As String
        If value Is Nothing Then value = ""
        Return "'" + value.Replace("'", "'\''") + "'"
    End Function
End Class
