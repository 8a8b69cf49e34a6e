' Moves detail rows between the working table tblMeisaiTmp and the scratch table tblMeisaiCopy,
' with each method opening its own connection from GetCnStringMitumori(True) and running one
' statement. The steps fit together only in one order: empty the scratch table, fill it row by row
' by ID, renumber its RowNo values, insert it back into tblMeisaiTmp, then stamp MitID and the
' LayNo fields onto rows picked out by MitID = 0 and LayNo1 = 0, since those columns are not in
' the copy lists. Failures show a message box instead of raising, except for the source-row read
' in UpdateTblMeisaiTmpLayNo.
Imports System.Data.SqlClient


Module ModTableCopy


    ''' <summary>
    ''' Empties tblMeisaiCopy completely so rows left from an earlier copy cannot be pasted again;
    ''' on failure the user sees a message and the old rows stay.
    ''' </summary>
    Public Sub ClearCopyTable()
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim strsql As String

        Try
            strsql = "DELETE FROM tblMeisaiCopy"

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            ' Finally calls Close again; closing an already closed SqlConnection raises no error.
            cn.Close()
        Catch ex As Exception
            MsgBox("明細コピーテーブルクリアに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Counts scratch rows; COUNT(ID) counts only non-NULL IDs, and any error also yields 0, so 0
    ''' means either an empty table or a failed query.
    ''' </summary>
    Public Function GetCopyRowCount() As Integer
        Dim iCount As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String

        Try

            strsql = "SELECT COUNT(ID) As NumRow FROM tblMeisaiCopy"

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            If dr.Read = True Then
                iCount = dr("NumRow")
            Else
                iCount = 0
            End If
            dr.Close()
            cn.Close()

            Return iCount
        Catch ex As Exception
            Return 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Appends a copy of the single tblMeisaiTmp row with this ID to tblMeisaiCopy; if no row has
    ''' that ID nothing is inserted and no error is shown. Only the listed columns travel, so any
    ''' other scratch column, such as ID, takes its own default.
    ''' </summary>
    Public Sub CopyRowForCopyRowPreocess(ByVal iSrcID As Integer)
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim strsql As String

        Try
            ' The INSERT and SELECT column lists are matched by position, so they must stay in the
            ' same order, and a new column has to be added to both lists here and in
            ' CopyRowFromtblMeisaiCopy.
            strsql = "INSERT INTO tblMeisaiCopy " &
            "(Category, Align, RowNo, Meisho, Kikaku, Unit, MitNum, MitTanka, MitKingaku," &
            " GenNum, GenTanka, GenKingaku, Format, Arari, ArariRitu, Tekiyo, RowCat, " &
            "RomuMitTanka, RomuGenTanka, RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku," &
            " RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku ) " &
            "SELECT Category, Align, RowNo, Meisho, Kikaku, Unit, MitNum, " &
            "MitTanka, MitKingaku, GenNum, GenTanka, GenKingaku, Format, Arari, ArariRitu, Tekiyo, RowCat, RomuMitTanka, RomuGenTanka, " &
            "RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku, RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku " &
            "FROM tblMeisaiTmp WHERE ID = " & iSrcID.ToString

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            MsgBox("明細コピーテーブルへのコピーに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts every scratch row back into tblMeisaiTmp in one statement, taken in RowNo then
    ''' RowCat order, so UpdateTblMeisaiCopyRowNo has to run first for the rows to carry their
    ''' target numbers. MitID and the LayNo columns are not in the list; UpdateTblMeisaiTmpMitID and
    ''' UpdateTblMeisaiTmpLayNo afterwards pick rows by MitID = 0 and LayNo1 = 0.
    ''' </summary>
    Public Sub CopyRowFromtblMeisaiCopy()
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim strsql As String

        Try
            strsql = "INSERT INTO tblMeisaiTmp " &
            "(Category, Align, RowNo, Meisho, Kikaku, Unit, MitNum, MitTanka, MitKingaku," &
            " GenNum, GenTanka, GenKingaku, Format, Arari, ArariRitu, Tekiyo, RowCat, " &
            "RomuMitTanka, RomuGenTanka, RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku," &
            " RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku ) " &
            "SELECT Category, Align, RowNo, Meisho, Kikaku, Unit, MitNum, " &
            "MitTanka, MitKingaku, GenNum, GenTanka, GenKingaku, Format, Arari, ArariRitu, Tekiyo, RowCat, RomuMitTanka, RomuGenTanka, " &
            "RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku, RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku " &
            "FROM tblMeisaiCopy ORDER BY RowNo, RowCat"

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            MsgBox("明細コピーテーブルコピーに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Assigns iMitID to every tblMeisaiTmp row whose MitID is 0, not only rows from the last
    ''' paste, so any other row still at 0 is changed too; no matching row is not an error.
    ''' </summary>
    Public Sub UpdateTblMeisaiTmpMitID(ByVal iMitID As Integer)
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim strsql As String

        Try

            strsql = "UPDATE tblMeisaiTmp SET MitID = " &
             iMitID.ToString & " WHERE MitID = 0"

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            MsgBox("tblMeisaiTmp アップデートに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads LayNo1 to LayNo6, NoInLay and LayNo from source row iSrcID and writes them onto every
    ''' tblMeisaiTmp row whose LayNo1 is 0, so those rows take the source row's layer values. If the
    ''' source row is missing, the method returns with no change.
    ''' </summary>
    Public Sub UpdateTblMeisaiTmpLayNo(ByVal iSrcID As Integer)
        Dim cm As SqlCommand
        Dim cn As SqlConnection
        Dim dr As SqlDataReader
        Dim strsql As String

        Dim iLayNo1 As Integer
        Dim iLayNo2 As Integer
        Dim iLayNo3 As Integer
        Dim iLayNo4 As Integer
        Dim iLayNo5 As Integer
        Dim iLayNo6 As Integer
        Dim iNoInLay As Integer
        Dim iLayNo As Integer

        ' This read sits outside the Try: a failed connection, or a NULL in any read column (which
        ' cannot convert to Integer), raises to the caller, while Using still disposes the
        ' connection.
        strsql = "SELECT * FROM tblMeisaiTmp WHERE ID = " & iSrcID.ToString

        cn = New SqlConnection(GetCnStringMitumori(True))
        Using cn
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            If dr.Read = False Then
                dr.Close()
                cn.Close()
                Exit Sub
            End If
            iLayNo1 = dr("LayNo1")
            iLayNo2 = dr("LayNo2")
            iLayNo3 = dr("LayNo3")
            iLayNo4 = dr("LayNo4")
            iLayNo5 = dr("LayNo5")
            iLayNo6 = dr("LayNo6")
            iNoInLay = dr("NoInLay")
            iLayNo = dr("LayNo")
            dr.Close()
            cn.Close()
        End Using

        Try

            strsql = "UPDATE tblMeisaiTmp SET LayNo1 = " &
             iLayNo1.ToString & ", LayNo2 = " & iLayNo2.ToString &
             ", LayNo3 = " & iLayNo3.ToString & ", LayNo4 = " & iLayNo4.ToString &
             ", LayNo5 = " & iLayNo5.ToString & ", LayNo6 = " & iLayNo6.ToString &
             ", NoInLay = " & iNoInLay.ToString & ", LayNo = " & iLayNo.ToString &
             " WHERE LayNo1 = 0"

            ' A fresh connection is needed because the first one was disposed when the Using block
            ' ended.
            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            MsgBox("tblMeisaiTmp アップデートに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Renumbers all scratch rows from iRowStart in RowNo, RowCat order: each row gets the current
    ''' number, and the number advances after a row whose RowCat equals ROWCAT_GEN. With read order
    ''' X, ROWCAT_GEN, X, ROWCAT_GEN and iRowStart 10, RowNo becomes 10, 10, 11, 11. iRowStart is
    ''' ByVal, so the caller's value is unchanged.
    ''' </summary>
    Public Sub UpdateTblMeisaiCopyRowNo(ByVal iMitID As Integer, ByVal iRowStart As Integer)
        Dim cm As SqlCommand
        Dim cn As SqlConnection
        Dim dr As SqlDataReader
        Dim strsql As String

        strsql = "SELECT ID, RowCat FROM tblMeisaiCopy ORDER BY RowNo, RowCat"

        cn = New SqlConnection(GetCnStringMitumori(True))
        Using cn
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            While dr.Read = True
                ' Each update opens its own connection, because this reader keeps the outer
                ' connection busy until it is closed.
                Call UpdateTblMeisaiCopyRowNoRow(dr("ID"), iRowStart)

                If dr("RowCat") = ROWCAT_GEN Then iRowStart = iRowStart + 1
            End While
            dr.Close()
            cn.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Sets RowNo of the one scratch row with this ID; a failure shows a message for that row, and
    ''' the calling loop carries on with the next row.
    ''' </summary>
    Private Sub UpdateTblMeisaiCopyRowNoRow(ByVal iID As Integer, ByVal iRowNo As Integer)
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim strsql As String

        Try

            strsql = "UPDATE tblMeisaiCopy SET RowNo = " &
             iRowNo.ToString & " WHERE ID = " & iID.ToString

            cn = New SqlConnection(GetCnStringMitumori(True))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As Exception
            MsgBox("明細コピーテーブル更新に失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

End Module
