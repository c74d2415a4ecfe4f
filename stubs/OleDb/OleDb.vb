' Stand-in for the OLE DB provider (System.Data.OleDb) where Windows' OLE DB is not to be had.
' Only the members the server calls; each call is handed on to MySqlConnector, so MariaDB does the work.
Imports MySqlConnector

Namespace System.Data.OleDb

    Public Enum OleDbType
        [Integer] = 3
        [Char] = 129
        VarChar = 200
    End Enum

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As MySqlConnection

        ' A "Provider=" part names the OLE DB provider; MariaDB takes the rest as it is.
        Public Sub New(ByVal ConnectionString As String)
            Dim Parts As New List(Of String)
            For Each Part As String In Split(ConnectionString, ";")
                If Not Trim(Part).StartsWith("provider=", StringComparison.OrdinalIgnoreCase) Then Parts.Add(Part)
            Next
            Connection = New MySqlConnection(Join(Parts.ToArray(), ";"))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly Command As MySqlCommand
        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Command = New MySqlCommand(CommandText, Connection.Connection)
            Parameters = New OleDbParameterCollection(Command.Parameters)
        End Sub

        Public Property CommandText As String
            Get
                Return Command.CommandText
            End Get
            Set(ByVal value As String)
                Command.CommandText = value
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Command.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly Items As MySqlParameterCollection
        Private ReadOnly Wrappers As New Dictionary(Of String, OleDbParameter)

        Friend Sub New(ByVal Items As MySqlParameterCollection)
            Me.Items = Items
        End Sub

        ''' <summary>
        ''' Size is ignored here, whereas System.Data.OleDb's Add sets it on the parameter. Every
        ''' type but Integer is sent as VarChar.
        ''' </summary>
        Public Function Add(ByVal Name As String, ByVal DataType As OleDbType, ByVal Size As Integer) As OleDbParameter
            Dim Parameter As New OleDbParameter(Items.Add(Name, If(DataType = OleDbType.Integer, MySqlDbType.Int32, MySqlDbType.VarChar)), DataType)
            Wrappers(Name) = Parameter
            Return Parameter
        End Function

        Default Public ReadOnly Property Item(ByVal Name As String) As OleDbParameter
            Get
                ' An unknown name throws KeyNotFoundException here, whereas
                ' OleDbParameterCollection throws IndexOutOfRangeException.
                Return Wrappers(Name)
            End Get
        End Property

        Public Sub Clear()
            Items.Clear()
            Wrappers.Clear()
        End Sub
    End Class

    Public Class OleDbParameter
        Private ReadOnly Parameter As MySqlParameter
        Private ReadOnly DataType As OleDbType

        Friend Sub New(ByVal Parameter As MySqlParameter, ByVal DataType As OleDbType)
            Me.Parameter = Parameter
            Me.DataType = DataType
        End Sub

        ' The value is converted to the parameter's type, as OLE DB does: an Integer given "5" sends 5.
        Public WriteOnly Property Value As Object
            Set(ByVal value As Object)
                If DataType = OleDbType.Integer Then
                    Parameter.Value = Convert.ToInt32(value)
                Else
                    Parameter.Value = Convert.ToString(value)
                End If
            End Set
        End Property
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Reader As MySqlDataReader

        Friend Sub New(ByVal Reader As MySqlDataReader)
            Me.Reader = Reader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return Reader.GetValue(Index)
            End Get
        End Property

        Public Sub Close()
            Reader.Close()
        End Sub
    End Class

End Namespace
