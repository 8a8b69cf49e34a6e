''' <summary>
''' Reads and writes single labor-price columns of one tblMeisaiTmp row chosen by ID, and fills a
''' combo box with a fixed list of worker categories. Each getter opens its own connection from
''' GetCnStringMitumori(True), runs a parameterized SELECT of one column, and returns 0 when no row
''' matches. Each updater writes one column with a parameterized UPDATE and shows a warning box
''' instead of throwing when anything fails. The functions share no state, so reading several
''' columns of one row costs one connection and one query per column. Getters have no Try, so their
''' database errors reach the caller, unlike the updaters.
''' </summary>
Module Mod労務単価


    ''' <summary>
    ''' Returns RomuMitTanka for the row whose ID equals iMeisaiID. It returns 0 when no row
    ''' matches. If the column holds NULL, CDec on DBNull throws InvalidCastException, and that
    ''' exception is not caught here.
    ''' </summary>
    Public Function GetRomuMitTanka(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuMitTanka" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            ' AddWithValue infers the SQL parameter type from the Integer argument, so @ID is sent
            ' as an int and the query text stays constant whatever the ID.
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                ' The 0 default makes a missing row look the same as a stored 0, so callers cannot
                ' tell the two apart from the return value.
                Dim cResult As Decimal = 0

                ' Only the first row is read, so if several rows ever shared an ID, the value
                ' would come from whichever row the server returned first.
                If dr.Read Then
                    cResult = CDec(dr.Item("RomuMitTanka"))
                End If
                ' The Return inside both Using blocks still disposes the reader and the
                ' connection. The Using blocks also release them if Read or CDec throws, which the
                ' explicit Close calls alone would not.
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Same pattern as GetRomuMitTanka, reading RomuGenTanka. It returns 0 for an unknown ID and
    ''' throws on NULL.
    ''' </summary>
    Public Function GetRomuGenTanka(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuGenTanka" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuGenTanka"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuMitBugake for one row. UpdateRomuMitBugake writes this column, so a read after a
    ''' successful update sees the new value, because each call uses a fresh connection with no
    ''' caching.
    ''' </summary>
    Public Function GetRomuMitBugake(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuMitBugake" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuMitBugake"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuGenBugake, the column UpdateRomuGenBugake writes. It returns 0 for an unknown ID.
    ''' </summary>
    Public Function GetRomuGenBugake(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuGenBugake" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuGenBugake"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads the stored RomuMitKingaku as it is. Nothing in this module computes it from the tanka
    ''' or bugake columns or keeps it in step with them.
    ''' </summary>
    Public Function GetRomuMitKingaku(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuMitKingaku" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuMitKingaku"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuGenKingaku for one row. The column name is the only difference from the other
    ''' getters.
    ''' </summary>
    Public Function GetRomuGenKingaku(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuGenKingaku" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuGenKingaku"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuAddMitTanka. Like every getter here, a missing row gives 0 and a NULL value
    ''' throws.
    ''' </summary>
    Public Function GetRomuAddMitTanka(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddMitTanka" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddMitTanka"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuAddGenTanka with the same single-column SELECT and the same zero default.
    ''' </summary>
    Public Function GetRomuAddGenTanka(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddGenTanka" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddGenTanka"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuAddMitBugake for the row with the given ID.
    ''' </summary>
    Public Function GetRomuAddMitBugake(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddMitBugake" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddMitBugake"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuAddGenBugake for the row with the given ID.
    ''' </summary>
    Public Function GetRomuAddGenBugake(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddGenBugake" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddGenBugake"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads the stored RomuAddMitKingaku. It is returned as it is, with no recalculation.
    ''' </summary>
    Public Function GetRomuAddMitKingaku(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddMitKingaku" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddMitKingaku"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Reads RomuAddGenKingaku, the last of the getters. It opens its own connection like the rest.
    ''' </summary>
    Public Function GetRomuAddGenKingaku(iMeisaiID As Integer) As Decimal
        Dim SQL As String = "SELECT RomuAddGenKingaku" _
        & " FROM tblMeisaiTmp" _
        & " WHERE ID = @ID"
        Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
            Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

            MitCn2.Open()
            Using dr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                Dim cResult As Decimal = 0

                If dr.Read Then
                    cResult = CDec(dr.Item("RomuAddGenKingaku"))
                End If
                dr.Close()
                MitCn2.Close()
                Return cResult
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Writes cTanka into RomuMitTanka of the row with ID iMeisaiID. An ID that matches no row
    ''' updates nothing and raises no error. Any exception is caught and shown as a message box, so
    ''' the caller never learns whether the write happened.
    ''' </summary>
    Public Sub UpdateRomuMitTanka(iMeisaiID As Integer, cTanka As Decimal)
        Dim SQL As String = "UPDATE tblMeisaiTmp SET" _
        & " RomuMitTanka = @Value" _
        & " WHERE ID = @ID"
        Try

            Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
                Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
                ' The Decimal argument makes AddWithValue send a decimal parameter whose precision
                ' and scale come from the value itself. The server then converts it to the
                ' column's type.
                Cmd.Parameters.AddWithValue("@Value", cTanka)
                Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

                MitCn2.Open()
                ' The affected-row count is discarded, so zero rows updated is treated the same as
                ' success.
                Cmd.ExecuteNonQuery()
                MitCn2.Close()
            End Using
        Catch ex As Exception
            ' MsgBox is modal and blocks the calling thread until the user dismisses it. The
            ' exception details are not shown or kept.
            MsgBox("tblMeisaiTmp アップデートに失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Writes cBugake into RomuMitBugake with the same parameterized UPDATE and catch-and-warn
    ''' handling as UpdateRomuMitTanka.
    ''' </summary>
    Public Sub UpdateRomuMitBugake(iMeisaiID As Integer, cBugake As Decimal)
        Dim SQL As String = "UPDATE tblMeisaiTmp SET" _
        & " RomuMitBugake = @Value" _
        & " WHERE ID = @ID"
        Try

            Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
                Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
                Cmd.Parameters.AddWithValue("@Value", cBugake)
                Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

                MitCn2.Open()
                Cmd.ExecuteNonQuery()
                MitCn2.Close()
            End Using
        Catch ex As Exception
            MsgBox("tblMeisaiTmp アップデートに失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Writes cBugake into RomuGenBugake. Failures show the same warning text as the other
    ''' updaters, so the message does not say which column failed.
    ''' </summary>
    Public Sub UpdateRomuGenBugake(iMeisaiID As Integer, cBugake As Decimal)
        Dim SQL As String = "UPDATE tblMeisaiTmp SET" _
        & " RomuGenBugake = @Value" _
        & " WHERE ID = @ID"
        Try

            Using MitCn2 As New SqlClient.SqlConnection(GetCnStringMitumori(True))
                Dim Cmd As New SqlClient.SqlCommand(SQL, MitCn2)
                Cmd.Parameters.AddWithValue("@Value", cBugake)
                Cmd.Parameters.AddWithValue("@ID", iMeisaiID)

                MitCn2.Open()
                Cmd.ExecuteNonQuery()
                MitCn2.Close()
            End Using
        Catch ex As Exception
            MsgBox("tblMeisaiTmp アップデートに失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the combo box's items with 51 fixed worker-category labels. Because the order is
    ''' fixed, SelectedIndex 0 is always 特殊作業員 and index 50 is always 交通誘導員B. Inserting or
    ''' reordering entries shifts every index after the change.
    ''' </summary>
    Public Sub SetCmbRomuCat(ByRef cmbRomu As ComboBox)
        With cmbRomu
            ' Clearing first means repeated calls leave exactly the 51 entries instead of
            ' appending duplicates. It also drops any previous selection.
            .Items.Clear()
            .Items.Add("特殊作業員")
            .Items.Add("普通作業員")
            .Items.Add("軽作業員")
            .Items.Add("造園工")
            .Items.Add("法面工")
            .Items.Add("とび工")
            .Items.Add("石工")
            .Items.Add("ブロック工")
            .Items.Add("電工")
            .Items.Add("鉄筋工")
            .Items.Add("鉄骨工")
            .Items.Add("塗装工")
            .Items.Add("溶接工")
            .Items.Add("運転手（特殊）")
            .Items.Add("運転手（一般）")
            .Items.Add("潜かん工")
            .Items.Add("潜かん世話役")
            .Items.Add("さく岩工")
            .Items.Add("トンネル特殊工")
            .Items.Add("トンネル作業員")
            .Items.Add("トンネル世話役")
            .Items.Add("橋りょう特殊工")
            .Items.Add("橋りょう塗装工")
            .Items.Add("橋りょう世話役")
            .Items.Add("土木一般世話役")
            .Items.Add("高級船員")
            .Items.Add("普通船員")
            .Items.Add("潜水工")
            .Items.Add("潜水連絡員")
            .Items.Add("潜水送気員")
            .Items.Add("山林砂防工")
            .Items.Add("軌道工")
            .Items.Add("型わく工")
            .Items.Add("大工")
            .Items.Add("左官")
            .Items.Add("配管工")
            .Items.Add("はつり工")
            .Items.Add("防水工")
            .Items.Add("板金工")
            .Items.Add("タイル工")
            .Items.Add("サッシ工")
            .Items.Add("屋根ふき工")
            .Items.Add("内装工")
            .Items.Add("ガラス工")
            .Items.Add("建具工")
            .Items.Add("ダクト工")
            .Items.Add("保温工")
            .Items.Add("建築ブロック工")
            .Items.Add("設備機械工")
            .Items.Add("交通誘導員A")
            .Items.Add("交通誘導員B")
        End With
    End Sub
End Module
