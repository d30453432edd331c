' Stand-in for the ADODB and ADOX COM libraries, which Mono does not have: only the members FormDYP
' calls, doing the work on an SQLite file at the connection string's Data Source (Mono.Data.Sqlite).
Namespace ADODB
    Public Enum CursorTypeEnum
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Class Connection
        Friend Db As Mono.Data.Sqlite.SqliteConnection

        Public Sub Open(ByVal connectionString As String)
            Db = OpenFile(connectionString)
        End Sub

        Public Sub Execute(ByVal sql As String)
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, Db)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub

        ''' <summary>
        ''' Opens (and so creates) the SQLite file named by "Data Source=" in a Jet connection string.
        ''' </summary>
        Friend Shared Function OpenFile(ByVal connectionString As String) As Mono.Data.Sqlite.SqliteConnection
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(connectionString, "Data Source=([^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & m.Groups(1).Value.Replace("\", "/"))
            db.Open()
            Return db
        End Function
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly name As String

        Friend Sub New(ByVal owner As Recordset, ByVal fieldName As String)
            rs = owner
            name = fieldName
        End Sub

        Public Property Value As Object
            Get
                Return rs.Rows.Rows(rs.Position)(name)
            End Get
            Set(ByVal v As Object)
                ' Unlike ADO, setting a value never changes the current row. The value is only
                ' kept for the insert that Update runs, so AddNew must come first or NewValues is
                ' Nothing.
                rs.NewValues(name) = v
            End Set
        End Property
    End Class

    Public Class Recordset
        Friend Rows As DataTable
        Friend Position As Integer
        Friend NewValues As Dictionary(Of String, Object)
        Private conn As Connection
        Private table As String

        ''' <summary>
        ''' The cursor and lock types are ignored. Unlike ADO, the whole result is read into a
        ''' DataTable at once, and Update writes to the table named by the first word after "from".
        ''' </summary>
        Public Sub Open(ByVal sql As String, ByVal activeConnection As Connection, ByVal cursorType As CursorTypeEnum, ByVal lockType As LockTypeEnum)
            conn = activeConnection
            table = Text.RegularExpressions.Regex.Match(sql, "from\s+(\w+)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
            Rows = New DataTable
            Using da As New Mono.Data.Sqlite.SqliteDataAdapter(sql, conn.Db)
                da.Fill(Rows)
            End Using
            Position = 0
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Position >= Rows.Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                ' Unlike ADO, where BOF also turns true on moving before the first record, here it
                ' is true only when the query returned no rows.
                Return Rows.Rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property Fields(ByVal name As String) As Field
            Get
                Return New Field(Me, name)
            End Get
        End Property

        Public Sub MoveNext()
            Position += 1
        End Sub

        Public Sub AddNew()
            NewValues = New Dictionary(Of String, Object)
        End Sub

        Public Sub Update()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(conn.Db)
                Dim names As New List(Of String)(NewValues.Keys)
                cmd.CommandText = "insert into " & table & " (" & String.Join(",", names) & ") values (@" & String.Join(",@", names) & ")"
                For Each n As String In names
                    cmd.Parameters.AddWithValue("@" & n, NewValues(n))
                Next
                cmd.ExecuteNonQuery()
            End Using
            NewValues = Nothing
        End Sub

        Public Sub Close()
            Rows = Nothing
        End Sub
    End Class
End Namespace

Namespace ADOX
    Public Enum DataTypeEnum
        adInteger = 3
        adDate = 7
        adWChar = 130
    End Enum

    Public Enum KeyTypeEnum
        adKeyPrimary = 1
    End Enum

    Public Class [Property]
        Public Property Value As Object
    End Class

    Public Class Column
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property DefinedSize As Integer
        Public Property ParentCatalog As Catalog
        Private ReadOnly props As New Dictionary(Of String, [Property])

        Public ReadOnly Property Properties(ByVal name As String) As [Property]
            Get
                If Not props.ContainsKey(name) Then props(name) = New [Property]
                Return props(name)
            End Get
        End Property

        ''' <summary>
        ''' The column's SQLite definition; AutoIncrement is taken when the column is the primary key.
        ''' </summary>
        Friend Function Definition(ByVal primaryKey As String) As String
            If Name = primaryKey Then
                If props.ContainsKey("AutoIncrement") AndAlso props("AutoIncrement").Value = True Then
                    Return Name & " INTEGER PRIMARY KEY AUTOINCREMENT"
                End If
                Return Name & " INTEGER PRIMARY KEY"
            End If
            Select Case Type
                Case DataTypeEnum.adInteger
                    Return Name & " INTEGER"
                Case DataTypeEnum.adDate
                    Return Name & " DATETIME"
                Case Else
                    Return Name & " NVARCHAR(" & DefinedSize & ")"
            End Select
        End Function
    End Class

    Public Class Columns
        Friend ReadOnly Items As New List(Of Column)

        Public Sub Append(ByVal item As Column, ByVal type As DataTypeEnum)
            Items.Add(item)
        End Sub
    End Class

    Public Class Keys
        Friend PrimaryKey As String

        ''' <summary>
        ''' The key's name and type are ignored and only the column is kept, so a later call
        ''' replaces the primary key.
        ''' </summary>
        Public Sub Append(ByVal name As String, ByVal type As KeyTypeEnum, ByVal column As String)
            PrimaryKey = column
        End Sub
    End Class

    Public Class Table
        Public Property Name As String
        Public ReadOnly Property Columns As New Columns
        Public ReadOnly Property Keys As New Keys
    End Class

    Public Class Tables
        Private ReadOnly catalog As Catalog

        Friend Sub New(ByVal owner As Catalog)
            catalog = owner
        End Sub

        Public Sub Append(ByVal item As Table)
            Dim defs As New List(Of String)
            For Each c As Column In item.Columns.Items
                defs.Add(c.Definition(item.Keys.PrimaryKey))
            Next
            Using db As Mono.Data.Sqlite.SqliteConnection = ADODB.Connection.OpenFile(catalog.ConnectionString)
                Using cmd As New Mono.Data.Sqlite.SqliteCommand("create table " & item.Name & " (" & String.Join(",", defs) & ")", db)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

    Public Class Catalog
        Friend ConnectionString As String
        Public ReadOnly Property Tables As Tables

        Public Sub New()
            Tables = New Tables(Me)
        End Sub

        Public Sub Create(ByVal connectionString As String)
            Me.ConnectionString = connectionString
            ADODB.Connection.OpenFile(connectionString).Close()
        End Sub
    End Class
End Namespace
