' Tracks which PC holds an estimate for editing through an EditPcName column, compared with
' GetHostName(). GetEditPcName, EditableLayer and the private checks read t_MitMeisai rows by
' estimate ID and detail ID. UpdateEditPcName and ClearEditPcName write the column in t_Mitumori
' through UpdateEditPcNameMitumori. The clear happens only when no t_MitMeisai row of the estimate
' names another host. Each routine opens its own connection from GetCnStringMitumori(bgServer).
' The readers turn exceptions into a fixed default result instead of raising them.
Imports System.Data.SqlClient

Module ModLanSuper

    '/////////////////////////////////////////////////////////////////////
    '// 現在編集中のPcNameを取得
    '/////////////////////////////////////////////////////////////////////
    Public Function GetEditPcName(ByVal iMitID As Integer, _
                                  ByVal iMeisaiID As Integer) As String

        Dim szSQLstr As String
        Dim sc As SqlCommand
        Dim sdr As SqlDataReader = Nothing
        Dim sCn As SqlConnection = Nothing

        Try
            ' The row is keyed by estimate ID and detail ID. A missing row or a NULL name both
            ' give "".
            szSQLstr = "SELECT EditPCName FROM t_MitMeisai" & _
                       " WHERE MitID = " & iMitID.ToString & _
                       " AND ID = " & iMeisaiID.ToString
            sCn = New SqlConnection(GetCnStringMitumori(bgServer))
            sc = New SqlCommand(szSQLstr, sCn)
            sCn.Open()
            sdr = sc.ExecuteReader()
            If sdr.Read Then
                If TypeOf (sdr("EditPcName")) Is DBNull Then
                    GetEditPcName = ""
                Else
                    GetEditPcName = sdr("EditPcName")
                End If
            Else
                GetEditPcName = ""
            End If
            sdr.Close()
            sCn.Close()
        Catch ex As Exception
            ' Any database error reports no editor. Finally still closes the reader and the
            ' connection.
            GetEditPcName = "" : Exit Function
        Finally
            If sdr IsNot Nothing Then sdr.Close()
            If sCn IsNot Nothing Then sCn.Close()
        End Try
        Exit Function
    End Function

    '/////////////////////////////////////////////////////////////////////
    '// 編集中PcNameをクリア
    '/////////////////////////////////////////////////////////////////////
    Public Sub ClearEditPcName(ByVal iMitID As Integer, ByVal iOyaMitMeisaiID As Integer)
        ' The check covers every detail row of the estimate, but the write goes to the estimate's
        ' row in t_Mitumori.
        If 他のユーザが編集中か(iMitID) = False Then
            UpdateEditPcNameMitumori(iMitID, "")
        End If
    End Sub


    Private Function 他のユーザが編集中か(ByVal iMitID As Integer) As Boolean
        Dim szSQLstr As String
        Dim sc As SqlCommand
        Dim sdr As SqlDataReader = Nothing
        Dim sCn As SqlConnection = Nothing

        Try
            ' Rows with an empty name are excluded, and so are rows that name this host. Any row
            ' that remains means another PC is editing. The host name is passed as a parameter.
            szSQLstr = "SELECT EditPcName FROM t_MitMeisai" & _
                       " WHERE MitID = " & iMitID.ToString & _
                       " AND EditPcName <> @HostName AND LEN(EditPcName) > 0 "
            sCn = New SqlConnection(GetCnStringMitumori(bgServer))
            sc = New SqlCommand(szSQLstr, sCn)
            sc.Parameters.AddWithValue("@HostName", GetHostName())
            sCn.Open()
            sdr = sc.ExecuteReader()
            If sdr.Read Then
                If TypeOf (sdr("EditPcName")) Is DBNull Then
                    他のユーザが編集中か = False
                Else
                    他のユーザが編集中か = True
                End If
            Else
                他のユーザが編集中か = False
            End If
            sdr.Close()
            sCn.Close()
        Catch ex As Exception
            他のユーザが編集中か = False : Exit Function
        Finally
            If sdr IsNot Nothing Then sdr.Close()
            If sCn IsNot Nothing Then sCn.Close()
        End Try
        Exit Function
    End Function

    Private Function IsEditMyPc(ByVal iMitID As Integer, _
                                ByVal iOyaMitMeisaiID As Integer) As Boolean
        Dim szSQLstr As String
        Dim sc As SqlCommand
        Dim sdr As SqlDataReader = Nothing
        Dim sCn As SqlConnection = Nothing

        Try
            szSQLstr = "SELECT EditPcName FROM t_MitMeisai" & _
                       " WHERE MitID = " & iMitID.ToString & _
                       " AND ID = " & iOyaMitMeisaiID.ToString
            sCn = New SqlConnection(GetCnStringMitumori(bgServer))
            sc = New SqlCommand(szSQLstr, sCn)
            sCn.Open()
            sdr = sc.ExecuteReader()
            If sdr.Read Then
                ' A NULL name or a missing row counts as this PC's own edit. Otherwise the stored
                ' name must match GetHostName() exactly, case included. An error gives False.
                If TypeOf (sdr("EditPcName")) Is DBNull Then
                    IsEditMyPc = True
                Else
                    If StrComp(sdr("EditPcName"), GetHostName(), vbBinaryCompare) = 0 Then
                        IsEditMyPc = True
                    Else
                        IsEditMyPc = False
                    End If
                End If
            Else
                IsEditMyPc = True
            End If
            sdr.Close()
            sCn.Close()
        Catch ex As Exception
            IsEditMyPc = False : Exit Function
        Finally
            If sdr IsNot Nothing Then sdr.Close()
            If sCn IsNot Nothing Then sCn.Close()
        End Try
        Exit Function
    End Function

    Public Sub UpdateEditPcName(ByVal iMitID As Integer, _
                                ByVal iOyaMitMeisaiID As Integer, _
                                ByVal szHostName As String)
        ' When bgSuper is set, the marker "@MULTI" is stored instead of the caller's host name.
        If bgSuper Then
            UpdateEditPcNameMitumori(iMitID, "@MULTI")
        Else
            UpdateEditPcNameMitumori(iMitID, szHostName)
        End If
    End Sub


    Private Sub UpdateEditPcNameMitumori(ByVal iMitID As Integer, ByVal szHostName As String)
        Dim szSQLstr As String
        Dim sc As SqlCommand
        Dim sCn As SqlConnection = Nothing

        Try
            szSQLstr = "UPDATE t_Mitumori SET EditPcName = @HostName" & _
            " WHERE ID = " & iMitID.ToString
            sCn = New SqlConnection(GetCnStringMitumori(bgServer))
            sc = New SqlCommand(szSQLstr, sCn)
            ' A Nothing host name is written as "", which clears the editor.
            sc.Parameters.AddWithValue("@HostName", If(szHostName, ""))
            sCn.Open()
            sc.ExecuteNonQuery()
            sCn.Close()
        Catch ex As Exception
            ' A failed update only shows a message box; the caller is not told.
            MsgBox("UpdateEditPcNameMitumori() Error", MsgBoxStyle.Exclamation) : Exit Sub
        Finally
            If sCn IsNot Nothing Then sCn.Close()
        End Try
        Exit Sub
    End Sub

    '///////////////////////////////////////////////////////////////
    '// 現在見ている階層が編集中かを調べる
    '// 　編集中                   ：True
    '// 　他のユーザが編集中の場合：False
    '//
    '// 入力パラメータ　iMitID：見積管理ID
    '/////     iOyaID：階層の親ID（第０階層の時は０だ）
    '///////////////////////////////////////////////////////////////
    Public Function EditableLayer(ByVal iMitID As Integer, ByVal iOyaID As Integer) As Boolean
        Dim szSQLstr As String
        Dim sc As SqlCommand
        Dim sdr As SqlDataReader = Nothing
        Dim sCn As SqlConnection = Nothing
        Try
            '// 編集中でかつmy編集中の項目だけを取り出す
            szSQLstr = "SELECT EditPcName FROM t_MitMeisai" & _
                       " WHERE MitID = " & iMitID.ToString & _
                       " AND ID = " & iOyaID.ToString
            sCn = New SqlConnection(GetCnStringMitumori(bgServer))
            sc = New SqlCommand(szSQLstr, sCn)
            sCn.Open()
            sdr = sc.ExecuteReader()

            Dim szCName As String = ""
            ' A missing parent row shows a message box and makes the layer read-only.
            If sdr.Read = False Then
                MsgBox("EditableLayer() error", vbInformation)
                EditableLayer = False
            Else
                If TypeOf sdr("EditPcName") Is DBNull Then
                    ' 編集中の項目がないので、誰でも編集可能だ
                    EditableLayer = True
                Else
                    ' The stored name is upper-cased before the case-sensitive comparison, so it
                    ' matches only when GetHostName() also returns uppercase text. A NULL or empty
                    ' name leaves the layer editable by anyone.
                    szCName = sdr("EditPcName").ToString.ToUpper
                    ' 編集中のPCがない場合も誰でも編集可能だ
                    If szCName.Length = 0 Then
                        EditableLayer = True
                    Else
                        '// 自分自身になっている場合が編集可能だ
                        If StrComp(GetHostName(), szCName, vbBinaryCompare) = 0 Then
                            EditableLayer = True
                        Else
                            EditableLayer = False
                        End If
                    End If
                End If
            End If
            sdr.Close()
            sCn.Close()
        Catch ex As Exception
        Finally
            If sdr IsNot Nothing Then sdr.Close()
            If sCn IsNot Nothing Then sCn.Close()
        End Try
    End Function


End Module
