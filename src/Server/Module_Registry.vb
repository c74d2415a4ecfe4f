' Reads, writes and deletes values under HKEY_LOCAL_MACHINE, with each call swallowing exceptions
' so callers get either a fallback value or a success flag.
Imports Microsoft.Win32

Module Module_Registry
    ''' <summary>
    ''' If the value is absent, the default is written to the registry and then returned, so the
    ''' first read creates the setting; on any exception the default is returned without being
    ''' stored.
    ''' </summary>
    Public Function ReadRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal DefaultValue As Object) As Object
        Try
            Dim KeyValue As Object = Registry.GetValue(Registry.LocalMachine.Name & "\" & KeyString, KeyName, Nothing)

            If (KeyValue Is Nothing) Then
                Registry.SetValue(Registry.LocalMachine.Name & "\" & KeyString, KeyName, DefaultValue)

                KeyValue = DefaultValue
            End If

            Registry.LocalMachine.Close()

            Return KeyValue
        Catch ex As Exception

            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Returns False instead of throwing when the write fails.
    ''' </summary>
    Public Function WriteRegKey(ByVal KeyString As String, ByVal KeyName As String, ByVal KeyValue As Object) As Boolean
        Try
            Registry.SetValue(Registry.LocalMachine.Name & "\" & KeyString, KeyName, KeyValue)
            Registry.LocalMachine.Close()

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function DeleteRegKey(ByVal KeyString As String) As Boolean
        Try
            ' Removes the whole subtree under KeyString, including all of its nested keys, and
            ' returns False on failure, including when the key does not exist.
            Registry.LocalMachine.DeleteSubKeyTree(KeyString)
            Registry.LocalMachine.Close()

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function
End Module
