Imports System.Data.SqlClient

Module ModTable

    ''' <summary>
    ''' Any failure returns an empty table, so callers cannot tell an error from a query with no
    ''' rows.
    ''' </summary>
    Public Function GetData(ByVal sqlCommand As String, ByVal bServer As Boolean) As DataTable
        Dim sqlDA As SqlDataAdapter
        Dim sqlDT As DataTable

        Try
            Dim sqlCN As New SqlConnection(ModDataBase.GetCnStringMitumori(bServer))
            Dim sqlCMD As New SqlCommand(sqlCommand, sqlCN)
            sqlDA = New SqlDataAdapter
            sqlDA.SelectCommand = sqlCMD

            sqlDT = New DataTable
            sqlDT.Locale = System.Globalization.CultureInfo.InvariantCulture
            sqlDA.Fill(sqlDT)
            Return sqlDT
        Catch ex As Exception
            sqlDT = New DataTable
            Return sqlDT
        End Try
    End Function
    ''' <summary>
    ''' Errors are only shown in a message box and not rethrown, so the caller carries on as if the
    ''' statement ran.
    ''' </summary>
    Public Sub UpdateRecord(ByVal szSql As String, ByVal bServer As Boolean)
        Try
            Dim sqlcon As New SqlConnection(ModDataBase.GetCnStringMitumori(bServer))
            Dim sqlcmd As New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqlcmd.ExecuteNonQuery()
            sqlcon.Close()

            Exit Sub
        Catch ex As Exception
            MsgBox("UpdateRecord() Error", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Adds two rows for a category. An iRowNo of 0 appends after the current maximum, e.g. max 10
    ''' gives rows 11 and 12. All errors are silently ignored.
    ''' </summary>
    Public Sub AddMeisaiCommon(ByVal iMitID As Integer, ByVal iRowNo As Integer, ByVal iCategory As Integer)
        Try
            Dim lNewID As Integer = 0
            Dim szSql As String = ""
            Dim szMeisho As String = ""


            If iRowNo = 0 Then
                iRowNo = GetMaxRowNo(iMitID) + 1
            End If

            'add 'space' row
            lNewID = AddNewRecordtblMeisaiTmp(iMitID)
            szMeisho = GetMeishoFromCategory(iCategory)
            If szMeisho.Length > 0 Then
                szSql = "UPDATE tblMeisaiTmp SET Meisho = '" & GetStrLenSql(szMeisho, 100) & "', RowNo = " & iRowNo.ToString & ", Category = " & iCategory.ToString & " WHERE ID = " & lNewID.ToString
            Else
                szSql = "UPDATE tblMeisaiTmp SET RowNo = " & iRowNo.ToString & ", Category = " & iCategory.ToString & " WHERE ID = " & lNewID.ToString
            End If
            UpdateRecord(szSql, True)

            'add '小計' row
            iRowNo = iRowNo + 1
            lNewID = AddNewRecordtblMeisaiTmp(iMitID)
            szSql = "UPDATE tblMeisaiTmp SET RowNo = " & iRowNo.ToString & ", Category = " & iCategory.ToString & " WHERE ID = " & lNewID.ToString
            UpdateRecord(szSql, True)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only categories 5 to 7 have a fixed name; the others leave Meisho as the empty text set on
    ''' insert.
    ''' </summary>
    Public Function GetMeishoFromCategory(ByVal iCategory As Integer) As String
        Dim szMeisho As String = ""
        Select Case iCategory
            Case 5
                szMeisho = "税抜合計金額"

            Case 6
                szMeisho = "消費税"

            Case 7
                szMeisho = "税込合計金額"

        End Select
        Return szMeisho
    End Function
    Public Function AddNewRecordtblMeisaiTmp(ByVal iMitID As Integer) As Integer
        Try
            Dim lNewID As Integer

            Dim szSql As String = "INSERT INTO tblMeisaiTmp (MitID, Meisho ) VALUES (" & iMitID.ToString & ", '')"

            Dim sqlcon As New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            Dim sqlcmd As New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqlcmd.ExecuteNonQuery()

            ' Must run on the same open connection after the insert. IDENT_CURRENT reports the
            ' last identity generated for the table in any session.
            lNewID = GetCurrentID("tblMeisaiTmp", sqlcon)
            sqlcon.Close()

            Return lNewID

        Catch ex As Exception
            ' After this message the function returns the default 0.
            MsgBox("AddNewRecord() Ereor", MsgBoxStyle.Exclamation)
        End Try
    End Function
    ''' <summary>
    ''' Expects an open connection and neither opens nor closes it. A NULL result, as for an unknown
    ''' table, fails the Integer conversion and returns 0.
    ''' </summary>
    Public Function GetCurrentID(ByVal szTable As String, ByRef sqlcon As SqlConnection) As Integer
        Try
            Dim sqldr As SqlDataReader
            Dim sqlcmd As New SqlCommand("SELECT IDENT_CURRENT(@TableName) AS CurrentID", sqlcon)
            sqlcmd.Parameters.AddWithValue("@TableName", szTable)
            sqldr = sqlcmd.ExecuteReader
            If Not sqldr.Read Then
                sqldr.Close()
                Return 0
            Else
                GetCurrentID = sqldr("CurrentID")
                sqldr.Close()
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Function GetMaxRowNo(ByVal iMitID As Integer) As Integer
        Try
            Dim sqldr As SqlDataReader
            Dim szSql As String = "SELECT Max(RowNo) AS MaxRowNo FROM tblMeisaiTmp WHERE MitID = " & iMitID.ToString
            Dim sqlcon As New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            Dim sqlcmd As New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqldr = sqlcmd.ExecuteReader


            If Not sqldr.Read Then
                sqldr.Close()
                sqlcon.Close()
                Return 0
            Else
                ' MAX over no rows still returns one row holding NULL; mapping it to 0 makes the
                ' first row number 1.
                If TypeOf (sqldr("MaxRowNo")) Is System.DBNull Then
                    sqldr.Close()
                    sqlcon.Close()
                    Return 0
                Else
                    GetMaxRowNo = sqldr("MaxRowNo")
                    sqldr.Close()
                    sqlcon.Close()
                End If
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Public Sub DelRecord(ByVal iID As Integer)
        Try
            Dim szSql As String = "DELETE FROM tblMeisaiTmp WHERE ID = " & iID.ToString
            Dim sqlcon As New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            Dim sqlcmd As New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqlcmd.ExecuteNonQuery()
            sqlcon.Close()

        Catch ex As Exception
            MsgBox("レコードの削除に失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows of every MitID, not one quotation.
    ''' </summary>
    Private Function GetTmpMeisaiTmpCount() As Integer
        Try
            Dim sqldr As SqlDataReader
            Dim sqlcmd As SqlCommand
            Dim sqlcon As SqlConnection
            Dim szSql As String = "SELECT COUNT(ID) AS Num FROM tblMeisaiTmp"
            sqlcon = New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            sqlcmd = New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqldr = sqlcmd.ExecuteReader
            If sqldr.Read Then
                GetTmpMeisaiTmpCount = sqldr("Num")
            Else
                GetTmpMeisaiTmpCount = 0
            End If
            sqldr.Close()
            sqlcon.Close()

        Catch ex As Exception
        End Try
    End Function

    Private Sub DeleteTmpMeisaiTmpRow(ByVal iID As Integer)
        Dim szSql As String = "DELETE FROM tblMeisaiTmp WHERE ID = " & iID.ToString

        Try
            Dim sqlcon As New SqlConnection(ModDataBase.GetCnStringMitumori(True))
            Dim sqlcmd As New SqlCommand(szSql, sqlcon)
            sqlcon.Open()
            sqlcmd.ExecuteNonQuery()
            sqlcon.Close()

            Exit Sub
        Catch ex As Exception
            MsgBox("レコードの削除に失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Module
