' Stand-in for SQL Server (System.Data.SqlClient), which cannot be had on this machine.
' Compiled into the programs as linked source (see SqlClient.targets), it wins over System.Data's
' types of the same names. It holds only the members the programs call, and hands their SQL on
' unchanged to SQLite through Mono.Data.Sqlite: "database=X" in the connection string is the file
' X.db in the folder named by the environment variable SQLCLIENT_STORE_DIR (default: the folder
' SqlClient under the user's application data); server, instance and login are accepted as given.
' A store that does not exist yet is made from the schema file X.sql beside the exe. Values come
' back typed as SQL Server gives them (Integer, Decimal, Double, Boolean, DateTime, String, DBNull),
' and the T-SQL the programs use that SQLite lacks (IDENT_CURRENT, SCOPE_IDENTITY, LEN) is registered as
' functions.
Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public Class SqlException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class SqlConnection
        Implements IDisposable
        Public Property ConnectionString As String
        Friend Store As SqliteConnection
        ' The connection whose statement is running, for IDENT_CURRENT and SCOPE_IDENTITY.
        <ThreadStatic> Friend Shared Running As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(IdentCurrentFunction))
            SqliteFunction.RegisterFunction(GetType(ScopeIdentityFunction))
            SqliteFunction.RegisterFunction(GetType(LenFunction))
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Friend ReadOnly Property Database As String
            Get
                For Each szPart As String In (ConnectionString & "").Split(";"c)
                    Dim i As Integer = szPart.IndexOf("="c)
                    If i > 0 AndAlso String.Compare(szPart.Substring(0, i).Trim(), "database", True) = 0 Then
                        Return szPart.Substring(i + 1).Trim()
                    End If
                Next
                Return ""
            End Get
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Store Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            Dim szDir As String = Environment.GetEnvironmentVariable("SQLCLIENT_STORE_DIR")
            If String.IsNullOrEmpty(szDir) Then
                szDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SqlClient")
            End If
            Dim szDb As String = Path.Combine(szDir, Database & ".db")
            Try
                If Not File.Exists(szDb) Then CreateStore(szDb)
                ' Write-ahead logging lets one connection write while another still reads, as the
                ' programs do (SQL Server's row locks allow it).
                Store = New SqliteConnection("Data Source=" & szDb & ";Default Timeout=30;Journal Mode=WAL")
                Store.Open()
            Catch ex As SqlException
                Throw
            Catch ex As Exception
                Store = Nothing
                Throw New SqlException("Cannot open database """ & Database & """: " & ex.Message, ex)
            End Try
        End Sub

        ' Runs the schema X.sql shipped beside the exe into a new file, then puts it in place.
        Private Sub CreateStore(ByVal szDb As String)
            Dim szSchema As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Database & ".sql")
            If Database = "" OrElse Not File.Exists(szSchema) Then
                Throw New SqlException("Cannot open database """ & Database & """ requested by the login. The login failed.", Nothing)
            End If
            Directory.CreateDirectory(Path.GetDirectoryName(szDb))
            Dim szNew As String = szDb & "." & Guid.NewGuid().ToString("N")
            Using cn As New SqliteConnection("Data Source=" & szNew)
                cn.Open()
                Using cm As SqliteCommand = cn.CreateCommand()
                    cm.CommandText = File.ReadAllText(szSchema)
                    cm.ExecuteNonQuery()
                End Using
            End Using
            Try
                File.Move(szNew, szDb)
            Catch ex As IOException When File.Exists(szDb)
                File.Delete(szNew)      ' another process made it first
            End Try
        End Sub

        Public Sub Close()
            If Store IsNot Nothing Then Store.Close()
            Store = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class SqlParameter
        Public Property ParameterName As String
        Public Property SqlDbType As SqlDbType
        Public Property Size As Integer
        Public Property Value As Object
    End Class

    Public Class SqlParameterCollection
        Inherits Collections.ObjectModel.Collection(Of SqlParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Dim p As New SqlParameter With {.ParameterName = parameterName, .Value = value}
            Add(p)
            Return p
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal sqlDbType As SqlDbType) As SqlParameter
            Return Add(parameterName, sqlDbType, 0)
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal sqlDbType As SqlDbType, ByVal size As Integer) As SqlParameter
            Dim p As New SqlParameter With {.ParameterName = parameterName, .SqlDbType = sqlDbType, .Size = size}
            Add(p)
            Return p
        End Function
    End Class

    Public Class SqlCommand
        Public Property CommandText As String
        Public Property Connection As SqlConnection
        Public ReadOnly Property Parameters As New SqlParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ' The SQLite command for this text and these parameters; dates are written in the form of
        ' the programs' own date literals, flags as 1/0.
        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Store Is Nothing Then
                Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            End If
            Dim cm As SqliteCommand = Connection.Store.CreateCommand()
            cm.CommandText = CommandText
            For Each p As SqlParameter In Parameters
                Dim v As Object = If(p.Value, DBNull.Value)
                If TypeOf v Is Date Then v = CDate(v).ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
                If TypeOf v Is Boolean Then v = If(CBool(v), 1, 0)
                If TypeOf v Is Decimal Then v = CDec(v).ToString(CultureInfo.InvariantCulture)
                cm.Parameters.Add(New SqliteParameter(p.ParameterName, v))
            Next
            SqlConnection.Running = Connection.Store
            Return cm
        End Function

        Public Function ExecuteReader() As SqlDataReader
            Dim cm As SqliteCommand = Prepare()
            Try
                Return New SqlDataReader(cm, cm.ExecuteReader())
            Catch ex As SqliteException
                cm.Dispose()
                Throw New SqlException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using cm As SqliteCommand = Prepare()
                    Return cm.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New SqlException(ex.Message, ex)
            End Try
        End Function

        ' The first column of the first row; a batch's statements before it run first.
        Public Function ExecuteScalar() As Object
            Try
                Using cm As SqliteCommand = Prepare()
                    Return cm.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                Throw New SqlException(ex.Message, ex)
            End Try
        End Function

    End Class

    Public Class SqlDataReader
        Implements IDisposable
        Private ReadOnly cm As SqliteCommand
        Private ReadOnly rd As SqliteDataReader

        Friend Sub New(ByVal command As SqliteCommand, ByVal reader As SqliteDataReader)
            cm = command
            rd = reader
        End Sub

        Friend ReadOnly Property FieldCount As Integer
            Get
                Return rd.FieldCount
            End Get
        End Property

        Public Function Read() As Boolean
            Try
                Return rd.Read()
            Catch ex As SqliteException
                Throw New SqlException(ex.Message, ex)
            End Try
        End Function

        Public Sub Close()
            rd.Close()
            cm.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Function GetName(ByVal i As Integer) As String
            Return rd.GetName(i)
        End Function

        ' Column names are matched without regard to case, as SQL Server does.
        Public Function GetOrdinal(ByVal name As String) As Integer
            For i As Integer = 0 To rd.FieldCount - 1
                If String.Compare(rd.GetName(i), name, True, CultureInfo.InvariantCulture) = 0 Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Public Function GetBoolean(ByVal i As Integer) As Boolean
            Return DirectCast(GetValue(i), Boolean)
        End Function

        ' The column's declared SQL Server type, lower case ("nvarchar(50)"); "" for an expression.
        Private Function DeclaredType(ByVal i As Integer) As String
            Return (rd.GetDataTypeName(i) & "").ToLowerInvariant()
        End Function

        ' The .NET type SQL Server gives a column of this declared type (Nothing: as stored).
        Friend Function GetFieldType(ByVal i As Integer) As Type
            Dim szType As String = DeclaredType(i)
            If szType.StartsWith("bit") Then Return GetType(Boolean)
            If szType.Contains("int") Then Return GetType(Integer)
            If szType.StartsWith("date") OrElse szType.StartsWith("smalldate") Then Return GetType(Date)
            If szType.Contains("money") OrElse szType.StartsWith("decimal") OrElse szType.StartsWith("numeric") Then Return GetType(Decimal)
            If szType.StartsWith("float") OrElse szType.StartsWith("real") Then Return GetType(Double)
            If szType.Contains("char") OrElse szType.Contains("text") Then Return GetType(String)
            Return Nothing
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            If rd.IsDBNull(i) Then Return DBNull.Value
            Dim t As Type = GetFieldType(i)
            If t Is GetType(Date) Then
                ' Stored as the text of the date literal ("yyyy/MM/dd HH:mm:ss").
                Return Date.Parse(rd.GetString(i), CultureInfo.InvariantCulture)
            End If
            Dim v As Object = rd.GetValue(i)
            If t Is GetType(Decimal) Then Return WithScale(CDec(v), DeclaredType(i))
            If t IsNot Nothing Then Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
            Return v
        End Function

        ' A decimal with the scale of its column, as SQL Server gives it: 1000 in a money column is
        ' 1000.0000, 1.5 in a decimal(18,2) column 1.50.
        Private Shared Function WithScale(ByVal d As Decimal, ByVal szType As String) As Decimal
            Dim iScale As Integer = If(szType.Contains("money"), 4, 0)
            Dim iComma As Integer = szType.IndexOf(","c)
            If iComma > 0 Then iScale = CInt(szType.Substring(iComma + 1).TrimEnd(")"c, " "c))
            Return Decimal.Round(d + New Decimal(0, 0, 0, False, CByte(iScale)), iScale)
        End Function

        ' One row per column: ColumnName, ColumnOrdinal, ColumnSize (the declared length of a
        ' character column, the storage size of the others), DataType.
        Public Function GetSchemaTable() As DataTable
            Dim dt As New DataTable("SchemaTable")
            dt.Columns.Add("ColumnName", GetType(String))
            dt.Columns.Add("ColumnOrdinal", GetType(Integer))
            dt.Columns.Add("ColumnSize", GetType(Integer))
            dt.Columns.Add("DataType", GetType(Type))
            For i As Integer = 0 To rd.FieldCount - 1
                Dim szType As String = DeclaredType(i)
                Dim iSize As Integer = 0
                Dim iOpen As Integer = szType.IndexOf("("c)
                If iOpen > 0 Then
                    Dim szLen As String = szType.Substring(iOpen + 1).Split(","c, ")"c)(0).Trim()
                    iSize = If(szLen = "max", Integer.MaxValue, CInt(szLen))
                ElseIf szType.StartsWith("bit") Then
                    iSize = 1
                ElseIf szType.StartsWith("int") Then
                    iSize = 4
                ElseIf szType <> "" Then
                    iSize = 8
                End If
                dt.Rows.Add(rd.GetName(i), i, iSize, If(GetFieldType(i), GetType(Object)))
            Next
            Return dt
        End Function
    End Class

    Public Class SqlDataAdapter
        Public Property SelectCommand As SqlCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As SqlCommand)
            Me.SelectCommand = selectCommand
        End Sub

        ' Opens the command's connection when it is closed and closes it again, as SQL Server's does.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim cn As SqlConnection = SelectCommand.Connection
            Dim bOpened As Boolean = cn.State = ConnectionState.Closed
            If bOpened Then cn.Open()
            Try
                Dim dr As SqlDataReader = SelectCommand.ExecuteReader()
                Try
                    For i As Integer = 0 To dr.FieldCount - 1
                        If Not dataTable.Columns.Contains(dr.GetName(i)) Then
                            dataTable.Columns.Add(dr.GetName(i), If(dr.GetFieldType(i), GetType(Object)))
                        End If
                    Next
                    Dim n As Integer = 0
                    While dr.Read()
                        Dim row As DataRow = dataTable.NewRow()
                        For i As Integer = 0 To dr.FieldCount - 1
                            row(dr.GetName(i)) = dr.GetValue(i)
                        Next
                        dataTable.Rows.Add(row)
                        n += 1
                    End While
                    Return n
                Finally
                    dr.Close()
                End Try
            Finally
                If bOpened Then cn.Close()
            End Try
        End Function
    End Class

    ' IDENT_CURRENT(table): the last identity value made for the table, from SQLite's
    ' AUTOINCREMENT counters; NULL for a table that has none.
    <SqliteFunction(Name:="IDENT_CURRENT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class IdentCurrentFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Using cm As SqliteCommand = SqlConnection.Running.CreateCommand()
                cm.CommandText = "SELECT seq FROM sqlite_sequence WHERE name = @name COLLATE NOCASE"
                cm.Parameters.Add(New SqliteParameter("@name", args(0)))
                Return If(cm.ExecuteScalar(), DBNull.Value)
            End Using
        End Function
    End Class

    ' SCOPE_IDENTITY(): the last identity value this connection made, from SQLite's last_insert_rowid.
    <SqliteFunction(Name:="SCOPE_IDENTITY", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class ScopeIdentityFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Using cm As SqliteCommand = SqlConnection.Running.CreateCommand()
                cm.CommandText = "SELECT last_insert_rowid()"
                Return cm.ExecuteScalar()
            End Using
        End Function
    End Class

    ' LEN(text): the number of characters, trailing blanks not counted.
    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class LenFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            Return Convert.ToString(args(0), CultureInfo.InvariantCulture).TrimEnd(" "c).Length
        End Function
    End Class

End Namespace
