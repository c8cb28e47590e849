' Stand-in for System.Data.OleDb and the Jet OLE DB provider, which Mono does not implement and
' this machine does not have. Only what FormImportRules calls, handed on to SQLite through
' Mono.Data.Sqlite: the connection string's Data Source is the SQLite database file.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection

        Friend ReadOnly Connection As SqliteConnection

        Public Sub New(ByVal ConnectionString As String)
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            ' Jet opens an existing database file only.
            Connection = New SqliteConnection("Data Source=" & builder("Data Source").ToString & ";FailIfMissing=True")
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

    End Class

    Public Class OleDbCommand

        Private ReadOnly Command As SqliteCommand
        Private ReadOnly ParameterList As OleDbParameterCollection

        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            ' Jet's @@identity is the ID that the last insert on this connection gave.
            CommandText = Regex.Replace(CommandText, "@@identity", "last_insert_rowid()", RegexOptions.IgnoreCase)
            Command = New SqliteCommand(CommandText, Connection.Connection)
            ParameterList = New OleDbParameterCollection(Command)
        End Sub

        Public ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return ParameterList
            End Get
        End Property

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Sub Dispose()
            Command.Dispose()
        End Sub

    End Class

    Public Class OleDbParameterCollection

        Private ReadOnly Command As SqliteCommand

        Friend Sub New(ByVal Command As SqliteCommand)
            Me.Command = Command
        End Sub

        ''' <summary>
        ''' As in OLE DB, values bind to the "?" markers by position; the name is not used.
        ''' </summary>
        Public Sub AddWithValue(ByVal ParameterName As String, ByVal Value As Object)
            Dim parameter As New SqliteParameter()
            parameter.Value = Value
            Command.Parameters.Add(parameter)
        End Sub

    End Class

    Public Class OleDbDataReader

        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal Reader As SqliteDataReader)
            Me.Reader = Reader
        End Sub

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Close()
            Reader.Close()
        End Sub

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Return Reader(Name)
            End Get
        End Property

        Public Function GetValue(ByVal Ordinal As Integer) As Object
            Return Reader.GetValue(Ordinal)
        End Function

        Public Function GetOrdinal(ByVal Name As String) As Integer
            Return Reader.GetOrdinal(Name)
        End Function

        Public Function IsDBNull(ByVal Ordinal As Integer) As Boolean
            Return Reader.IsDBNull(Ordinal)
        End Function

    End Class

End Namespace
