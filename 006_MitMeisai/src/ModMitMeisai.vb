Imports System.Data.SqlClient

''' <summary>
''' Estimate lines: the per-row settings packed into the Format column, the row categories and font
''' IDs the line dialog uses, and the upkeep of the working table tblMeisaiTmp against t_MitMeisai.
''' In tblMeisaiTmp each t_MitMeisai row is a pair with the same RowNo: RowCat 1 holds the estimate
''' values (MitNum, MitTanka, MitKingaku, Arari) and the Gen* columns, RowCat 2 holds the cost
''' values in the Mit* columns and the margin rate in Arari, as the editor's grid shows them.
''' </summary>
Module ModMitMeisai

    ' Row categories of the line dialog, as stored in Category (ModVariable's MITMCAT_*). The
    ' dialog's kinds that no stored category has get numbers above every MITMCAT_* value.
    Public Const EM_CATEGORY_MEISAI As Integer = MITMCAT_NORMAL
    Public Const EM_CATEGORY_UTIWAKE As Integer = MITMCAT_NEBIKI
    Public Const EM_CATEGORY_ZAPPI As Integer = MITMCAT_ZAPPI
    Public Const EM_CATEGORY_ROMU As Integer = MITMCAT_ROMUHI
    Public Const EM_CATEGORY_SURYO As Integer = 101
    Public Const EM_CATEGORY_KAZU As Integer = 102
    Public Const EM_CATEGORY_HENKO As Integer = 103
    Public Const EM_CATEGORY_PAGE As Integer = 104
    Public Const EM_CATEGORY_COMMENT As Integer = 105
    Public Const EM_CATEGORY_KEISEN As Integer = 106
    Public Const EM_CATEGORY_KARA As Integer = 107

    Public Enum FontSetting As Integer
        MEISHO = FNTMEIID_MEISHO
        KIKAKU = FNTMEIID_KIKAKU
        UNIT = FNTMEIID_UNIT
        SURYO = FNTMEIID_NUM
        TANKA = FNTMEIID_TANKA
        KINGAKU = FNTMEIID_KINGAKU
        BIKO = FNTMEIID_BIKO
    End Enum

    ''' <summary>
    ''' The Format column is six integers separated by commas:
    ''' "hidden,quantity digits,unit price digits,align,discount,sundry rate", hidden being 1 or 0,
    ''' e.g. "0,2,0,0,3,5". The discount is the power of ten the total is rounded down to (1 十円未満
    ''' .. 8 壱億円未満, 9 amount typed). An empty string gives the defaults: not hidden, 0 digits,
    ''' align 0, discount 3, rate 0. Any other string that is not six integers returns False, with
    ''' the defaults set.
    ''' </summary>
    Public Function GetMitMeisaiEnv(ByVal szFormat As String, ByRef bHidden As Boolean, ByRef iNumKeta As Integer, _
                                    ByRef iTankaKeta As Integer, ByRef iAlign As Integer, ByRef iNebiki As Integer, _
                                    ByRef iZappiRate As Integer) As Boolean
        Dim szItem() As String
        Dim iVal(5) As Integer

        bHidden = False
        iNumKeta = 0
        iTankaKeta = 0
        iAlign = 0
        iNebiki = 3
        iZappiRate = 0
        If szFormat Is Nothing OrElse szFormat.Length = 0 Then Return True

        szItem = szFormat.Split(","c)
        If szItem.Length <> 6 Then Return False
        For i As Integer = 0 To 5
            If Integer.TryParse(szItem(i), iVal(i)) = False Then Return False
        Next
        bHidden = (iVal(0) <> 0)
        iNumKeta = iVal(1)
        iTankaKeta = iVal(2)
        iAlign = iVal(3)
        iNebiki = iVal(4)
        iZappiRate = iVal(5)
        Return True
    End Function

    Public Sub SetMitMeisaiEnv(ByVal bHidden As Boolean, ByVal iNumKeta As Integer, ByVal iTankaKeta As Integer, _
                               ByVal iAlign As Integer, ByVal iNebiki As Integer, ByVal iZappiRate As Integer, _
                               ByRef szFormat As String)
        szFormat = Get1or0FromTrueOrFalse(bHidden) & "," & iNumKeta & "," & iTankaKeta & "," & _
                   iAlign & "," & iNebiki & "," & iZappiRate
    End Sub

    Public Sub SetNebikiFormatString(ByRef szFormat As String, ByVal iNebiki As Integer)
        Dim bHidden As Boolean, iNumKeta, iTankaKeta, iAlign, iOld, iZappiRate As Integer
        GetMitMeisaiEnv(szFormat, bHidden, iNumKeta, iTankaKeta, iAlign, iOld, iZappiRate)
        SetMitMeisaiEnv(bHidden, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate, szFormat)
    End Sub

    Public Sub SetZappiFormatString(ByRef szFormat As String, ByVal iZappiRate As Integer)
        Dim bHidden As Boolean, iNumKeta, iTankaKeta, iAlign, iNebiki, iOld As Integer
        GetMitMeisaiEnv(szFormat, bHidden, iNumKeta, iTankaKeta, iAlign, iNebiki, iOld)
        SetMitMeisaiEnv(bHidden, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate, szFormat)
    End Sub

    Public Sub SetKetaFormatString(ByRef szFormat As String, ByVal iNumKeta As Integer, ByVal iTankaKeta As Integer)
        Dim bHidden As Boolean, iOldNum, iOldTanka, iAlign, iNebiki, iZappiRate As Integer
        GetMitMeisaiEnv(szFormat, bHidden, iOldNum, iOldTanka, iAlign, iNebiki, iZappiRate)
        SetMitMeisaiEnv(bHidden, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate, szFormat)
    End Sub

    Public Sub SetHiddenFormatString(ByRef szFormat As String, ByVal bHidden As Boolean)
        Dim bOld As Boolean, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate As Integer
        GetMitMeisaiEnv(szFormat, bOld, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate)
        SetMitMeisaiEnv(bHidden, iNumKeta, iTankaKeta, iAlign, iNebiki, iZappiRate, szFormat)
    End Sub

    ''' <summary>
    ''' The part of cKingaku below 10 ^ iNebiki, e.g. 1,234,567 with 3 gives 567. The caller
    ''' subtracts it.
    ''' </summary>
    Public Function GetNebikiKingaku(ByVal cKingaku As Decimal, ByVal iNebiki As Integer) As Decimal
        Dim cUnit As Decimal = CDec(10 ^ iNebiki)
        Return cKingaku - Int(cKingaku / cUnit) * cUnit
    End Function

    ''' <summary>
    ''' Reads one column of the tblMeisaiTmp row with this ID; Nothing when there is none.
    ''' </summary>
    Private Function GetMeisaiTmpValue(ByVal iMeisaiID As Integer, ByVal szColumn As String) As Object
        Dim oValue As Object = Nothing
        Dim cnn As SqlConnection = Nothing
        Dim rd As SqlDataReader = Nothing
        Try
            cnn = New SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlCommand("SELECT " & szColumn & " FROM tblMeisaiTmp WHERE ID = @ID", cnn)
            cmd.Parameters.AddWithValue("@ID", iMeisaiID)
            cnn.Open()
            rd = cmd.ExecuteReader
            If rd.Read Then oValue = rd(0)
            rd.Close()
            cnn.Close()
        Catch ex As Exception
        Finally
            If rd IsNot Nothing Then rd.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
        Return oValue
    End Function

    Public Function GetCategoryFromMeisaiID(ByVal iMeisaiID As Integer) As Integer
        Return Nz(GetMeisaiTmpValue(iMeisaiID, "Category") & "")
    End Function

    Public Function GetAlignFromMeisaiID(ByVal iMeisaiID As Integer) As Integer
        Return Nz(GetMeisaiTmpValue(iMeisaiID, "Align") & "")
    End Function

    ''' <summary>
    ''' The man-days of a detail row: its estimate and cost 歩掛 times its estimate and cost
    ''' quantity. NULLs count as 0.
    ''' </summary>
    Public Sub GetBugake(ByVal iMeisaiID As Integer, ByRef cMit As Decimal, ByRef cGen As Decimal)
        cMit = 0
        cGen = 0
        Dim cnn As SqlConnection = Nothing
        Dim rd As SqlDataReader = Nothing
        Try
            cnn = New SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlCommand("SELECT RomuMitBugake, RomuGenBugake, MitNum, GenNum FROM tblMeisaiTmp WHERE ID = @ID", cnn)
            cmd.Parameters.AddWithValue("@ID", iMeisaiID)
            cnn.Open()
            rd = cmd.ExecuteReader
            If rd.Read Then
                cMit = GetKingaku(rd("RomuMitBugake")) * GetKingaku(rd("MitNum"))
                cGen = GetKingaku(rd("RomuGenBugake")) * GetKingaku(rd("GenNum"))
            End If
            rd.Close()
            cnn.Close()
        Catch ex As Exception
        Finally
            If rd IsNot Nothing Then rd.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Private Sub ExecuteMitID(ByVal szSQL As String, ByVal bServer As Boolean, ByVal iMitID As Integer, Optional ByVal iNewMitID As Integer = 0)
        Dim cnn As SqlConnection = Nothing
        Try
            cnn = New SqlConnection(GetCnStringMitumori(bServer))
            Dim cmd As New SqlCommand(szSQL, cnn)
            cmd.Parameters.AddWithValue("@MitID", iMitID)
            cmd.Parameters.AddWithValue("@NewMitID", iNewMitID)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()
        Catch ex As Exception
            MsgBox("明細テーブルの更新に失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Public Sub DeleteMitMeisaiTmp(ByVal iMitID As Integer)
        ExecuteMitID("DELETE FROM tblMeisaiTmp WHERE MitID = @MitID", True, iMitID)
    End Sub

    Public Sub ClearMitMeisaiTmpTable(ByVal iMitID As Integer)
        DeleteMitMeisaiTmp(iMitID)
    End Sub

    Public Sub DeleteMitMeisai(ByVal iMitID As Integer)
        ExecuteMitID("DELETE FROM t_MitMeisai WHERE MitID = @MitID", bgServer, iMitID)
    End Sub

    Public Sub UpdateMitMeisaiTmpMitID(ByVal iOldMitID As Integer, ByVal iNewMitID As Integer)
        ExecuteMitID("UPDATE tblMeisaiTmp SET MitID = @NewMitID WHERE MitID = @MitID", True, iOldMitID, iNewMitID)
    End Sub

    ''' <summary>
    ''' Gives every font column still empty or NULL on this estimate's rows the default font (numbers right
    ''' aligned), so that CopyMitMeisaiData can copy them.
    ''' </summary>
    Public Sub UpdateFontSetting(ByVal iMitID As Integer)
        Dim szColumn() As String = {"MeishoFont", "KikakuFont", "UnitFont", "MitNumFont", "MitTankaFont", "MitKingakuFont", "TekiyoFont"}
        For Each szCol As String In szColumn
            ExecuteFont("UPDATE tblMeisaiTmp SET " & szCol & " = @Font WHERE MitID = @MitID AND (" & szCol & " IS NULL OR " & szCol & " = '')", _
                        iMitID, GetDefaultFont(szCol.StartsWith("Mit")))
        Next
    End Sub

    Private Function GetDefaultFont(ByVal bRight As Boolean) As String
        Dim szFont As String = ""
        PackFontInf(cgDefFontName, "標準", CStr(FONTSIZEDEF), IIf(bRight, "右寄せ", "左寄せ"), False, szFont)
        Return szFont
    End Function

    Private Sub ExecuteFont(ByVal szSQL As String, ByVal iMitID As Integer, ByVal szFont As String)
        Dim cnn As SqlConnection = Nothing
        Try
            cnn = New SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlCommand(szSQL, cnn)
            cmd.Parameters.AddWithValue("@MitID", iMitID)
            cmd.Parameters.AddWithValue("@Font", szFont)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()
        Catch ex As Exception
            MsgBox("UpdateFontSetting() Error", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The columns a t_MitMeisai row and its tblMeisaiTmp pair share (t_MitMeisai's No is RowNo).
    ''' </summary>
    Private ReadOnly szgMeisaiColumn() As String = { _
        "LayNo1", "LayNo2", "LayNo3", "LayNo4", "LayNo5", "LayNo6", "LayNo", "NoInLay", "Category", "Align", _
        "Meisho", "MeishoFont", "Kikaku", "KikakuFont", "Unit", "UnitFont", "MitNum", "MitNumFont", _
        "MitTanka", "MitTankaFont", "MitKingaku", "MitKingakuFont", "GenNum", "GenTanka", "GenKingaku", _
        "RomuMitTanka", "RomuGenTanka", "RomuMitBugake", "RomuGenBugake", "RomuMitKingaku", "RomuGenKingaku", _
        "RomuAddMitTanka", "RomuAddGenTanka", "RomuAddMitBugake", "RomuAddGenBugake", "RomuAddMitKingaku", _
        "RomuAddGenKingaku", "Format", "Arari", "ArariRitu", "Tekiyo", "TekiyoFont"}

    ''' <summary>
    ''' Inserts one tblMeisaiTmp row; the columns not in oValue stay NULL.
    ''' </summary>
    Private Sub InsertMeisaiTmpRow(ByVal cnn As SqlConnection, ByVal iMitID As Integer, ByVal iRowCat As Integer, _
                                   ByVal iRowNo As Integer, ByVal oValue As Dictionary(Of String, Object))
        Dim szSQL As String = "INSERT INTO tblMeisaiTmp (MitID, RowCat, RowNo"
        Dim szValues As String = ") VALUES (@MitID, @RowCat, @RowNo"
        Dim cmd As New SqlCommand()
        For Each szCol As String In oValue.Keys
            szSQL = szSQL & ", " & szCol
            szValues = szValues & ", @" & szCol
            cmd.Parameters.AddWithValue("@" & szCol, oValue(szCol))
        Next
        cmd.Parameters.AddWithValue("@MitID", iMitID)
        cmd.Parameters.AddWithValue("@RowCat", iRowCat)
        cmd.Parameters.AddWithValue("@RowNo", iRowNo)
        cmd.CommandText = szSQL & szValues & ")"
        cmd.Connection = cnn
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The reverse of CopyMitMeisaiData: each t_MitMeisai row of the estimate, in No order, becomes
    ''' its RowCat 1 row (all columns) and its RowCat 2 row (the cost values in the Mit* columns,
    ''' the margin rate in Arari, no texts).
    ''' </summary>
    Public Sub CopyTableFromMitMeisai(ByVal iMitID As Integer)
        Dim dt As DataTable
        Dim oValue As Dictionary(Of String, Object)
        Dim cnn As SqlConnection = Nothing
        Try
            Dim cnSrc As New SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlCommand("SELECT * FROM t_MitMeisai WHERE MitID = @MitID ORDER BY No", cnSrc)
            cmd.Parameters.AddWithValue("@MitID", iMitID)
            Dim da As New SqlDataAdapter(cmd)
            dt = New DataTable
            da.Fill(dt)

            cnn = New SqlConnection(GetCnStringMitumori(True))
            cnn.Open()
            For Each dr As DataRow In dt.Rows
                oValue = New Dictionary(Of String, Object)
                For Each szCol As String In szgMeisaiColumn
                    oValue(szCol) = dr(szCol)
                Next
                InsertMeisaiTmpRow(cnn, iMitID, ROWCAT_MIT, CInt(dr("No")), oValue)

                For Each szCol As String In New String() {"Meisho", "Kikaku", "Unit", "Tekiyo"}
                    oValue(szCol) = ""
                Next
                oValue("MitNum") = dr("GenNum")
                oValue("MitTanka") = dr("GenTanka")
                oValue("MitKingaku") = dr("GenKingaku")
                oValue("Arari") = dr("ArariRitu")
                InsertMeisaiTmpRow(cnn, iMitID, ROWCAT_GEN, CInt(dr("No")), oValue)
            Next
            cnn.Close()
        Catch ex As Exception
            MsgBox("見積明細の読み込みに失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Makes the first lines of a new estimate from frmLayer1's tree: for each node a parent row
    ''' (category 2), then its child nodes' rows, or iNumMeisai empty detail rows (category 1) for a
    ''' node without children, then its total row (category 4, "name　合計"); after them the tax
    ''' rows (categories 5 to 7 at ROWNO_KINGAKUNOTAX..ROWNO_KINGAKUTAX). With bTitleLayer the top
    ''' node is a layer of its own, named szBasho; without it its children are the top layers. The
    ''' rows are made in tblMeisaiTmp and saved to t_MitMeisai as the editor saves them.
    ''' bEstimate is not used.
    ''' </summary>
    Public Sub SetMitMeisaiInitData(ByVal iMitID As Integer, ByVal bTitleLayer As Boolean, ByVal szBasho As String, _
                                    ByVal iNumMeisai As Integer, ByVal bEstimate As Boolean)
        Dim iRowNo As Integer = 0
        Dim iLayNo(6) As Integer
        Dim cnn As SqlConnection = Nothing
        Try
            cnn = New SqlConnection(GetCnStringMitumori(True))
            cnn.Open()
            For Each nd As TreeNode In frmLayer1.tv1.Nodes
                If bTitleLayer Then
                    AddInitLayer(cnn, iMitID, nd, szBasho, 1, iNumMeisai, iRowNo, iLayNo)
                Else
                    For Each ndChild As TreeNode In nd.Nodes
                        AddInitLayer(cnn, iMitID, ndChild, ndChild.Text, 1, iNumMeisai, iRowNo, iLayNo)
                    Next
                End If
            Next
            AddInitRow(cnn, iMitID, ROWNO_KINGAKUNOTAX, MITMCAT_KINGAKUNOTAX, MITMALN_CENTER, GetMeishoFromCategory(MITMCAT_KINGAKUNOTAX), 1, iLayNo)
            AddInitRow(cnn, iMitID, ROWNO_TAX, MITMCAT_TAX, MITMALN_CENTER, GetMeishoFromCategory(MITMCAT_TAX), 1, iLayNo)
            AddInitRow(cnn, iMitID, ROWNO_KINGAKUTAX, MITMCAT_KINGAKUTAX, MITMALN_CENTER, GetMeishoFromCategory(MITMCAT_KINGAKUTAX), 1, iLayNo)
            cnn.Close()
        Catch ex As Exception
            MsgBox("見積明細の作成に失敗しました", MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
        UpdateFontSetting(iMitID)
        DeleteMitMeisai(iMitID)
        CopyMitMeisaiData(iMitID)
        DeleteMitMeisaiTmp(iMitID)
    End Sub

    Private Sub AddInitLayer(ByVal cnn As SqlConnection, ByVal iMitID As Integer, ByVal nd As TreeNode, ByVal szName As String, _
                             ByVal iLayer As Integer, ByVal iNumMeisai As Integer, ByRef iRowNo As Integer, ByVal iLayNo() As Integer)
        iRowNo = iRowNo + 1
        AddInitRow(cnn, iMitID, iRowNo, MITMCAT_OYA, MITMALN_LEFT, szName, iLayer, iLayNo)
        If nd.Nodes.Count > 0 Then
            For Each ndChild As TreeNode In nd.Nodes
                AddInitLayer(cnn, iMitID, ndChild, ndChild.Text, iLayer + 1, iNumMeisai, iRowNo, iLayNo)
            Next
        Else
            For i As Integer = 1 To iNumMeisai
                iRowNo = iRowNo + 1
                AddInitRow(cnn, iMitID, iRowNo, MITMCAT_NORMAL, MITMALN_LEFT, "", iLayer + 1, iLayNo)
            Next
        End If
        iRowNo = iRowNo + 1
        AddInitRow(cnn, iMitID, iRowNo, MITMCAT_GOUKEI, MITMALN_CENTER, szName & "　合計", iLayer + 1, iLayNo)
    End Sub

    ''' <summary>
    ''' Adds one pair of rows at layer depth iLayer, numbering it within its layer the way the
    ''' editor's ResetLayNo16 does (iLayNo holds the running numbers of depths 1 to 6).
    ''' </summary>
    Private Sub AddInitRow(ByVal cnn As SqlConnection, ByVal iMitID As Integer, ByVal iRowNo As Integer, ByVal iCategory As Integer, _
                           ByVal iAlign As Integer, ByVal szMeisho As String, ByVal iLayer As Integer, ByVal iLayNo() As Integer)
        Dim oValue As New Dictionary(Of String, Object)
        Dim iDepth As Integer = Math.Min(iLayer, 6)
        iLayNo(iDepth) = iLayNo(iDepth) + 1
        For i As Integer = iDepth + 1 To 6
            iLayNo(i) = 0
        Next
        For i As Integer = 1 To 6
            oValue("LayNo" & i) = iLayNo(i)
        Next
        oValue("LayNo") = iLayer
        oValue("NoInLay") = iLayNo(iDepth)
        oValue("Category") = iCategory
        oValue("Align") = iAlign
        oValue("Meisho") = If(bgSetShiftAuto AndAlso szMeisho.Length > 0, GetSpaceStringFromLayNo(iLayer) & szMeisho, szMeisho)
        oValue("Kikaku") = ""
        oValue("Unit") = ""
        oValue("Format") = ""
        oValue("Tekiyo") = ""
        ' A parent row's amount is its children's sum times its own quantity, 1 here.
        If iCategory = MITMCAT_OYA Then
            oValue("MitNum") = 1
            oValue("GenNum") = 1
        End If
        InsertMeisaiTmpRow(cnn, iMitID, ROWCAT_MIT, iRowNo, oValue)
        oValue("Meisho") = ""
        InsertMeisaiTmpRow(cnn, iMitID, ROWCAT_GEN, iRowNo, oValue)
    End Sub

End Module
