' Runs adb commands through a hidden cmd.exe, writing them to its standard input and scanning its
' output line by line. Every command starts in adbPath, which must be set before any call. Each
' method starts a throwaway cmd first and then restarts the same Process object with the same
' settings for the real command. getDeviceSerial builds on ConnectionCheck and, when several
' devices are attached, opens a modal picker whose choice comes back through the calling form's
' Tag.
Imports System.Text.RegularExpressions
Imports System.IO

Public Class DeviceClass
    ''' <summary>
    ''' This becomes the working directory of every cmd started here, so cmd can find adb there
    ''' before searching PATH.
    ''' </summary>
    Public Shared adbPath As String
    ''' <summary>
    ''' ConnectType is derived from the serial: a colon means a host:port network device.
    ''' </summary>
    Structure device
        Dim Serial As String
        Dim ConnectType As String '//wifi or usb
    End Structure

    Public Shared Function ConnectionCheck()
        Dim DeviceList As New List(Of device)
        Dim p As New Process
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.FileName = Environ$("Windir") & "\System32\cmd.exe"
        p.StartInfo.WorkingDirectory = adbPath
        p.StartInfo.RedirectStandardInput = True
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        p.StartInfo.UseShellExecute = False
        p.Start()
        Dim sr As StreamReader = p.StandardOutput
        Dim sw As StreamWriter = p.StandardInput
        ' Closing its input ends this first cmd, which nothing uses.
        sw.Close()
        p.Close()

        ' This is a new process, so its streams must be fetched again.
        p.Start()
        sr = p.StandardOutput
        sw = p.StandardInput
        sw.WriteLine("adb devices")
        sw.WriteLine("exit")

        ' Reading stops when cmd exits or when the echoed exit command line is seen.
        While (Not sr.EndOfStream)
            Dim str As String = sr.ReadLine
            If (str.EndsWith("device")) Then
                str = str.Replace("device", "")
                Dim dv As device
                ' Trim removes the tab that separated the serial from its state.
                dv.Serial = str.Trim
                If (str.Contains(":")) Then
                    dv.ConnectType = "wifi"
                Else
                    dv.ConnectType = "usb"
                End If
                DeviceList.Add(dv)
            End If
            ' The echoed "exit" marks the end of adb's output.
            If (str.EndsWith("exit")) Then Exit While
        End While
        p.WaitForExit()
        Return DeviceList
    End Function
    Public Shared Function Connect(ByVal IP As String)
        If Not Regex.IsMatch(IP.Replace(" ", ""), "^[\w.:\-]+$") Then Return False
        Dim ResValue As Boolean = False
        Dim p As New Process
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.FileName = Environ$("Windir") & "\System32\cmd.exe"
        p.StartInfo.WorkingDirectory = adbPath
        p.StartInfo.RedirectStandardInput = True
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        p.StartInfo.UseShellExecute = False
        p.Start()
        Dim sr As StreamReader = p.StandardOutput
        Dim sw As StreamWriter = p.StandardInput
        ' Closing its input ends this first cmd, which nothing uses.
        sw.Close()
        p.Close()

        p.Start()
        sr = p.StandardOutput
        sw = p.StandardInput
        IP = IP.Replace(" ", "")
        sw.WriteLine("adb connect " & IP.Replace("-", "."))
        sw.WriteLine("exit")
        Dim str As String = Nothing
        While (Not sr.EndOfStream)
            str = sr.ReadLine
            ' adb reports success as "connected to ..." or "already connected to ..." and failure
            ' as "unable to connect ...". Reaching the echoed exit without either also counts as
            ' failure.
            If (str.StartsWith("already") Or str.StartsWith("connected")) Then
                ResValue = True
                Exit While
            End If

            If (str.StartsWith("unable") Or str.EndsWith("exit")) Then
                ResValue = False
                Exit While
            End If
        End While
        p.WaitForExit()
        Return ResValue
    End Function
    ''' <summary>
    ''' Uses the same validation and hyphen-to-dot rule as Connect. The result is True unless a "No
    ''' such device" line appears before the echoed exit.
    ''' </summary>
    Public Shared Function Disconnect(ByVal IP As String)
        If Not Regex.IsMatch(IP.Replace(" ", ""), "^[\w.:\-]+$") Then Return False
        Dim ResValue As Boolean = False
        Dim p As New Process
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.FileName = Environ$("Windir") & "\System32\cmd.exe"
        p.StartInfo.WorkingDirectory = adbPath
        p.StartInfo.RedirectStandardInput = True
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.StandardOutputEncoding = System.Text.Encoding.UTF8
        p.StartInfo.UseShellExecute = False
        p.Start()
        Dim sr As StreamReader = p.StandardOutput
        Dim sw As StreamWriter = p.StandardInput
        ' Closing its input ends this first cmd, which nothing uses.
        sw.Close()
        p.Close()

        p.Start()
        sr = p.StandardOutput
        sw = p.StandardInput
        IP = IP.Replace(" ", "")
        sw.WriteLine("adb disconnect " & IP.Replace("-", "."))
        sw.WriteLine("exit")
        Dim str As String = Nothing
        While (Not sr.EndOfStream)
            str = sr.ReadLine
            If (str.StartsWith("No such device ")) Then
                ResValue = False
                Exit While
            End If

            If (str.EndsWith("exit")) Then
                ResValue = True
                Exit While
            End If
        End While
        p.WaitForExit()
        Return ResValue
    End Function
    ''' <summary>
    ''' Returns "" when no device is found or the picker is left without a choice. With exactly one
    ''' device, that device's serial is returned even if it differs from deviceSerial.
    ''' </summary>
    Public Shared Function getDeviceSerial(ByVal deviceSerial As String, ByVal senderForm As Form)
        Dim deviceList As List(Of device) = ConnectionCheck()
        If (Not deviceList.Any()) Then MsgBox("Device not found") : Return ""
        If (deviceList.Count > 1) Then
            Dim deviceItem As New device
            ' ConnectType is derived by the same colon rule as ConnectionCheck, so a listed serial
            ' compares equal. An empty serial leaves the fields unset and never matches.
            If (deviceSerial <> "") Then
                deviceItem.Serial = deviceSerial
                If (deviceSerial.Contains(":")) Then
                    deviceItem.ConnectType = "wifi"
                Else
                    deviceItem.ConnectType = "usb"
                End If

            End If
            ' Contains compares the structures by value, using both Serial and ConnectType.
            If (Not deviceList.Contains(deviceItem)) Then
                ' Tag is cleared first so that a picker closed without a choice yields "".
                senderForm.Tag = ""
                My.Forms.DeviceSelectForm.Close()
                For Each a As device In deviceList
                    My.Forms.DeviceSelectForm.DGV1.Rows.Add()
                    ' The row just added is the last one, and it shows the serial in column 0 as
                    ' both value and tooltip.
                    My.Forms.DeviceSelectForm.DGV1(0, My.Forms.DeviceSelectForm.DGV1.Rows.Count - 1).ToolTipText = a.Serial
                    My.Forms.DeviceSelectForm.DGV1(0, My.Forms.DeviceSelectForm.DGV1.Rows.Count - 1).Value = a.Serial
                Next
                My.Forms.DeviceSelectForm.senderForm = senderForm
                My.Forms.DeviceSelectForm.ShowDialog()
                ' The choice is read back from the Tag cleared above.
                deviceSerial = senderForm.Tag
                If (deviceSerial = "") Then Return ""
            End If
        Else
            Dim deviceItem As device
            deviceItem = deviceList(0)
            deviceSerial = deviceItem.Serial
        End If
        Return deviceSerial
    End Function
    ''' <summary>
    ''' Starts adb kill-server without waiting for its result and ignores every error.
    ''' </summary>
    Public Shared Sub KillServer()
        Try
            Dim p As New Process
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.FileName = Environ$("Windir") & "\System32\cmd.exe"
            p.StartInfo.WorkingDirectory = adbPath
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.Start()
            Dim sw As StreamWriter = p.StandardInput
            Try
                sw.WriteLine("adb kill-server")
            Catch ex As Exception
            End Try
            p.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
