' Stand-in for cmd.exe and the Windows firewall where Windows is not to be had. It reads the lines
' sent to its standard input and carries out the "netsh firewall add|delete allowedprogram" ones,
' keeping the allowed programs, one "path|name" a line, in firewall.txt beside this program.
Imports System.IO
Imports System.Text.RegularExpressions

Module Module_Cmd
    Sub Main()
        Dim ListFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "firewall.txt")
        Dim Allowed As New List(Of String)
        If File.Exists(ListFile) Then Allowed.AddRange(File.ReadAllLines(ListFile))

        Dim Line As String = Console.In.ReadLine()
        While Line IsNot Nothing
            Dim Command As Match = Regex.Match(Line, "^\s*netsh\s+firewall\s+(add|delete)\s+allowedprogram\s+""([^""]*)""(?:\s+""([^""]*)"")?", RegexOptions.IgnoreCase)
            If Command.Success Then
                Dim ProgramPath As String = Command.Groups(2).Value
                Allowed.RemoveAll(Function(Entry) Entry.StartsWith(ProgramPath & "|"))
                If Command.Groups(1).Value.ToLower() = "add" Then Allowed.Add(ProgramPath & "|" & Command.Groups(3).Value)
                File.WriteAllLines(ListFile, Allowed)
                Console.WriteLine("Ok.")
            ElseIf Line.Trim() <> "" Then
                Console.Error.WriteLine("'" & Line.Trim() & "' is not recognized as a command.")
            End If
            Line = Console.In.ReadLine()
        End While
    End Sub
End Module
