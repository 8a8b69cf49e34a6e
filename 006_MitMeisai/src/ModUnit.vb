' Fills a unit combo box with every t_Unit value in No order.
Imports System.Data.SqlClient


Module ModUnit

    Public Sub SetCmbUnit(ByRef cmbUnit As ComboBox)
        Dim iCntSelect As Integer
        Dim dr As SqlDataReader = Nothing
        Dim cn As SqlConnection = Nothing
        Dim cm As SqlCommand
        Dim strsql As String


        Try

            strsql = "SELECT Unit FROM t_Unit ORDER BY No"

            cn = New SqlConnection(GetCnStringMitumori(bgServer))
            cm = New SqlCommand(strsql, cn)

            iCntSelect = 0

            cn.Open()
            dr = cm.ExecuteReader()
            With cmbUnit
                .Items.Clear()
                ' DropDown style lets the user type a unit that is not in the list.
                .DropDownStyle = ComboBoxStyle.DropDown
                .DropDownHeight = 200
            End With
            While dr.Read
                cmbUnit.Items.Add(dr("Unit"))
            End While
            dr.Close()
            cn.Close()

            ' With no units this throws; the empty Catch swallows it, leaving an empty box with no
            ' selection.
            cmbUnit.SelectedIndex = 0
        Catch ex As Exception

        Finally
            If dr IsNot Nothing Then dr.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub
End Module
