''' <summary>
''' Lets the user choose a device from the grid DGV1, where each row's first cell holds the device
''' serial in its ToolTipText and shows a display name. On load, names saved in
''' My.Settings.deviceName as pipe-separated "serial\name" entries replace the shown value of rows
''' whose serial matches, and the first row is selected. OK writes the chosen serial into
''' senderForm.Tag and closes, so senderForm must be assigned before then. Edited names have "|",
''' "\" and "/" stripped.
''' </summary>
Public Class DeviceSelectForm
    Public senderForm As Form

    Private Sub DeviceSelectForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Focus()
        Dim deviceList As New List(Of device)

        If Not IsNothing(My.Settings.deviceName) Then
            Dim savedNames As String = My.Settings.deviceName
            Dim devices As String() = savedNames.Split("|")
            If devices.Length >= 1 Then
                For i = 0 To devices.Length - 1
                    ' Entries without a backslash are skipped; "ABC\Phone" gives serial "ABC" and
                    ' name "Phone".
                    If devices(i).Contains("\") Then
                        Dim parts = devices(i).Split("\")
                        Dim saved As New device
                        saved.serial = parts(0)
                        saved.name = parts(1)
                        deviceList.Add(saved)
                    End If
                Next
            End If
            For Each row As DataGridViewRow In DGV1.Rows
                Dim named = From D As device In deviceList Where D.serial = row.Cells(0).ToolTipText Select D
                ' If several saved entries share a serial, the earliest one in the settings string
                ' wins.
                If (named.Any) Then
                    row.Cells(0).Value = named.First.name
                End If
            Next
        End If
        If DGV1.Rows.Count > 0 Then
            'add selection to first device
            DGV1.ClearSelection()
            DGV1.Rows(0).Selected = True
        End If

    End Sub

    Private Sub okBTN_Click(sender As Object, e As EventArgs) Handles okBTN.Click
        If Not DGV1.SelectedRows.Count = 0 Then
            senderForm.Tag = DGV1.SelectedRows(0).Cells(0).ToolTipText
        Else
            ' With no row selected, the first row's serial is used.
            senderForm.Tag = DGV1(0, 0).ToolTipText
        End If
        Me.Close()
    End Sub

    Private Sub DGV1_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV1.CellContentClick
    End Sub

    Private Sub DGV1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV1.CellEndEdit
        Dim name As String = DGV1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
        ' Removing "|" and "\" keeps an edited name from splitting wrongly when parsed back as
        ' "serial\name" entries.
        name = name.Replace("|", "")
        name = name.Replace("\", "")
        name = name.Replace("/", "")
        DGV1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = name

    End Sub

    Public Structure device
        Dim serial As String
        Dim name As String
    End Structure
End Class
