' Sets Isinstall from the first command-line argument: "-uninstall" means removal and any other
' value means install. With no arguments the empty Catch leaves Isinstall unset.
Namespace My
Partial Friend Class MyApplication
    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
        Try
            Dim Arg_Temp As String = Trim$(e.CommandLine(0))  '인수값을 가져오면

            If Arg_Temp = "-uninstall" Then
                '제거 인수
                Isinstall = False
            Else
                Isinstall = True
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
