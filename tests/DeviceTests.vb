''' <summary>
''' Runs DeviceClass, StartForm's pull start and the killADB setting against the stub adb's devices.
''' The tests check the Wi-Fi connect and disconnect round trip, the device choice shown before
''' browsing, the message when no device is attached, and that closing StartForm with killADB set
''' leaves no Wi-Fi device listed.
''' </summary>
Public Class DeviceTests
    <Fact>
    Sub WifiConnectListsTheDeviceUntilDisconnectAndRefusesCmdOperators()
        Prepare()
        Device("SER1")
        Device("127.0.0.1:5555")
        Device("127.0.0.1:5555&x")
        ' A folder for this address exists, so the refusal must come from the "&" in the address,
        ' a cmd operator, and not from a missing device.
        Assert.False(DeviceClass.Connect("127.0.0.1:5555&x"))
        Assert.False(DeviceClass.Connect("127.0.0.2:5555"))
        Assert.True(DeviceClass.Connect("127.0.0.1:5555"))
        Dim devices As List(Of DeviceClass.device) = DeviceClass.ConnectionCheck()
        ' The Wi-Fi device comes first because "1" sorts before "S". It is typed "wifi", and the
        ' plain serial is typed "usb".
        Assert.Equal({"127.0.0.1:5555 wifi", "SER1 usb"}, devices.Select(Function(d) d.Serial & " " & d.ConnectType))
        Assert.True(DeviceClass.Disconnect("127.0.0.1:5555"))
        ' A second disconnect fails because the address is no longer connected.
        Assert.False(DeviceClass.Disconnect("127.0.0.1:5555"))
        devices = DeviceClass.ConnectionCheck()
        Assert.Equal({"SER1"}, devices.Select(Function(d) d.Serial))
    End Sub

    <Fact>
    Sub PullConnectsFirstThenLetsTheUserChooseAmongNamedDevices()
        Prepare()
        Device("SER1", "app.apk", "sdcard/a.txt")
        Device("127.0.0.1:5555", "other.apk")
        My.Settings.autoConnect = True
        My.Settings.deviceIP = "127.0.0.1:5555"
        My.Settings.deviceName = "SER1\Phone"
        Dim shown As New List(Of String)
        WhenShown(Of DeviceSelectForm)(Sub(dialog)
                                           For Each row As DataGridViewRow In dialog.DGV1.Rows
                                               shown.Add(row.Cells(0).Value)
                                           Next
                                           dialog.DGV1.ClearSelection()
                                           ' Row 1 shows "Phone", the saved name of SER1, yet the
                                           ' browser must receive the serial itself.
                                           dialog.DGV1.Rows(1).Selected = True
                                           dialog.okBTN.PerformClick()
                                       End Sub)
        Run(My.Forms.StartForm, "StartPull")
        ' The Wi-Fi device appears because autoConnect has already connected deviceIP when the
        ' list is built.
        Assert.Equal({"127.0.0.1:5555", "Phone"}, shown)
        Assert.Equal("SER1", My.Forms.ExploreReceiveForm.deviceSerial)
        Assert.Equal({"sdcard"}, My.Forms.ExploreReceiveForm.FolderList.Items.Cast(Of String))
        Assert.Equal({"app.apk"}, My.Forms.ExploreReceiveForm.FileList.Items.Cast(Of String))
        My.Forms.ExploreReceiveForm.Close()
    End Sub

    <Fact>
    Sub PullWithoutADeviceSaysSoAndOpensNoBrowser()
        Prepare()
        AnswerMessage(DialogResult.OK)
        Run(My.Forms.StartForm, "StartPull")
        Assert.Empty(Application.OpenForms.OfType(Of ExploreReceiveForm))
    End Sub

    <Fact>
    Sub EndingTheProgramWithKillADBStopsTheServer()
        Prepare()
        Device("127.0.0.1:5555")
        DeviceClass.Connect("127.0.0.1:5555")
        My.Settings.killADB = True
        My.Forms.StartForm.Show()
        My.Forms.StartForm.Close()
        ' PumpUntil keeps polling until kill-server has cleared the Wi-Fi connection.
        PumpUntil(Function() CType(DeviceClass.ConnectionCheck(), List(Of DeviceClass.device)).Count = 0)
    End Sub
End Class
