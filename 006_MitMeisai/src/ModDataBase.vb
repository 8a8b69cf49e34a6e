' Builds SQL Server connection strings and runs small probes and maintenance commands. Module
' fields hold the remote server name, password, instance names and main database name that
' GetCnString combines. A true bServer selects the local instance with Windows integrated
' security, and false selects the remote one with a SQL login. The existence checks run a query
' and treat any exception as absence, while DeleteDataBase reports failure in a message box.
Option Explicit On

Imports System.Data.SqlClient

Module ModDataBase
    Public bgConnectSql As Boolean = False
    Public bgServer As Boolean = True

    Public szgRemoteServer As String = ""
    Public szgPassword As String = ""
    Public szgLocalInstance As String = "evbenex"
    Public szgRemoteInstance As String = "evbenex"
    Public szgMitDbName As String = "kc_Mitumori"

    Public Function GetHostName() As String
        GetHostName = System.Net.Dns.GetHostName.ToUpper
    End Function

    ''' <summary>
    ''' bServer is untyped and converted with CBool, so it accepts either a Boolean or text such as
    ''' "True".
    ''' </summary>
    Public Function GetCnStringMitumori(ByVal bServer) As String
        GetCnStringMitumori = GetCnString(CBool(bServer), szgMitDbName)
    End Function

    Public Function GetCnStringMaster(ByVal bServer) As String
        GetCnStringMaster = GetCnString(CBool(bServer), "master")
    End Function

    ''' <summary>
    ''' Example: bServer True with database master gives server=localhost\ followed by the local
    ''' instance name and Integrated Security=SSPI. False puts szgRemoteServer and szgRemoteInstance
    ''' in the server part and adds the user id and szgPassword.
    ''' </summary>
    Private Function GetCnString(ByVal bServer As Boolean, ByVal szDbName As String) As String

        If bServer Then
            'Local
            GetCnString = "server=localhost\" + szgLocalInstance + "; database=" + szDbName + "; Integrated Security=SSPI;"
        Else
            'Remote
            GetCnString = "server=" + szgRemoteServer + "\" + szgRemoteInstance + "; database=" + szDbName + "; user id=sa; password=" + szgPassword + ";"
        End If

    End Function

    Public Sub DeleteDataBase(ByVal szDataBaseName As String)
        Dim cnSql As SqlConnection
        Dim cmSql As SqlCommand

        Try
            cnSql = New SqlConnection(GetCnStringMaster(True))
            ' Doubling each ] inside the brackets keeps a name that contains ] as one identifier.
            ' The drop always goes through the local master database.
            cmSql = New SqlCommand("DROP DATABASE [" + Replace(szDataBaseName, "]", "]]") + "]", cnSql)
            cnSql.Open()
            cmSql.ExecuteNonQuery()
            cnSql.Close()
        Catch ex As Exception
            If cnSql IsNot Nothing Then cnSql.Close()
            MsgBox("データベース削除に失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Any failure to open, query or read, including a wrong server or login, returns False.
    ''' </summary>
    Public Function CanConnectSql(ByVal bServer As Boolean) As Boolean
        Dim cnSql As SqlConnection = Nothing
        Dim cmSql As SqlCommand
        Dim drSql As SqlDataReader = Nothing

        Try
            cnSql = New SqlConnection(GetCnStringMaster(bServer))
            ' The master row of sysdatabases exists on any SQL Server, so a successful read proves
            ' that the connection and login work.
            cmSql = New SqlCommand("SELECT filename FROM sysdatabases WHERE name = 'master'", cnSql)
            cnSql.Open()
            drSql = cmSql.ExecuteReader()
            drSql.Read()
            drSql.Close()
            cnSql.Close()
            CanConnectSql = True

        Catch ex As Exception
            CanConnectSql = False
        Finally
            ' Closing again in Finally covers the exception path; Close on an already closed
            ' reader or connection does nothing.
            If drSql IsNot Nothing Then drSql.Close()
            If cnSql IsNot Nothing Then cnSql.Close()
        End Try
    End Function


    ''' <summary>
    ''' Errors are not caught, so a bad table, field or connection raises to the caller. Returns the
    ''' ColumnSize of the last schema row, so szField should name one column. With no rows the
    ''' result stays 0.
    ''' </summary>
    Public Function GetDefinedSize(ByVal szTable As String, ByVal szField As String, ByVal szCon As String) As Integer

        Dim cnSql As SqlConnection
        Dim dbcmSql As SqlCommand
        Dim dbrSql As SqlDataReader
        Dim szCmd As String
        Dim dtTable As DataTable
        Dim dr As DataRow
        Dim col As DataColumn

        ' szTable and szField go into the command text as given. Rows are never read; only the
        ' reader's schema table is used.
        szCmd = "SELECT " + szField + " FROM " + szTable

        cnSql = New SqlConnection(szCon)
        dbcmSql = New SqlCommand(szCmd, cnSql)
        cnSql.Open()    '//接続開始
        Try

        dbrSql = dbcmSql.ExecuteReader

        dtTable = dbrSql.GetSchemaTable
        GetDefinedSize = 0

        For Each dr In dtTable.Rows
            For Each col In dtTable.Columns
                Select Case col.ColumnName
                    Case "ColumnSize"
                        GetDefinedSize = Nz(dr(col).ToString)
                        Exit For
                End Select
            Next
        Next
        dbrSql.Close()
        Finally
            cnSql.Close()
        End Try
    End Function

    ''' <summary>
    ''' A table counts as existing when SELECT * runs without error. A connection failure also
    ''' returns False, so False does not prove the table is missing. The reader is closed without
    ''' reading any rows.
    ''' </summary>
    Public Function IsExistTable(ByVal szTable As String, ByVal szCon As String) As Boolean
        Dim cnSql As SqlConnection
        Dim cmSql As SqlCommand
        Dim drSql As SqlDataReader

        Try
            cnSql = New SqlConnection(szCon)
            cmSql = New SqlCommand("SELECT * FROM " + szTable, cnSql)
            cnSql.Open()
            drSql = cmSql.ExecuteReader()
            drSql.Close()
            cnSql.Close()
            IsExistTable = True

        Catch ex As Exception
            If cnSql IsNot Nothing Then cnSql.Close()
            IsExistTable = False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same test as IsExistTable with a column list, so several comma-separated fields
    ''' pass only if all of them exist.
    ''' </summary>
    Public Function IsExistField(ByVal szTable As String, ByVal szField As String, ByVal szCon As String) As Boolean
        Dim cnSql As SqlConnection
        Dim cmSql As SqlCommand
        Dim drSql As SqlDataReader

        Try
            cnSql = New SqlConnection(szCon)
            cmSql = New SqlCommand("SELECT " + szField + " FROM " + szTable, cnSql)
            cnSql.Open()
            drSql = cmSql.ExecuteReader()
            drSql.Close()
            cnSql.Close()
            IsExistField = True

        Catch ex As Exception
            If cnSql IsNot Nothing Then cnSql.Close()
            IsExistField = False
        End Try
    End Function

End Module
