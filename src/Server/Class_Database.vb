' Wraps one database connection for callers that run statements one at a time. Connect opens it
' and binds one DBCommand, whose text Execute, ExecuteCount and ExecuteRead each replace.
' ExecuteRead keeps its rows in DBReader, from which ReadNext and Read take rows and columns until
' Close. No method throws: failures come back as False, 0 or "", so callers must check the
' results.
Imports System.Data.OleDb

''' <summary>
''' One OLE DB connection to the messenger database (ServerInfo.ConnectionString) with at most one
''' open reader. Close ends that reader so the connection can run the next statement; DBCommand is
''' the command on the open connection, which callers may fill with parameters themselves.
''' </summary>
Public Class Class_Database
    Public DBCommand As OleDbCommand

    Private DBConnection As OleDbConnection
    Private DBReader As OleDbDataReader

    Public Function Connect() As Boolean
        Try
            DBConnection = New OleDbConnection(ServerInfo.ConnectionString)
            DBConnection.Open()
            DBCommand = New OleDbCommand("", DBConnection)

            Return True
        Catch ex As Exception
            ' Disposes whatever was made before the failure, so after a failed Connect DBCommand
            ' is Nothing and every later Execute call returns False or 0.
            Disconnect()

            Return False
        End Try
    End Function

    Public Function Disconnect() As Boolean
        Try
            Close()
            If (DBCommand IsNot Nothing) Then DBCommand.Dispose()
            If (DBConnection IsNot Nothing) Then DBConnection.Dispose()
            DBCommand = Nothing
            DBConnection = Nothing

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function Close() As Boolean
        Try
            If (DBReader IsNot Nothing) Then DBReader.Close()
            DBReader = Nothing

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function Execute(ByVal Query As String) As Boolean
        Try
            ' Only the text is replaced, so any parameters a caller added to DBCommand stay on it
            ' for the following statements.
            DBCommand.CommandText = Query
            DBCommand.ExecuteNonQuery()

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function ExecuteCount(ByVal Query As String) As Integer
        Try
            DBCommand.CommandText = Query

            ' A NULL or non-numeric first value makes CInt throw, so an error and a true count of
            ' zero both give 0.
            Return CInt(DBCommand.ExecuteScalar())
        Catch ex As Exception

            Return 0
        End Try
    End Function

    Public Function ExecuteRead(ByVal Query As String) As Boolean
        Try
            DBCommand.CommandText = Query
            DBReader = DBCommand.ExecuteReader()

            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function ReadNext() As Boolean
        Try
            ' Before ExecuteRead or after Close, DBReader is Nothing and this gives False, so a
            ' read loop ends at once.
            Return DBReader.Read()
        Catch ex As Exception

            Return False
        End Try
    End Function

    Public Function Read(ByVal Index As Integer) As String
        Try
            ' Index counts columns from 0. A NULL field becomes "" through ToString, the same
            ' result a bad index gives through the catch.
            Return DBReader(Index).ToString()
        Catch ex As Exception

            Return ""
        End Try
    End Function
End Class
