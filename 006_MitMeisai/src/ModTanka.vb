' Loads the category tables t_Bunrui and t_BunruiSub into combo boxes plus parallel DataTables,
' and maps names back to IDs, using the connection from GetCnStringMitumori(bgServer). Combo item
' i always matches row i of its DataTable, so a selected index finds its ID through the table,
' while GetTankaBunruiID and GetTankaBunruiSubID resolve a shown name. SetCmbBunruiSub lists only
' children of igID(1), so it reflects whatever igID(1) holds when it is called. The fill methods
' swallow errors, leaving lists as far as they got.
Imports System.Data.SqlClient


Module ModTanka

    ''' <summary>
    ''' Fills cmbBunrui and dtLay, which must already have ID and Name columns, with every t_Bunrui
    ''' row in Code order, and selects the item whose ID equals igID(1). When none matches,
    ''' iCntSelect stays 0 and the first item is chosen; an empty result leaves no selection because
    ''' both count checks fail.
    ''' </summary>
    Public Sub SetCmbBunrui(ByRef cmbBunrui As ComboBox, ByRef dtLay As DataTable)
        Dim iCnt As Integer
        Dim iCntSelect As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String
        Dim dtRow As DataRow

        Try

            strsql = "SELECT ID, Name FROM t_Bunrui ORDER BY Code"

            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(strsql, cn)

            iCnt = 0
            iCntSelect = 0

            cn.Open()
            dr = cm.ExecuteReader()
            ' The lists are cleared only after the query has run, so a failed connection leaves
            ' the previous items in place.
            cmbBunrui.Items.Clear()
            dtLay.Rows.Clear()
            While dr.Read
                cmbBunrui.Items.Add(dr("Name"))
                dtRow = dtLay.NewRow()
                dtRow("ID") = dr("ID")
                dtRow("Name") = dr("Name")
                dtLay.Rows.Add(dtRow)

                If igID(1) = dr("ID") Then
                    iCntSelect = cmbBunrui.Items.Count - 1
                End If
            End While
            dr.Close()
            cn.Close()
            If cmbBunrui.Items.Count > iCntSelect Then
                ' Setting SelectedIndex raises the combo box's SelectedIndexChanged event, so its
                ' handlers run during this fill.
                cmbBunrui.SelectedIndex = iCntSelect
            Else
                If cmbBunrui.Items.Count > 0 Then
                    cmbBunrui.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception

        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as SetCmbBunrui, but limited to t_BunruiSub rows under igID(1), and it
    ''' preselects the row whose ID equals igID(2).
    ''' </summary>
    Public Sub SetCmbBunruiSub(ByRef cmbBunruiSub As ComboBox, ByRef dtLaySub As DataTable)
        Dim iCnt As Integer
        Dim iCntSelect As Integer
        Dim iBunruiID As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String
        Dim dtRow As DataRow

        Try
            iBunruiID = igID(1)

            strsql = "SELECT ID, Name FROM t_BunruiSub WHERE BunruiID = " &
                     iBunruiID.ToString & " ORDER BY Code"

            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(strsql, cn)

            iCnt = 0
            iCntSelect = 0

            cn.Open()
            dr = cm.ExecuteReader()
            cmbBunruiSub.Items.Clear()
            dtLaySub.Rows.Clear()

            ' The placeholder item always sits at index 0 with ID 0, so a successful fill always
            ' has something to select, and with no igID(2) match the placeholder is chosen;
            ' GetTankaBunruiSubID maps its text back to 0.
            cmbBunruiSub.Items.Add("指定なし")
            dtRow = dtLaySub.NewRow()
            dtRow("ID") = 0
            dtRow("Name") = "指定なし"
            dtLaySub.Rows.Add(dtRow)

            While dr.Read
                cmbBunruiSub.Items.Add(dr("Name"))
                dtRow = dtLaySub.NewRow()
                dtRow("ID") = dr("ID")
                dtRow("Name") = dr("Name")
                dtLaySub.Rows.Add(dtRow)
                If igID(2) = dr("ID") Then
                    iCntSelect = cmbBunruiSub.Items.Count - 1
                End If
            End While
            dr.Close()
            cn.Close()
            If cmbBunruiSub.Items.Count > iCntSelect Then
                cmbBunruiSub.SelectedIndex = iCntSelect
            Else
                If cmbBunruiSub.Items.Count > 0 Then
                    cmbBunruiSub.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception

        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Finds a t_Bunrui ID by exact name through a parameter. An empty name, no match or any error
    ''' returns 0; a Nothing argument fails on Length inside the Try and also returns 0. With
    ''' duplicate names, the first row read wins.
    ''' </summary>
    Public Function GetTankaBunruiID(ByVal szBunrui As String) As Integer
        Dim iBunruiID As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String

        Try
            If szBunrui.Length = 0 Then
                Return 0
            End If
            iBunruiID = 0

            strsql = "Select ID FROM t_Bunrui WHERE Name = @Name"

            cn = New SqlConnection(GetCnStringMitumori(bgServer))

            cm = New SqlCommand(strsql, cn)
            cm.Parameters.AddWithValue("@Name", szBunrui)

            cn.Open()
            dr = cm.ExecuteReader()
            If dr.Read Then
                iBunruiID = dr("ID")
            End If
            dr.Close()
            cn.Close()
            Return iBunruiID
        Catch ex As Exception
            Return 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Finds a sub-category ID by name within parent iBunruiID, so equal names under different
    ''' parents stay distinct. The placeholder text and an empty name return 0, the same ID the
    ''' placeholder row carries in dtLaySub.
    ''' </summary>
    Public Function GetTankaBunruiSubID(ByVal iBunruiID As Integer, ByVal szBunruiSub As String) As Integer
        Dim iBunruiSubID As Integer
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String

        Try
            If szBunruiSub.Length = 0 Then
                Return 0
            End If
            If StrComp(szBunruiSub, "指定なし") = 0 Then
                Return 0
            End If
            iBunruiSubID = 0

            strsql = "Select ID FROM t_BunruiSub WHERE BunruiID = " & iBunruiID.ToString &
                    " AND Name = @Name"

            cn = New SqlConnection(GetCnStringMitumori(bgServer))

            cm = New SqlCommand(strsql, cn)
            cm.Parameters.AddWithValue("@Name", szBunruiSub)

            cn.Open()
            dr = cm.ExecuteReader()
            If dr.Read Then
                iBunruiSubID = dr("ID")
            End If
            dr.Close()
            cn.Close()
            Return iBunruiSubID
        Catch ex As Exception
            Return 0
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the Tekiyo text of t_Meisai row iID, with an empty string for a missing row, a NULL
    ''' value or any error, so callers never receive Nothing.
    ''' </summary>
    Public Function GetTankaMeisaiBiko(ByVal iID As Integer) As String
        Dim szBiko As String
        Dim dr As SqlDataReader = Nothing
        Dim strsql As String
        Dim cm As SqlCommand
        Dim cn As SqlConnection = Nothing

        Try
            strsql = "SELECT Tekiyo FROM t_Meisai WHERE ID = " & iID.ToString

            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(strsql, cn)

            cn.Open()
            dr = cm.ExecuteReader()
            If dr.Read = False Then
                szBiko = ""
            ElseIf TypeOf (dr("Tekiyo")) Is DBNull Then
                szBiko = ""
            Else
                szBiko = dr("Tekiyo")
            End If
            dr.Close()
            cn.Close()

            Return szBiko
        Catch ex As Exception
            Return ""
        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Function

End Module
