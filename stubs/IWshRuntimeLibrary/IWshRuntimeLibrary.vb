' Stand-in for the Windows Script Host shortcut library (IWshRuntimeLibrary) where Windows is not to be had.
' A shortcut is saved as an executable launcher script at the shortcut's path: it runs the target
' with Mono, with the arguments, and with the MONO_IOMAP and MONO_PATH that the saving program had.
Imports System.IO
Imports Mono.Unix.Native

Namespace IWshRuntimeLibrary

    Public Class WshShellClass
        Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Private ReadOnly PathLink As String

        Public Property TargetPath As String
        Public Property IconLocation As String
        Public Property Arguments As String

        Friend Sub New(ByVal PathLink As String)
            ' Windows paths: a backslash separates folders.
            Me.PathLink = PathLink.Replace("\"c, "/"c)
        End Sub

        Public Sub Save()
            Directory.CreateDirectory(Path.GetDirectoryName(PathLink))
            File.WriteAllText(PathLink, "#!/bin/sh" & vbLf &
                              "# Shortcut to " & TargetPath & vbLf &
                              "export MONO_IOMAP=all MONO_PATH=""" & Environment.GetEnvironmentVariable("MONO_PATH") & """" & vbLf &
                              "exec mono """ & TargetPath.Replace("\"c, "/"c) & """ " & Arguments & " ""$@""" & vbLf)
            Syscall.chmod(PathLink, FilePermissions.ACCESSPERMS And Not FilePermissions.S_IWGRP And Not FilePermissions.S_IWOTH)
        End Sub
    End Class

End Namespace
