Imports System.Xml

Public Class SettingForm
    Private Sub SettingForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Each of these controls has a change handler below that writes straight back to
        ' My.Settings, so filling them here can only store the values they already hold.
        killADBCheck.Checked = My.Settings.killADB
        autoConnectCheck.Checked = My.Settings.autoConnect
        deviceIPBox.Text = My.Settings.deviceIP
        ' Extensions.xml holds one node per rule: its Path and a node whose children are the
        ' extensions, the shape TransferForm reads.
        If My.Computer.FileSystem.FileExists(StartForm.userPath & "Extensions.xml") Then
            Dim extensionsFile As New XmlDocument
            ' With no resolver, the loader follows no external DTD or entity reference named in
            ' the file.
            extensionsFile.XmlResolver = Nothing
            ' Any failure stops the loading without a message and keeps the rows already added. A
            ' malformed file throws, and so does a rule without an Extensions node, because the
            ' indexer then gives Nothing.
            Try
                extensionsFile.Load(StartForm.userPath & "Extensions.xml")
                For Each rule As XmlNode In extensionsFile.DocumentElement
                    Dim extensions As New List(Of String)
                    For Each extension As XmlNode In rule("Extensions").ChildNodes
                        extensions.Add(extension.InnerText)
                    Next
                    ' The grid shows the stored extensions with their dots, for example ".mp3,
                    ' .wav". Saving strips the dots and adds them back, so loading and saving keep
                    ' the same rule.
                    ExtensionsGrid.Rows.Add(rule("Path").InnerText, String.Join(", ", extensions))
                Next
            Catch ex As Exception

            End Try
        End If
        ' Going from -1 to 0 raises SelectedIndexChanged, so only the General page is visible when
        ' the form opens.
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub SettingForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' StartForm's closing makes the user folder and saves Setting.xml, then the program ends.
        StartForm.Close()
        ' The file is rebuilt from the grid on every close, so a row deleted in the grid also
        ' disappears from Extensions.xml.
        Dim extensionsFile As New XmlDocument
        Dim rootNode As XmlNode = extensionsFile.AppendChild(extensionsFile.CreateElement("Extensions"))
        For Each row As DataGridViewRow In ExtensionsGrid.Rows
            ' Appending "" turns a Nothing cell into "", so the empty new row and rows with a
            ' blank Path are not saved.
            If Not row.IsNewRow AndAlso row.Cells(0).Value & "" <> "" Then
                Dim rule As XmlNode = rootNode.AppendChild(extensionsFile.CreateElement("Rule"))
                rule.AppendChild(extensionsFile.CreateElement("Path")).InnerText = row.Cells(0).Value
                Dim extensions As XmlNode = rule.AppendChild(extensionsFile.CreateElement("Extensions"))
                ' "mp3, .wav" gives ".mp3" and ".wav": TransferForm compares them with the dot.
                For Each extension As String In (row.Cells(1).Value & "").Split(",")
                    ' Empty pieces are dropped. "mp3,,wav," splits into "mp3", "", "wav" and "",
                    ' and gives only ".mp3" and ".wav".
                    If extension.Trim <> "" Then
                        ' TrimStart removes every leading dot before one dot is added back:
                        ' "..mp3" gives ".mp3", and " wav" gives ".wav".
                        extensions.AppendChild(extensionsFile.CreateElement("Extension")).InnerText = "." & extension.Trim.TrimStart(".")
                    End If
                Next
            End If
        Next
        ' An exception from Save is swallowed, so the close always goes on.
        Try
            extensionsFile.Save(StartForm.userPath & "Extensions.xml")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The pages follow the order of ComboBox1: General, Wi-Fi, Devices, Extensions, Log.
        Dim pages() As Panel = {GeneralPanel, WifiPanel, DevicesPanel, ExtensionsPanel, LogPanel}
        ' Exactly one page is visible for an index from 0 to 4. An index of -1 hides all of them.
        For i As Integer = 0 To pages.Length - 1
            pages(i).Visible = (i = ComboBox1.SelectedIndex)
        Next
        ' The Devices page is rebuilt from the devices attached at the moment it is chosen.
        ' Earlier rows and unsaved edits are thrown away.
        If ComboBox1.SelectedIndex = 2 Then
            DevicesGrid.Rows.Clear()
            For Each dev As device In DeviceClass.ConnectionCheck()
                DevicesGrid.Rows.Add(dev.Serial, "")
                ' With deviceName "SER1\Phone|SER2\Tab", the row for SER1 shows "Phone". Pieces
                ' without a backslash, such as the single "" from an empty setting, are skipped.
                For Each entry As String In (My.Settings.deviceName & "").Split("|")
                    If entry.Contains("\") AndAlso entry.Split("\")(0) = dev.Serial Then
                        DevicesGrid(1, DevicesGrid.Rows.Count - 1).Value = entry.Split("\")(1)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub killADBCheck_CheckedChanged(sender As Object, e As System.EventArgs) Handles killADBCheck.CheckedChanged
        My.Settings.killADB = killADBCheck.Checked
    End Sub

    Private Sub changeLogBTN_Click(sender As Object, e As System.EventArgs) Handles changeLogBTN.Click
        ChangeLogForm.ShowDialog()
    End Sub

    Private Sub autoConnectCheck_CheckedChanged(sender As Object, e As System.EventArgs) Handles autoConnectCheck.CheckedChanged
        My.Settings.autoConnect = autoConnectCheck.Checked
    End Sub

    Private Sub deviceIPBox_TextChanged(sender As Object, e As System.EventArgs) Handles deviceIPBox.TextChanged
        My.Settings.deviceIP = deviceIPBox.Text
    End Sub

    Private Sub connectBTN_Click(sender As Object, e As System.EventArgs) Handles connectBTN.Click
        If DeviceClass.Connect(deviceIPBox.Text) Then
            MsgBox("Connected to " & deviceIPBox.Text)
        Else
            MsgBox("Unable to connect to " & deviceIPBox.Text)
        End If
    End Sub

    Private Sub disconnectBTN_Click(sender As Object, e As System.EventArgs) Handles disconnectBTN.Click
        If DeviceClass.Disconnect(deviceIPBox.Text) Then
            MsgBox("Disconnected from " & deviceIPBox.Text)
        Else
            MsgBox("Unable to disconnect from " & deviceIPBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' Names lose the separators of deviceName, which keeps "serial\name" entries joined by "|",
    ''' the format DeviceSelectForm reads. Names of devices not attached now are kept.
    ''' </summary>
    Private Sub DevicesGrid_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DevicesGrid.CellEndEdit
        Dim serial As String = DevicesGrid(0, e.RowIndex).Value
        ' The cell is cleaned before it is stored, so "My|Ph\one/" becomes "MyPhone". Appending ""
        ' first turns an emptied cell (Nothing) into "".
        Dim name As String = (DevicesGrid(1, e.RowIndex).Value & "").Replace("|", "").Replace("\", "").Replace("/", "")
        DevicesGrid(1, e.RowIndex).Value = name
        Dim names As New List(Of String)
        For Each entry As String In (My.Settings.deviceName & "").Split("|")
            ' This drops the old entry for this serial and any piece without a backslash, so each
            ' serial keeps at most one entry.
            If entry.Contains("\") AndAlso entry.Split("\")(0) <> serial Then
                names.Add(entry)
            End If
        Next
        ' Clearing the name removes the device's entry altogether.
        If name <> "" Then
            names.Add(serial & "\" & name)
        End If
        ' Starting from "SER1\Phone|SER2\Tab", renaming SER1 to "Work" gives "SER2\Tab|SER1\Work".
        ' The edited entry always moves to the end.
        My.Settings.deviceName = String.Join("|", names)
    End Sub
End Class
