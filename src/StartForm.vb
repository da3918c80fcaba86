' Starts the application hidden, restores settings from an XML file in the per-user folder, makes
' sure the bundled adb tools exist on the system drive, then acts on the first command-line
' argument. "Pull" runs device selection and opens the receive form, an argument containing "|"
' relaunches the executable with it, and any other argument or none opens the settings form. On
' closing, every setting is written back to the same XML file that the next load reads, so both
' handlers share one format: a Settings root with one element per setting holding its text.
Imports System.Threading
Imports System.Xml
Imports System.IO

Public Class StartForm
    ''' <summary>
    ''' Ends with a backslash, so file names are appended directly.
    ''' </summary>
    Public Shared userPath As String = Environ("UserProfile") & "\AppData\Local\ZENMEVEL\FastPush\"
    ''' <summary>
    ''' The serial of the device chosen for a pull; a serial containing ":" is treated as a network
    ''' connection.
    ''' </summary>
    Public deviceSerial As String

    Private Sub StartForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.Save()
        Dim doc As New XmlDocument
        ' The root name "Settings" is what the load handler checks before reading anything back.
        Dim settingNode As XmlNode = doc.AppendChild(doc.CreateElement("Settings"))
        For Each prop As System.Configuration.SettingsPropertyValue In My.Settings.PropertyValues
            ' A setting that cannot be written is skipped, and the rest are still saved.
            Try
                Dim node As XmlNode = settingNode.AppendChild(doc.CreateElement(prop.Name))
                node.InnerText = prop.PropertyValue
            Catch ex As Exception

            End Try
        Next
        ' The folder must exist before doc.Save can write into it; if creating it fails, the save
        ' fails inside its own Try.
        If Not My.Computer.FileSystem.DirectoryExists(userPath) Then
            Try
                My.Computer.FileSystem.CreateDirectory(userPath)
            Catch ex As Exception

            End Try
        End If
        Try
            My.Computer.FileSystem.DeleteFile(Environ("UserProfile") & "\AppData\Local\ZENMEVEL\FastPush\FastPush.exe")
        Catch ex As Exception

        End Try
        Try
            My.Computer.FileSystem.DeleteFile(Environ("UserProfile") & "\AppData\Local\ZENMEVEL\FastPush\Reg.xml")
        Catch ex As Exception

        End Try
        Try
            doc.Save(userPath & "Setting.xml")
        Catch ex As Exception

        End Try
        ' The adb server is stopped when the killADB setting is on, or when the transfer form's
        ' cancel button is tagged "Cancel".
        If My.Settings.killADB Or TransferForm.cancelBTN.Tag = "Cancel" Then
            DeviceClass.KillServer()
        End If
    End Sub

    Private Sub StartForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form stays hidden because it only dispatches to other forms.
        Visible = False
        TransferForm.fileCurrent = 0
        TransferForm.filesCount = 0
        DeviceClass.adbPath = My.Settings.adbPath
        Try
            My.Computer.FileSystem.DeleteFile(Environ("UserProfile") & "\AppData\Local\ZENMEVEL\FastPush\FastPush.exe")
        Catch ex As Exception
        End Try
        Try
            My.Computer.FileSystem.DeleteFile(Environ("UserProfile") & "\AppData\Local\ZENMEVEL\FastPush\Reg.xml")
        Catch ex As Exception

        End Try

        If My.Computer.FileSystem.FileExists(userPath & "Setting.xml") Then
            Dim xmlDoc As New XmlDocument
            ' A file that does not parse, as after a save cut short, is passed over and every
            ' setting keeps its current value.
            Try
                xmlDoc.Load(userPath & "Setting.xml")
            Catch ex As XmlException

            End Try
            If xmlDoc.DocumentElement IsNot Nothing AndAlso xmlDoc.DocumentElement.Name = "Settings" Then
                For Each prop As System.Configuration.SettingsPropertyValue In My.Settings.PropertyValues
                    Try
                        ' FirstChild is the Settings root as saved, since no XML declaration is
                        ' written, and the indexer picks the child element by name; a setting
                        ' absent from the file yields Nothing, reading its InnerText throws, and
                        ' the catch leaves that setting unchanged.
                        Dim propNode As XmlElement = xmlDoc.FirstChild(prop.Name)
                        If propNode.InnerText = "" Then
                            prop.PropertyValue = Nothing
                        Else
                            prop.PropertyValue = propNode.InnerText
                        End If
                        ' Empty text for a Boolean setting becomes False rather than Nothing, so
                        ' an empty killADB element loads as False.
                        If prop.PropertyValue = Nothing And prop.Property.PropertyType Is GetType(Boolean) Then
                            prop.PropertyValue = False
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If
        ' SetADB rewrites My.Settings.adbPath, so the next line copies the new value into
        ' DeviceClass.
        SetADB()
        DeviceClass.adbPath = My.Settings.adbPath
        If My.Application.CommandLineArgs.Count > 0 Then
            If My.Application.CommandLineArgs(0) = "Pull" Then
                StartPull()
                Tag = "Pull"
            ElseIf My.Application.CommandLineArgs(0).Contains("|") Then
                ' This instance opens no form after starting the new process.
                System.Diagnostics.Process.Start(Application.ExecutablePath, """" & My.Application.CommandLineArgs(0) & """")
            Else
                SettingForm.Show()
            End If
        Else
            SettingForm.Show()
        End If
    End Sub

    Private Sub SetADB()
        ' Mid keeps the first two characters of Windir, so "C:\Windows" gives "C:", and the tools
        ' go under ProgramData on the system drive.
        If Not My.Computer.FileSystem.DirectoryExists(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB") Then
            My.Computer.FileSystem.CreateDirectory(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB")
        End If
        ' Only missing files are written, so copies that already exist are left as they are.
        If Not My.Computer.FileSystem.FileExists(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\aapt.exe") Then
            My.Computer.FileSystem.WriteAllBytes(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\aapt.exe", My.Resources.aapt, False)
        End If
        If Not My.Computer.FileSystem.FileExists(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\adb.exe") Then
            My.Computer.FileSystem.WriteAllBytes(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\adb.exe", My.Resources.adb, False)
        End If
        If Not My.Computer.FileSystem.FileExists(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\AdbWinApi.dll") Then
            My.Computer.FileSystem.WriteAllBytes(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\AdbWinApi.dll", My.Resources.AdbWinApi, False)
        End If
        If Not My.Computer.FileSystem.FileExists(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\AdbWinUsbApi.dll") Then
            My.Computer.FileSystem.WriteAllBytes(Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\AdbWinUsbApi.dll", My.Resources.AdbWinUsbApi, False)
        End If
        ' Ends with a backslash so the tool names can be appended directly.
        My.Settings.adbPath = Mid(Environ("Windir"), 1, 2) & "\ProgramData\ZENMEVEL\FastPush\ADB\"
    End Sub

    Private Sub StartPull()
        Dim device As New List(Of DeviceClass.device)
        ' A network connect is attempted only when auto-connect is on and an IP address is stored.
        If My.Settings.autoConnect And Not My.Settings.deviceIP = "" Then
            DeviceClass.Connect(My.Settings.deviceIP)
        End If
        ' Pauses one second after any connect attempt before the device list is read.
        Thread.Sleep(1000)
        device = DeviceClass.ConnectionCheck()
        If Not device.Any Then
            MsgBox("Device not found")
            Me.Close()
            Exit Sub
        Else
            ' With exactly one device, its serial is used without asking.
            If device.Count > 1 Then
                Dim selectDev As New DeviceClass.device
                If Not deviceSerial = "" Then
                    selectDev.Serial = deviceSerial
                    If deviceSerial.Contains(":") Then
                        selectDev.ConnectType = "wifi"
                    Else
                        selectDev.ConnectType = "usb"
                    End If
                End If
                ' When the stored serial matches none of the listed devices (Contains compares
                ' with Equals), the user must pick one.
                If Not device.Contains(selectDev) Then
                    ' The dialog returns its choice through this form's Tag via senderForm, so
                    ' clearing it first means a dialog closed without a choice leaves "" and ends
                    ' the application.
                    Tag = ""
                    DeviceSelectForm.Close()
                    For Each devi In device
                        DeviceSelectForm.DGV1.Rows.Add()
                        DeviceSelectForm.DGV1(0, DeviceSelectForm.DGV1.Rows.Count - 1).ToolTipText = devi.Serial
                        DeviceSelectForm.DGV1(0, DeviceSelectForm.DGV1.Rows.Count - 1).Value = devi.Serial
                    Next
                    DeviceSelectForm.senderForm = Me
                    DeviceSelectForm.ShowDialog()
                    deviceSerial = Tag
                    If deviceSerial = "" Then
                        Close()
                        Exit Sub
                    End If
                End If
            Else
                deviceSerial = device(0).Serial
            End If
        End If
        ' The serial is set on the receive form before Show, so the form has it when it opens.
        ExploreReceiveForm.Close()
        ExploreReceiveForm.deviceSerial = deviceSerial
        ExploreReceiveForm.Show()
    End Sub
End Class
