' Stand-in for Windows' cmd.exe, which FastPush drives through its standard input. It reads
' command lines; each is echoed after a prompt made of the working folder in the stand-in drive's
' form ("/:\ProgramData\ZENMEVEL\FastPush\ADB>"), run, and followed by an empty line. "adb ..."
' runs adb.exe of the working folder; "exit" or the end of input ends it.
Module Cmd
    Sub Main()
        Dim prompt As String = "/" & Environment.CurrentDirectory.Substring(1).Replace("/", "\") & ">"
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Echo(prompt & line)
            Dim args As List(Of String) = SplitArguments(line)
            If args.Count > 0 AndAlso args(0).ToLower() = "exit" Then Exit While
            If args.Count > 0 AndAlso args(0).ToLower() = "adb" Then
                Dim adb As New Process
                adb.StartInfo.FileName = Path.Combine(Environment.CurrentDirectory, "adb.exe")
                adb.StartInfo.Arguments = String.Join(" ", args.Skip(1).Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
                adb.StartInfo.UseShellExecute = False
                adb.Start()
                adb.WaitForExit()
            ElseIf args.Count > 0 Then
                Echo("'" & args(0) & "' is not recognized as an internal or external command.")
            End If
            Echo("")
            line = Console.ReadLine()
        End While
    End Sub

    ' A caller that has already closed its end of the output still gets its commands run.
    Sub Echo(text As String)
        Try
            Console.WriteLine(text)
        Catch ex As IOException
        End Try
    End Sub

    ' cmd's own pass drops each caret outside double quotes and keeps the character after it (an
    ' escaped quote opens no quoted part); then the line splits by the Windows rules: double quotes
    ' group, and backslashes only escape a quote that follows them.
    Function SplitArguments(line As String) As List(Of String)
        Dim unescaped As New Text.StringBuilder
        Dim inQuotes As Boolean = False
        Dim i As Integer = 0
        While i < line.Length
            If line(i) = "^"c AndAlso Not inQuotes AndAlso i + 1 < line.Length Then
                i += 1
            ElseIf line(i) = """"c Then
                inQuotes = Not inQuotes
            End If
            unescaped.Append(line(i))
            i += 1
        End While

        Dim args As New List(Of String)
        Dim current As New Text.StringBuilder
        Dim started As Boolean = False
        Dim quoted As Boolean = False
        Dim slashes As Integer = 0
        For Each c As Char In unescaped.ToString()
            If c = "\"c Then
                slashes += 1
                started = True
                Continue For
            End If
            If c = """"c Then
                current.Append("\"c, slashes \ 2)
                If slashes Mod 2 = 1 Then current.Append(c) Else quoted = Not quoted
                started = True
            ElseIf (c = " "c Or c = ControlChars.Tab) AndAlso Not quoted Then
                current.Append("\"c, slashes)
                If started Then args.Add(current.ToString())
                current.Clear()
                started = False
            Else
                current.Append("\"c, slashes)
                current.Append(c)
                started = True
            End If
            slashes = 0
        Next
        current.Append("\"c, slashes)
        If started Then args.Add(current.ToString())
        Return args
    End Function
End Module
