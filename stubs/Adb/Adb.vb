' Stand-in for adb and the Android devices it reaches. The devices are the folders under one root
' (FASTPUSH_DEVICES, default "devices" in the working folder), each named by its serial, its
' content being the device's file system from "/". A folder named host:port is a Wi-Fi device,
' listed only while connected (the connections are kept in the root's file adb-connected.txt,
' gone at kill-server). An empty file "<serial>.old" beside a folder marks an old device, whose
' ls knows -F but not -p. Push and pull copy FASTPUSH_RATE bytes a second (no limit when unset).
Module Adb
    ReadOnly root As String = If(Environment.GetEnvironmentVariable("FASTPUSH_DEVICES"), "devices")
    ReadOnly connectedFile As String = Path.Combine(root, "adb-connected.txt")

    Function Main(args() As String) As Integer
        Dim connected As New List(Of String)
        If File.Exists(connectedFile) Then connected.AddRange(File.ReadAllLines(connectedFile))
        Dim devices As List(Of String) = Directory.GetDirectories(root).Select(Function(d) Path.GetFileName(d)).
            Where(Function(d) Not d.Contains(":") Or connected.Contains(d)).OrderBy(Function(d) d).ToList()
        Select Case args(0)
            Case "devices"
                Console.WriteLine("List of devices attached")
                For Each serial As String In devices
                    Console.WriteLine(serial & vbTab & "device")
                Next
                Console.WriteLine()
            Case "connect", "disconnect"
                Dim address As String = If(args(1).Contains(":"), args(1), args(1) & ":5555")
                If args(0) = "disconnect" Then
                    ' Real adb disconnect with no address drops every connection. Here args(1) is
                    ' required, and a call without it throws.
                    If Not connected.Remove(address) Then Console.WriteLine("No such device " & address) : Return 1
                    Console.WriteLine("disconnected " & address)
                ElseIf connected.Contains(address) Then
                    Console.WriteLine("already connected to " & address)
                ElseIf Directory.Exists(Path.Combine(root, address)) Then
                    connected.Add(address)
                    Console.WriteLine("connected to " & address)
                Else
                    Console.WriteLine("unable to connect to " & address & ": Connection refused")
                    Return 1
                End If
                File.WriteAllLines(connectedFile, connected)
            Case "kill-server"
                File.Delete(connectedFile)
            Case "-s"
                If Not devices.Contains(args(1)) Then Console.WriteLine("error: device '" & args(1) & "' not found") : Return 1
                Dim device As String = Path.Combine(root, args(1))
                Select Case args(2)
                    Case "shell"
                        Return Shell(device, File.Exists(device & ".old"), Words(String.Join(" ", args.Skip(3))))
                    Case "push"
                        Return Copy(args(3), OnDevice(device, args(4)))
                    Case "pull"
                        Return Copy(OnDevice(device, args(3)), args(4))
                End Select
        End Select
        Return 0
    End Function

    Function OnDevice(device As String, devicePath As String) As String
        Return Path.Combine(device, devicePath.TrimStart("/"c))
    End Function

    ' Splits a shell command line as sh does: single quotes keep everything, double quotes group,
    ' and a backslash outside single quotes keeps the next character.
    Function Words(line As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New Text.StringBuilder
        Dim started As Boolean = False
        Dim quote As Char = Nothing
        Dim i As Integer = 0
        While i < line.Length
            Dim c As Char = line(i)
            If quote = "'"c Then
                If c = "'"c Then quote = Nothing Else current.Append(c)
            ElseIf c = "\"c AndAlso i + 1 < line.Length Then
                i += 1
                current.Append(line(i))
            ElseIf quote = """"c Then
                If c = """"c Then quote = Nothing Else current.Append(c)
            ElseIf c = "'"c Or c = """"c Then
                quote = c
                started = True
            ElseIf c = " "c Then
                If started Then result.Add(current.ToString())
                current.Clear()
                started = False
                i += 1
                Continue While
            Else
                current.Append(c)
            End If
            started = True
            i += 1
        End While
        If started Then result.Add(current.ToString())
        Return result
    End Function

    Function Shell(device As String, old As Boolean, command As List(Of String)) As Integer
        Dim flags As String = String.Concat(command.Skip(1).Where(Function(w) w.StartsWith("-")).Select(Function(w) w.Substring(1)))
        Dim paths As List(Of String) = command.Skip(1).Where(Function(w) Not w.StartsWith("-")).ToList()
        Select Case command(0)
            Case "ls"
                If old And flags.Contains("p") Then Console.WriteLine("ls: Unknown option 'p'. Aborting.") : Return 1
                Dim target As String = If(paths.Any(), paths(0), "/")
                If Not File.Exists(OnDevice(device, target)) And Not Directory.Exists(OnDevice(device, target)) Then
                    Console.WriteLine("ls: " & target & ": No such file or directory")
                    Return 1
                End If
                List(device, target, flags)
            Case "mkdir"
                If Directory.Exists(OnDevice(device, paths(0))) Or File.Exists(OnDevice(device, paths(0))) Then
                    Console.WriteLine("mkdir: '" & paths(0) & "': File exists") : Return 1
                End If
                If Not Directory.Exists(Path.GetDirectoryName(OnDevice(device, paths(0)).TrimEnd("/"c))) Then
                    Console.WriteLine("mkdir: '" & paths(0) & "': No such file or directory") : Return 1
                End If
                Directory.CreateDirectory(OnDevice(device, paths(0)))
            Case "rm"
                For Each target As String In paths.Select(Function(p) OnDevice(device, p))
                    If Directory.Exists(target) Then
                        ' A folder is removed along with its contents even without -r. Real rm
                        ' refuses to remove a directory unless it is given -r.
                        Directory.Delete(target, True)
                    ElseIf File.Exists(target) Then
                        File.Delete(target)
                    Else
                        Console.WriteLine("rm: " & target & ": No such file or directory") : Return 1
                    End If
                Next
            Case Else
                ' Only ls, mkdir and rm are known. A device shell has many more commands, and all
                ' of them get exit code 127 here.
                Console.WriteLine("/system/bin/sh: " & command(0) & ": not found") : Return 127
        End Select
        Return 0
    End Function

    ' ls prints a named file by itself; a folder's entries, sorted; with R, each subfolder after
    ' a "path:" header. Entries: "name/" for a folder with p, "d name" / "- name" with F, and
    ' with l the long form of old devices, where only files carry a size.
    Sub List(device As String, target As String, flags As String)
        Dim full As String = OnDevice(device, target)
        If File.Exists(full) Then
            Console.WriteLine(Entry(full, If(flags.Contains("l") Or flags.Contains("F"), Path.GetFileName(full), target), flags))
            Return
        End If
        If flags.Contains("R") Then Console.WriteLine(target & ":")
        Dim entries As IEnumerable(Of String) = Directory.GetFileSystemEntries(full).OrderBy(Function(e) Path.GetFileName(e), StringComparer.Ordinal)
        For Each e As String In entries
            Console.WriteLine(Entry(e, Path.GetFileName(e), flags))
        Next
        If flags.Contains("R") Then
            For Each subfolder As String In entries.Where(Function(e) Directory.Exists(e))
                Console.WriteLine()
                List(device, target & "/" & Path.GetFileName(subfolder), flags)
            Next
        End If
    End Sub

    Function Entry(full As String, name As String, flags As String) As String
        Dim isFolder As Boolean = Directory.Exists(full)
        If flags.Contains("l") Then
            Dim time As String = File.GetLastWriteTime(full).ToString("yyyy-MM-dd HH:mm")
            If isFolder Then Return "drwxrwx--- root     sdcard_rw          " & time & " " & name
            Return "-rw-rw---- root     sdcard_rw " & New FileInfo(full).Length.ToString().PadLeft(8) & " " & time & " " & name
        ElseIf flags.Contains("F") Then
            Return If(isFolder, "d ", "- ") & name
        End If
        Return name & If(isFolder And flags.Contains("p"), "/", "")
    End Function

    Function Copy(source As String, destination As String) As Integer
        If Not File.Exists(source) Then Console.WriteLine("adb: error: '" & source & "' does not exist") : Return 1
        If Directory.Exists(destination) Or destination.EndsWith("/") Then destination = Path.Combine(destination, Path.GetFileName(source))
        Dim rate As Integer = Val(Environment.GetEnvironmentVariable("FASTPUSH_RATE"))
        Dim buffer(If(rate > 0, Math.Max(1, rate \ 10), 1 << 20) - 1) As Byte
        Using input As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
              output As New FileStream(destination, FileMode.Create, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete)
            Dim count As Integer = input.Read(buffer, 0, buffer.Length)
            While count > 0
                output.Write(buffer, 0, count)
                output.Flush()
                If rate > 0 Then Threading.Thread.Sleep(100)
                count = input.Read(buffer, 0, buffer.Length)
            End While
        End Using
        ' A pull also prints "pushed". Real adb reports a pull as "pulled".
        Console.WriteLine(source & ": 1 file pushed.")
        Return 0
    End Function
End Module
