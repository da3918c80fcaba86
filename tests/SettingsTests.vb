''' <summary>
''' Checks that settings survive a close and restart through Setting.xml in the user folder, and
''' that the settings form's pages store their values in My.Settings and Extensions.xml in formats
''' that are read back. Each test first calls Prepare, which resets the settings, forms and folders,
''' and then drives the forms through My.Forms.
''' </summary>
Public Class SettingsTests
    <Fact>
    Sub SettingXmlWrittenAtClosingIsReadBackAtTheNextStart()
        Prepare()
        My.Settings.adbPath = ""
        DeviceClass.adbPath = ""
        My.Settings.killADB = False
        My.Settings.autoConnect = True
        My.Settings.deviceIP = "127.0.0.1:5555"
        My.Forms.StartForm.Show()
        ' When adbPath is empty, showing StartForm is expected to fill DeviceClass.adbPath with
        ' this folder.
        Assert.Equal("/:\ProgramData\ZENMEVEL\FastPush\ADB\", DeviceClass.adbPath)
        My.Forms.StartForm.Close()
        Dim saved As New XmlDocument
        saved.Load(UserFolder & "Setting.xml")
        ' The blanked autoConnect value must read back as False at the next start.
        saved.DocumentElement("autoConnect").InnerText = ""
        saved.Save(UserFolder & "Setting.xml")

        ' These values differ from the saved ones, so the asserts below pass only if StartForm
        ' loads Setting.xml over them.
        My.Settings.killADB = True
        My.Settings.autoConnect = True
        My.Settings.deviceIP = "other"
        My.Forms.StartForm.Show()
        Assert.False(My.Settings.killADB)
        Assert.False(My.Settings.autoConnect)
        Assert.Equal("127.0.0.1:5555", My.Settings.deviceIP)
        My.Forms.SettingForm.Close()

        ' A truncated file is expected to open SettingForm while deviceIP keeps the value loaded
        ' earlier.
        IO.File.WriteAllText(UserFolder & "Setting.xml", "<Settings><killADB>")
        My.Forms.StartForm.Show()
        Assert.True(My.Forms.SettingForm.Visible)
        Assert.Equal("127.0.0.1:5555", My.Settings.deviceIP)
        My.Forms.SettingForm.Close()
    End Sub

    <Fact>
    Sub SettingFormPagesStoreWhatIsSetInTheFormatsTheirReadersParse()
        Prepare()
        Device("SER1")
        Dim form As SettingForm = My.Forms.SettingForm
        form.Show()
        form.ComboBox1.SelectedIndex = 4
        Assert.True(form.DebugCMD.Visible)
        Assert.False(form.GeneralPanel.Visible)

        ' Changing a control writes straight to My.Settings, with no separate save step.
        form.killADBCheck.Checked = True
        form.autoConnectCheck.Checked = True
        form.deviceIPBox.Text = "127.0.0.1:5555"
        Assert.True(My.Settings.killADB And My.Settings.autoConnect)
        Assert.Equal("127.0.0.1:5555", My.Settings.deviceIP)

        ' deviceName is a "|"-joined list of serial\name pairs. The pair for a serial that is not
        ' listed must be kept, and "|", "/" and "\" are removed from a typed name, so "My|Pho/ne\"
        ' becomes "MyPhone".
        My.Settings.deviceName = "GONE\Old one"
        form.ComboBox1.SelectedIndex = 2
        Assert.Equal("SER1", form.DevicesGrid(0, 0).Value)
        form.DevicesGrid.CurrentCell = form.DevicesGrid(1, 0)
        form.DevicesGrid.BeginEdit(True)
        form.DevicesGrid.EditingControl.Text = "My|Pho/ne\"
        form.DevicesGrid.EndEdit()
        Assert.Equal("GONE\Old one|SER1\MyPhone", My.Settings.deviceName)

        ' Each extension becomes its own node with a leading dot added and its case kept, and the
        ' reopened form joins them with ", ".
        form.ExtensionsGrid.Rows.Add("sdcard/Music/", "mp3, .WAV")
        form.Close()
        Dim extensions As New XmlDocument
        extensions.Load(UserFolder & "Extensions.xml")
        Dim rule As XmlNode = extensions.DocumentElement.FirstChild
        Assert.Equal("sdcard/Music/", rule("Path").InnerText)
        Assert.Equal({".mp3", ".WAV"}, rule("Extensions").ChildNodes.Cast(Of XmlNode).Select(Function(n) n.InnerText))

        My.Forms.SettingForm.Show()
        Assert.Equal(".mp3, .WAV", My.Forms.SettingForm.ExtensionsGrid(1, 0).Value)
        My.Forms.SettingForm.Close()
    End Sub
End Class
