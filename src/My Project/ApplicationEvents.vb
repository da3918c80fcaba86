Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' StartForm starts the program again with a "local file|destination" argument, and the
        ''' running instance gets it here: the file is queued in TransferForm, whose first showing
        ''' starts the push; a file sent while another one moves waits behind it.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            For Each argument As String In e.CommandLine
                If argument.Contains("|") Then
                    Dim localFile As String = argument.Substring(0, argument.IndexOf("|"))
                    TransferForm.DGV1.Rows.Add()
                    TransferForm.DGV1(0, TransferForm.DGV1.Rows.Count - 1).Value = localFile
                    TransferForm.DGV1(0, TransferForm.DGV1.Rows.Count - 1).ToolTipText = argument.Substring(argument.IndexOf("|") + 1)
                    TransferForm.filesCount += 1
                    ' The bars count KiB, each file rounded up.
                    TransferForm.ProgressBar2.Maximum += (My.Computer.FileSystem.GetFileInfo(localFile).Length + 1023) \ 1024
                End If
            Next
            TransferForm.Show()
        End Sub
    End Class
End Namespace
