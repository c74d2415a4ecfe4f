''' <summary>
''' The server's settings, shared by the server and the manager: Initialize reads them from the
''' registry key that "-install" writes, with the same defaults. The manager password is kept
''' encrypted there by EncryptData and held here decrypted.
''' </summary>
Module Module_Setting
    Public Const ServerKey As String = "Software\Soltato\Core Messenger Server"

    Public Structure ServerInfoType
        Public ServicePort As Integer
        Public ExtendPort As Integer
        Public FileStorageFolder As String
        Public ConnectionString As String
        Public MessengerVersion As String
        Public MessengerURL As String
        Public ManagerID As String
        Public ManagerPassword As String
    End Structure

    Public ServerInfo As ServerInfoType

    Private SettingCrypt As New Class_Crypt("Core Messenger Server Setting")

    Public Sub Initialize()
        ServerInfo.ServicePort = CInt(ReadRegKey(ServerKey, "ServicePort", 38000))
        ServerInfo.ExtendPort = CInt(ReadRegKey(ServerKey, "ExtendPort", 38001))
        ServerInfo.FileStorageFolder = ReadRegKey(ServerKey, "FileStorage", My.Application.Info.DirectoryPath & ".\Core Messenger Server Storage")
        ServerInfo.ConnectionString = ReadRegKey(ServerKey, "ConnectionString", "server=;database=;uid=;pwd=")
        ServerInfo.MessengerVersion = ReadRegKey(ServerKey, "MessengerVersion", "")
        ServerInfo.MessengerURL = ReadRegKey(ServerKey, "MessengerURL", "")
        ServerInfo.ManagerID = ReadRegKey(ServerKey, "ManagerID", "")
        ServerInfo.ManagerPassword = DecryptData(ReadRegKey(ServerKey, "ManagerPassword", ""))
    End Sub

    Public Function EncryptData(ByVal Data As String) As String
        Return SettingCrypt.EncryptData(Data)
    End Function

    Public Function DecryptData(ByVal Data As String) As String
        Return SettingCrypt.DecryptData(Data)
    End Function
End Module
