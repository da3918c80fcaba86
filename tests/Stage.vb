<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Puts the program on the stand-in drive that "stubs/run.sh --layout" makes, with a user folder and
' a device root of the tests' own, and pumps the forms' messages while a job runs.
Module Stage
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "FastPushTests")
    Public ReadOnly Devices As String = Path.Combine(Home, "devices")
    Public ReadOnly UserFolder As String = Path.Combine(Home, "AppData/Local/ZENMEVEL/FastPush/")

    Sub Prepare()
        Environment.SetEnvironmentVariable("Windir", "/:\Windows")
        Environment.SetEnvironmentVariable("UserProfile", Home)
        Environment.SetEnvironmentVariable("FASTPUSH_DEVICES", Devices)
        Environment.SetEnvironmentVariable("FASTPUSH_RATE", Nothing)
        If Directory.Exists(Home) Then Directory.Delete(Home, True)
        Directory.CreateDirectory(Devices)
        Directory.CreateDirectory(UserFolder)
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        My.Forms.StartForm = Nothing
        My.Forms.TransferForm = Nothing
        My.Forms.SettingForm = Nothing
        My.Settings.Reset()
        My.Settings.adbPath = "/:\ProgramData\ZENMEVEL\FastPush\ADB\"
        DeviceClass.adbPath = My.Settings.adbPath
    End Sub

    ' A device folder with the given files (relative paths, each holding its own name).
    Sub Device(serial As String, ParamArray files() As String)
        Dim folder As String = Path.Combine(Devices, serial)
        Directory.CreateDirectory(folder)
        For Each file As String In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(folder, file)))
            IO.File.WriteAllText(Path.Combine(folder, file), file)
        Next
    End Sub

    ' A file of the given size that holds no data on the disk.
    Sub Sparse(file As String, size As Long)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Using stream As FileStream = IO.File.Create(file)
            stream.SetLength(size)
        End Using
    End Sub

    ' How many processes run the given program.
    Function Running(program As String) As Integer
        Dim count As Integer = 0
        For Each folder As String In Directory.GetDirectories("/proc")
            Try
                If IO.File.ReadAllText(folder & "/cmdline").Contains(program) Then count += 1
            Catch ex As Exception
            End Try
        Next
        Return count
    End Function

    Sub PumpUntil(done As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim limit As Date = Now.AddSeconds(seconds)
        While Not done() And Now < limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(done(), "the job did not end in time")
    End Sub

    ' Runs a form's own private handler or step, as its control's event would.
    Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Dim method = target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If args.Length = 0 And method.GetParameters().Length = 2 Then args = {Nothing, EventArgs.Empty}
        Return method.Invoke(target, args)
    End Function

    ' Acts on the first open form of type T once it shows, as a user answering a modal dialog.
    Sub WhenShown(Of T As Form)(act As Action(Of T), Optional which As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (which Is Nothing OrElse which(f)))
                                   If shown IsNot Nothing Then
                                       timer.Stop()
                                       act(shown)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    Sub AnswerMessage(answer As DialogResult)
        WhenShown(Of Form)(Sub(box) box.DialogResult = answer, Function(f) f.GetType().Name = "MessageBoxForm")
    End Sub
End Module
