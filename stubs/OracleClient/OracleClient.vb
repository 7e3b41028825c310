' Stand-in for System.Data.OracleClient, the Oracle client of the .NET Framework. No Oracle
' server can be had here, so every call is handed on to PostgreSQL through Npgsql: the
' connection string is Npgsql's, and ":name" parameters in the SQL are read by Npgsql as they are.
' Only the members the program and its library call are here.
Imports System.Data.Common
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable

        Friend ReadOnly Inner As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return Inner.ConnectionString
            End Get
            Set(value As String)
                Inner.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Friend ReadOnly Inner As New NpgsqlCommand
        Private mConnection As OracleConnection

        Public Sub New()
            Parameters = New OracleParameterCollection(Inner)
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OracleConnection)
            Me.New()
            CommandText = sql
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Property Connection As OracleConnection
            Get
                Return mConnection
            End Get
            Set(value As OracleConnection)
                mConnection = value
                Inner.Connection = If(value Is Nothing, Nothing, value.Inner)
            End Set
        End Property

        Public ReadOnly Property Parameters As OracleParameterCollection

        ''' <summary>
        ''' The real OracleCommand.ExecuteReader returns an OracleDataReader, but this stub returns
        ''' Npgsql's reader typed as DbDataReader.
        ''' </summary>
        Public Function ExecuteReader() As DbDataReader
            Return Inner.ExecuteReader()
        End Function

        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Private ReadOnly mCommand As NpgsqlCommand

        Friend Sub New(ByVal command As NpgsqlCommand)
            mCommand = command
        End Sub

        ''' <summary>Adds a named value; the name is written without its leading colon.</summary>
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            ' This stub returns nothing, while OracleParameterCollection.AddWithValue in
            ' System.Data.OracleClient returns the OracleParameter it adds.
            mCommand.Parameters.AddWithValue(name.TrimStart(":"c), If(value, DBNull.Value))
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly mCommand As OracleCommand

        Public Sub New(ByVal selectCommand As OracleCommand)
            mCommand = selectCommand
        End Sub

        Public Function Fill(ByVal table As DataTable) As Integer
            Using adapter As New NpgsqlDataAdapter(mCommand.Inner)
                Return adapter.Fill(table)
            End Using
        End Function

        ''' <summary>
        ''' The body is empty in this stub, whereas the real OracleDataAdapter is a Component and
        ''' runs its base class's Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
