' Stand-in for System.Data.OleDb under Mono, whose OleDb throws NotImplementedException (even from
' OleDbConnection's finalizer). It hands the SQL on to PostgreSQL through Npgsql; see
' stubs/sqlserver.sh for the server. Only the members FormDYP calls are here.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Common
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""
        Friend Inner As NpgsqlConnection

        Public Sub Open()
            If Inner IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim connection As New NpgsqlConnection(ToNpgsql(ConnectionString))
            connection.Open()
            Inner = connection
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Dispose()
            Inner = Nothing
        End Sub

        ''' <summary>
        ''' "data source=host,port;User ID=u;pwd=p;Initial Catalog=d" becomes Npgsql's Host, Port,
        ''' Username, Password and Database. The port defaults to SQL Server's 1433.
        ''' </summary>
        Friend Shared Function ToNpgsql(oleDb As String) As String
            Dim given As New DbConnectionStringBuilder()
            given.ConnectionString = oleDb
            Dim source() As String = Value(given, "data source").Split(","c)
            Dim pg As New NpgsqlConnectionStringBuilder()
            pg.Host = source(0).Trim()
            pg.Port = If(source.Length > 1, CInt(source(1).Trim()), 1433)
            pg.Username = Value(given, "user id")
            pg.Password = Value(given, "pwd")
            pg.Database = Value(given, "initial catalog")
            Return pg.ConnectionString
        End Function

        Private Shared Function Value(given As DbConnectionStringBuilder, key As String) As String
            Dim found As Object = Nothing
            Return If(given.TryGetValue(key, found), CStr(found), "")
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        ''' <summary>OleDb binds "?" by position, so the name is not used.</summary>
        Public Sub AddWithValue(parameterName As String, value As Object)
            ' Unlike OleDb's AddWithValue, which returns the new OleDbParameter, this returns
            ' nothing and stores a Nothing value as DBNull.
            Values.Add(If(value, DBNull.Value))
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly _sql As String
        Private ReadOnly _connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New(sql As String, connection As OleDbConnection)
            _sql = sql
            _connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Using command As NpgsqlCommand = ToNpgsql()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(ToNpgsql().ExecuteReader())
        End Function

        Friend Function ToNpgsql() As NpgsqlCommand
            If _connection.Inner Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
            Dim command As New NpgsqlCommand(Translate(_sql), _connection.Inner)
            For i As Integer = 0 To Parameters.Values.Count - 1
                command.Parameters.AddWithValue("p" & (i + 1), Parameters.Values(i))
            Next
            Return command
        End Function

        ''' <summary>
        ''' "select top N ..." becomes "select ... limit N", and each ? outside quotes becomes @p1,
        ''' @p2, ... in order. The rest of the SQL is left as it is.
        ''' </summary>
        Friend Shared Function Translate(sql As String) As String
            Dim top As Match = Regex.Match(sql, "^\s*select\s+top\s+(\d+)\s+(.*?)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If top.Success Then sql = "select " & top.Groups(2).Value & " limit " & top.Groups(1).Value
            Dim result As New StringBuilder()
            Dim quote As Char = ChrW(0)
            Dim n As Integer = 0
            For Each c As Char In sql
                If quote <> ChrW(0) Then
                    If c = quote Then quote = ChrW(0)
                    result.Append(c)
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                    result.Append(c)
                ElseIf c = "?"c Then
                    n += 1
                    result.Append("@p").Append(n)
                Else
                    result.Append(c)
                End If
            Next
            Return result.ToString()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly _command As OleDbCommand

        Public Sub New(sql As String, connection As OleDbConnection)
            _command = New OleDbCommand(sql, connection)
        End Sub

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Using command As NpgsqlCommand = _command.ToNpgsql(), adapter As New NpgsqlDataAdapter(command)
                Return adapter.Fill(dataSet, srcTable)
            End Using
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly _reader As NpgsqlDataReader

        Friend Sub New(reader As NpgsqlDataReader)
            _reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _reader.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return _reader.Read()
        End Function

        Public Function GetString(ordinal As Integer) As String
            Return _reader.GetString(ordinal)
        End Function

        Public Function GetInt32(ordinal As Integer) As Integer
            Return _reader.GetInt32(ordinal)
        End Function
    End Class

End Namespace
