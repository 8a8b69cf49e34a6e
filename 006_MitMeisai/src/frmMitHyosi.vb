''' <summary>
''' Loads one record of t_tMitumori by ID into text boxes, combos, date pickers and many shared
''' global variables (tax, totals, print and numbering settings), lets the user edit it, and writes
''' it back as a single UPDATE. ResetAll drives the load: it applies the stored window position,
''' fills the office and staff combos, loads the record, and then builds the addressee combo around
''' the record's OrderID. Only after that does it set bgmInitEnd, so the edit handlers start marking
''' the form dirty through 変更あり, which also tells the owning frmMitMeisai. Picking an addressee maps
''' the combo index to an ID through igmOrdIDLst and copies that master row into the addressee
''' fields. Closing saves only when something changed, then stores the window settings.
''' </summary>
Public Class frmMitHyosi

    ''' <summary>
    ''' False while ResetAll is filling the controls. Every handler that calls 変更あり checks it first,
    ''' so filling the controls in code never marks the record as edited and never starts the
    ''' addressee lookup.
    ''' </summary>
    Private bgmInitEnd As Boolean = False
    ''' <summary>
    ''' Set only through 変更あり. FormClosing saves only when it is True. ResetAll clears it, so
    ''' reusing the form for another record starts clean.
    ''' </summary>
    Private bgmChgFlag As Boolean = False
    ''' <summary>
    ''' ID of the record being edited. DispHyosiData reads this row and UpdateRecordExHyo uses it in
    ''' its WHERE clause, so it must be set before either one runs.
    ''' </summary>
    Friend igmMitID As Integer = 0
    ''' <summary>
    ''' Owning detail form, taken from ResetAll. 変更あり forwards the dirty state to it, so ResetAll
    ''' must run before any handler fires with bgmInitEnd True.
    ''' </summary>
    Private frmgMitMeisai As frmMitMeisai

    ''' <summary>
    ''' Set from the record's OrderID by DispHyosiData and changed when the user picks another
    ''' addressee. It is written back as OrderID on save. A value of 0 corresponds to the
    ''' placeholder entry at combo index 0.
    ''' </summary>
    Public igmOrdID As Integer = 0  '宛名コンボボックスの現在選択中のID（非表示）
    
    ''' <summary>
    ''' Cap on addressee combo entries. Both fill methods stop once the running index reaches this
    ''' value, so at most 999 names follow the placeholder at index 0.
    ''' </summary>
    Const iMaxNumOrd As Integer = 1000
    ''' <summary>
    ''' Parallel to cmbAtena.Items: entry i holds the t_MasOrder ID of combo item i, and entry 0 is
    ''' always 0 for the placeholder. The upper bound is iMaxNumOrd, which gives 1001 slots, more
    ''' than the fill loops ever use.
    ''' </summary>
    Private igmOrdIDLst(iMaxNumOrd) As Integer  '宛名コンボボックスの順番に対応したインデックスを格納

    ''' <summary>
    ''' Prepares the form for record iMitID. The order of steps matters: DispHyosiData sets igmOrdID
    ''' from the record, and SetCmbAtena needs that ID to select the matching addressee. bgmInitEnd
    ''' stays False until the end, so none of the control events raised while loading count as
    ''' edits.
    ''' </summary>
    Public Sub ResetAll(ByVal frm1 As frmMitMeisai, ByVal iMitID As Integer)

        'メンバー変数再設定
        bgmInitEnd = False
        ' Cleared so that edits to a previously shown record do not cause a save when this record
        ' is closed.
        bgmChgFlag = False
        frmgMitMeisai = frm1
        igmMitID = iMitID

        'Xml前回値読込
        ReadMitHyosiXml()

        '位置復元
        Me.Left = igHyosiLeft
        ' The globals igHyosiLeft and igHyosiTop are applied after ReadMitHyosiXml runs.
        ' FormClosing writes the settings back through WriteMitHyosiXml.
        Me.Top = igHyosiTop

        '営業所・担当者コンボボックス設定
        SetCmbEigyo()
        ' Both lists are refilled before DispHyosiData assigns the record's office and staff text
        ' to these combos.
        SetCmbTanto()

        '全てのコントロールの最大文字数設定
        SetMaxLength()

        '全てのコントロールにデータ表示
        DispHyosiData(igmMitID)

        '宛名コンボボックス再セット
        SetCmbAtena(igmOrdID)

        ' Edits are tracked only from this point. The SelectedIndex set by SetCmbAtena above was
        ' ignored by cmbAtena_SelectedIndexChanged, so the addressee fields keep the values stored
        ' in the record instead of being reloaded from the master table.
        bgmInitEnd = True

    End Sub

    ''' <summary>
    ''' Stores the dirty state locally. Only True is forwarded to frmgMitMeisai, so passing False
    ''' clears this form's flag without telling the owner.
    ''' </summary>
    Public Sub 変更あり(ByVal bFlag As Boolean)
        
        bgmChgFlag = bFlag
        If bFlag Then
            frmgMitMeisai.変更あり(True)
        End If
    
    End Sub

    ''' <summary>
    ''' Chooses how to fill the addressee combo so that iDispID can be shown even though the list
    ''' stops at 999 names. If the master table holds at least iMaxNumOrd rows, the wanted entry
    ''' might lie past the cap, so it is placed first when it exists. Otherwise, or when it does not
    ''' exist, the list is filled from the top in szOrderNo order.
    ''' </summary>
    Public Sub SetCmbAtena(ByVal iDispID As Integer)
        If GetNumAtena() >= iMaxNumOrd Then
            '登録件数が上限を超える場合,ID前後を優先的に表示
            If IsExistAtena(iDispID) Then   'ID数値有の場合
                ' Example: with 1500 master rows and ID 42 sorted 1200th, a top-down fill would
                ' stop before reaching it. Here ID 42 goes to index 1 and the first 998 other rows
                ' follow it.
                SetCmbAtena選択宛名から(iDispID)   'IDにより表示位置決定
            Else
                'ID数値無の場合
                SetCmbAtena先頭から(iDispID)    '先頭表示
            End If

        Else
            ' With fewer than 1000 rows every row fits in indexes 1 to 999, so the top-down fill
            ' reaches iDispID whenever it exists.
            SetCmbAtena先頭から(iDispID)   'IDにより表示位置決定
        End If
    End Sub

    ''' <summary>
    ''' Builds the combo as placeholder, then row iID at index 1, then the other rows in szOrderNo
    ''' order until the cap is reached. It uses two separate queries on separate connections and
    ''' selects index 1 when iID was found.
    ''' </summary>
    Public Sub SetCmbAtena選択宛名から(ByVal iID As Integer)

        Dim szSel As String                     'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim iIndex As Integer = 0
        Dim iSelIndex As Integer = 0

        ' iID is an Integer, so the concatenated statement carries only a number.
        szSel = "SELECT ID, Name FROM t_MasOrder WHERE ID = " & iID.ToString

        'コンボの項目クリア
        cmbAtena.Items.Clear()

        '先頭には"選択されていません"を表示
        cmbAtena.Items.Add("選択されていません")
        ' Index 0 is the placeholder, so choosing it later yields ID 0.
        igmOrdIDLst(0) = 0  '先頭はID無し（詳しくは選択されていませんの項目）
        iIndex = 1

        '選択された宛名に該当するデータを取得
        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()
            ' When the row exists, its name takes index 1 and iSelIndex points at it. If it does
            ' not exist, iSelIndex stays 0 and the placeholder is selected at the end.
            If myReader.Read Then
                cmbAtena.Items.Add(myReader("name"))    'ネイムをコンボボックスに追加
                igmOrdIDLst(iIndex) = myReader("id")       'インデックスに対応したIDを格納

                'プルダウンでSelectedIndexにより選択された項目に表示される位置決定
                iSelIndex = 1
                iIndex = iIndex + 1
            End If

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("SetCmbAtena選択宛名から() Error" & ex.Message.ToString, vbInformation)
            ' Leaves the method with whatever items were added so far and without setting
            ' SelectedIndex.
            Exit Sub
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

        ' Reads the whole table again in display order. The loop below skips the row already
        ' placed at index 1.
        szSel = "SELECT ID, Name FROM t_MasOrder ORDER BY szOrderNo"  'ソート順設定
        
        '該当IDのレコード以外を全て取得
        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()
            While myReader.Read
                ' Skips the row already added above, so the chosen addressee does not appear
                ' twice.
                If myReader("id") <> iID Then   '上記で取得済みのレコードは取得しない

                    cmbAtena.Items.Add(myReader("name"))    'ネイムをコンボボックスに追加
                    igmOrdIDLst(iIndex) = myReader("id")       'インデックスに対応したIDを格納
                    iIndex = iIndex + 1

                    ' Counting the placeholder and the chosen row, this adds at most 998 more
                    ' names, so the index never passes 999.
                    If (iIndex >= iMaxNumOrd) Then Exit While   '上限数に達したら終了
                End If
            End While

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("SetCmbAtena選択宛名から() Error" & ex.Message.ToString, vbInformation)
            Exit Sub
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

        ' Selects 1 when the row was found and 0 (the placeholder) otherwise.
        cmbAtena.SelectedIndex = iSelIndex  '宛名の表示位置決定
    End Sub

    ''' <summary>
    ''' Returns True when a t_MasOrder row with this ID exists. If the query throws, a message is
    ''' shown and the function returns the Boolean default False, so SetCmbAtena falls back to the
    ''' top-down fill.
    ''' </summary>
    Private Function IsExistAtena(ByVal iID As Integer) As Boolean

        Dim szSel As String                     'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim iInsertChk As Integer = 0

        ' Only the existence of a row matters, so only ID is selected.
        szSel = "SELECT ID FROM t_MasOrder WHERE ID = " & iID.ToString

        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()
            If myReader.Read Then
                IsExistAtena = True
            Else
                IsExistAtena = False
            End If

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("IsExistAtena() Error" & ex.Message.ToString, vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Fills the combo from the top of t_MasOrder in szOrderNo order, remembering the combo index
    ''' whose ID equals iDispID. If that ID is absent or lies beyond the first 999 rows, iDispIndex
    ''' stays 0 and the placeholder is selected.
    ''' </summary>
    Public Sub SetCmbAtena先頭から(ByVal iDispID As Integer)

        Dim szSel As String                 'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim iIndex As Integer = 0
        Dim iDispIndex As Integer = 0

        'レコード取得
        szSel = "SELECT ID, Name FROM t_MasOrder ORDER BY szOrderNo"  'ソート順は宛名テーブル準拠
        
        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()

            'コンボの項目クリア
            cmbAtena.Items.Clear()

            '先頭には"選択されていません"を表示
            cmbAtena.Items.Add("選択されていません")
            iIndex = 1

            While myReader.Read

                cmbAtena.Items.Add(myReader("name"))    'ネイムをコンボボックスに追加
                igmOrdIDLst(iIndex) = myReader("id")       'インデックスに対応したIDを格納
                
                'プルダウンでSelectedIndexにより選択された項目に表示される位置決定
                If myReader("id") = iDispID Then
                    iDispIndex = iIndex
                End If

                iIndex = iIndex + 1
                ' Stops after index 999, which keeps igmOrdIDLst writes within its bounds.
                If (iIndex >= iMaxNumOrd) Then Exit While   '上限数に達したら終了
            End While

            myReader.Close()
            cn.Close()

            ' When this runs with bgmInitEnd already True, a changed selection raises
            ' cmbAtena_SelectedIndexChanged. That handler reloads the addressee fields from the
            ' master row and marks the form changed.
            cmbAtena.SelectedIndex = iDispIndex '宛名の表示位置決定
        Catch ex As Exception
            MsgBox("SetCmbAtena() Error" & ex.Message.ToString, vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Counts the t_MasOrder rows for SetCmbAtena. On error it shows a message and returns 0, which
    ''' leads to the top-down fill.
    ''' </summary>
    Private Function GetNumAtena() As Integer

        Dim szSel As String                     'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim iInsertChk As Integer = 0
        Dim iAtenaNum As Integer = 0

        szSel = "SELECT COUNT(ID) AS iNum FROM t_MasOrder"

        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()
            If myReader.Read Then
                ' COUNT always returns one row, so the Else branch only keeps the default.
                iAtenaNum = myReader("iNum")
            Else
                iAtenaNum = 0
            End If

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("GetNumAtena() Error" & ex.Message.ToString, vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

        Return iAtenaNum
    End Function

    ''' <summary>
    ''' Fills cmbEigyo with office names from t_MasEigyosho ordered by No. No IDs are kept: the
    ''' record stores cmbEigyo.Text, which DispHyosiData loads and UpdateRecordExHyo saves.
    ''' </summary>
    Private Sub SetCmbEigyo()

        Dim szSel As String                     'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing

        'レコード取得
        szSel = "SELECT * FROM t_MasEigyosho ORDER BY No"

        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()
            ' Cleared after the reader opened, so a failed connection leaves the old items.
            cmbEigyo.Items.Clear()

            While myReader.Read
                cmbEigyo.Items.Add(myReader("name"))    'ネイムをコンボボックスに追加
            End While

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("SetCmbEigyo() Error", vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbTanto with names from t_MasEmploy ordered by No. As with the office combo, only the
    ''' text is saved, not an index or ID.
    ''' </summary>
    Private Sub SetCmbTanto()
        Dim szSel As String                     'SQLステートメント
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing

        'レコード取得
        szSel = "SELECT * FROM t_MasEmploy ORDER BY No"

        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()

            cmbTanto.Items.Clear()

            While myReader.Read
                cmbTanto.Items.Add(myReader("name"))    'ネイムをコンボボックスに追加
            End While

            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("SetCmbEigyo() Error", vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the shared totals (with and without tax, tax, gross profit, profit rate, area, and the
    ''' unit price stored in cgTuboTanka) in their text boxes. DispHyosiData calls it right after
    ''' loading those globals from the record.
    ''' </summary>
    Public Sub 合計等表示更新()

        'ラベルなどに表示
        txtKingakuTax.Text = DispNum(cgGoukeiTax)
        txtKingakuNoTax.Text = DispNum(cgGoukeiNoTax)
        txtTax.Text = DispNum(cgTax)
        txtArari.Text = DispNum(cgGoukeiArari)
        ' The rate passes 2 and the area passes 1 as the second argument of DispNumKeta, unlike
        ' the other values, which use DispNum.
        txtArariRitu.Text = DispNumKeta(dgGoukeiArariRitu, 2)
        txtMenseki.Text = DispNumKeta(cgMenseki, 1)
        ' Same value that txtMenseki_TextChanged recomputes and redisplays when the area is
        ' edited.
        txtTuboTanka.Text = DispNum(cgTuboTanka)

    End Sub

    ''' <summary>
    ''' The limits match the lengths that UpdateRecordExHyo gives AddStrParam for the same fields,
    ''' so typed text fits what is saved. MaxLength limits only typing: text set in code, as in
    ''' DispHyosiData or SetAtenaFromID, can be longer and is cut down by AddStrParam on save.
    ''' </summary>
    Private Sub SetMaxLength()

        txtFileInfo.MaxLength = 100
        txtNo.MaxLength = 20
        txtAtena.MaxLength = 100
        txtAtena.MaxLength = 100
        txtAtenaYubin.MaxLength = 20
        txtAtenaAdr.MaxLength = 100
        txtAtenaEigyo.MaxLength = 100
        txtAtenaTanto.MaxLength = 20
        cmbKeisho.MaxLength = 10
        txtKenmei.MaxLength = 100
        txtBasho.MaxLength = 100
        txtGaiyo.MaxLength = 100
        txtNoki.MaxLength = 100
        txtJyoken.MaxLength = 200
        txtYuko.MaxLength = 100
        txtCorp.MaxLength = 100
        cmbEigyo.MaxLength = 100
        txtYubin.MaxLength = 10
        txtAdr.MaxLength = 100
        txtTel.MaxLength = 20
        txtFax.MaxLength = 20
        txtUrl.MaxLength = 50
        txtEmail.MaxLength = 50
        cmbTanto.MaxLength = 20
        txtTantoEmail.MaxLength = 50
        txtTantoTel.MaxLength = 20
        txtTantoFax.MaxLength = 20

        ' The six Koza fields and Biko follow the same rule: 100 characters each, and 200 for
        ' Biko.
        txtKoza1.MaxLength = 100
        txtKoza2.MaxLength = 100
        txtKoza3.MaxLength = 100
        txtKoza4.MaxLength = 100
        txtKoza5.MaxLength = 100
        txtKoza6.MaxLength = 100
        txtBiko.MaxLength = 200

    End Sub

    ''' <summary>
    ''' Reads row iMitID of t_tMitumori and copies it into the controls and many shared globals,
    ''' which UpdateRecordExHyo later writes back unchanged. If no row matches, nothing is changed.
    ''' An exception stops the copying partway, leaving earlier fields filled, and shows a message.
    ''' </summary>
    Private Sub DispHyosiData(ByVal iMitID As Integer)
        Dim szSel As String
        szSel = "SELECT * FROM t_tMitumori WHERE ID=" & iMitID
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            ' This read always passes True to GetCnStringMitumori, while the combo fillers and
            ' SaveHyosiData pass bgServer.
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(True))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()

            If myReader.Read Then

                ' These columns are read straight into Text. A DBNull here cannot convert to
                ' String, so it raises an exception that ends loading at that field and goes to
                ' the Catch.
                txtFileInfo.Text = myReader("FileInfo")
                txtNo.Text = myReader("No")
                ' A null date blanks the picker and shows an underscore placeholder format. A set
                ' date uses the format from FrmtJPCalender. dtSeikyu is handled the same way
                ' below.
                dtMitu.Format = DateTimePickerFormat.Custom
                If Not myReader("Date") Is System.DBNull.Value Then
                    dtMitu.Value = myReader("Date")
                    dtMitu.CustomFormat = FrmtJPCalender(myReader("Date"))
                Else
                    dtMitu.Text = ""
                    dtMitu.CustomFormat = "______年____月____日"
                End If
                ' Tax settings and totals go into globals rather than controls. 合計等表示更新 displays
                ' them, and the save path writes the same globals back.
                bgKoji = myReader("KojiYosiki")
                igTaxKubun = myReader("TaxKubun")
                igTaxRate = myReader("TaxRate")
                igTaxDecimal = myReader("TaxDecimal")
                igHasuDecimal = myReader("HasuDecimal")
                cgGoukeiTax = myReader("kingakutax")
                cgGoukeiNoTax = myReader("kingaku")
                cgTax = myReader("tax")
                cgGoukeiArari = myReader("Arari")
                dgGoukeiArariRitu = myReader("ArariRitu")
                cgMenseki = myReader("Menseki")
                cgTuboTanka = myReader("TuboTanka")
                合計等表示更新()

                ' Needed by SetCmbAtena, which ResetAll calls right after this method, to select
                ' the matching addressee.
                igmOrdID = myReader("OrderID")
                txtAtena.Text = myReader("Atena")
                cmbKeisho.Text = myReader("Keisho")
                txtAtenaYubin.Text = myReader("AtesakiYubin")
                txtAtenaAdr.Text = myReader("AtesakiAdr")
                txtAtenaEigyo.Text = myReader("AtesakiEigyo")
                txtAtenaTanto.Text = myReader("AtesakiTanto")
                txtKenmei.Text = myReader("Kenmei")
                txtBasho.Text = myReader("Basho")
                txtGaiyo.Text = myReader("Gaiyo")
                txtNoki.Text = myReader("KojiKikan")
                txtJyoken.Text = myReader("Jyoken")
                txtYuko.Text = myReader("YukoKikanStr")
                txtCorp.Text = myReader("Corp")
                cmbEigyo.Text = myReader("Eigyosho")
                txtYubin.Text = myReader("Yubin")
                txtAdr.Text = myReader("Address")
                txtTel.Text = myReader("Tel")
                txtFax.Text = myReader("Fax")
                txtUrl.Text = myReader("URL")
                txtEmail.Text = myReader("Email")
                cmbTanto.Text = myReader("Tanto")
                txtTantoTel.Text = myReader("TantoTel")
                txtTantoFax.Text = myReader("TantoFax")
                txtTantoEmail.Text = myReader("TantoEmail")
                txtKoza1.Text = myReader("Koza1")
                txtKoza2.Text = myReader("Koza2")
                txtKoza3.Text = myReader("Koza3")
                txtKoza4.Text = myReader("Koza4")
                txtKoza5.Text = myReader("Koza5")
                txtKoza6.Text = myReader("Koza6")

                dtSeikyu.Format = DateTimePickerFormat.Custom
                If Not myReader("dSeikyu") Is System.DBNull.Value Then
                    dtSeikyu.Value = myReader("dSeikyu")
                    dtSeikyu.CustomFormat = FrmtJPCalender(myReader("dSeikyu"))
                Else
                    dtSeikyu.Text = ""
                    dtSeikyu.CustomFormat = "______年____月____日"
                End If
                chkSeiyaku.Checked = myReader("Seiyaku")
                ' Read by ordinal with GetBoolean rather than by implicit conversion. It throws on
                ' a null value, like the other direct reads.
                chkSeikyu.Checked = myReader.GetBoolean(myReader.GetOrdinal("bSeikyu"))
                txtBiko.Text = myReader("Biko")

                ' Print layout, margin, formatting and row-numbering settings are kept only in
                ' globals. This form never edits them, but saving writes them back, so the rest of
                ' the program can change them through these globals.
                bgPrnSep12 = myReader("PrnSep")
                bgFontSetInd = myReader("FontSetInd")
                bgSameYosiki = myReader("SameYosiki")
                igPrnLayoutNo1 = myReader("PrnLayout1")
                igPrnLayoutNo2 = myReader("PrnLayout2")
                igPrnSize1 = myReader("PrnSize1")
                igPrnSize2 = myReader("PrnSize2")
                igPrnOrientation1 = myReader("PrnOrientation1")
                igPrnOrientation2 = myReader("PrnOrientation2")
                igPrnLM1 = myReader("PrnLM1")
                igPrnTM1 = myReader("PrnTM1")
                igPrnRM1 = myReader("PrnRM1")
                igPrnBM1 = myReader("PrnBM1")
                igPrnLM2 = myReader("PrnLM2")
                igPrnTM2 = myReader("PrnTM2")
                igPrnRM2 = myReader("PrnRM2")
                igPrnBM2 = myReader("PrnBM2")
                szgMinusChar = myReader("MinusChar")
                bgMinusKingakuAka = myReader("MinusKingakuAka")
                igMeishoKikaku = myReader("MeishoKikaku")
                igTankaNo = myReader("TankaNo")
                igGoukeiTaxFmt = myReader("GoukeiTaxFmt")
                igGoukeiKingakuNoTaxFmt = myReader("GoukeiKingakuNoTaxFmt")
                igGoukeiKingakuTaxFmt = myReader("GoukeiKingakuTaxFmt")
                igShiftCount = myReader("ShiftCount")
                igKikakuShiftCount = myReader("KikakuShiftCount")
                igRowNoFmt0 = myReader("RowNo1")
                igRowNoFmt1 = myReader("RowNo2")
                igRowNoFmt2 = myReader("RowNo3")
                igRowNoFmt3 = myReader("RowNo4")
                igRowNoFmt4 = myReader("RowNo5")
                igRowNoFmt5 = myReader("RowNo6")
                bgRowNoAuto = myReader("RowNoAuto")
                bgSetShiftAuto = myReader("SetShiftAuto")
                igExcelYosiki = myReader("ExcelYosiki")
                igExcelNo = myReader("ExcelNo")
                igExcelPageNoFlag = myReader("ExcelPageNoFlag")

                ' Sets the four label captions to match the KojiYosiki flag just loaded.
                SetCaptionKoji(bgKoji)

            End If
            myReader.Close()
            cn.Close()
        Catch ex As Exception
            MsgBox("DispHyosiData() Error", vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Switches the subject, place, summary and period captions between two wordings depending on
    ''' bKoji. Only the labels change; the stored columns stay the same.
    ''' </summary>
    Public Sub SetCaptionKoji(ByVal bKoji As Boolean)
        If bKoji Then
            lblKenmei.Text = "工事件名"
            lblBasho.Text = "工事場所"
            lblGaiyo.Text = "工事概要"
            lblKikan.Text = "工事期間"
        Else
            lblKenmei.Text = "件　　　名"
            lblBasho.Text = "納入場所"
            lblGaiyo.Text = "概　　　要"
            lblKikan.Text = "納入期日"
        End If
    End Sub

    ''' <summary>
    ''' Writes to t_Mitumori through bgServer. FormClosing instead calls UpdateRecordExHyo with
    ''' t_tMitumori and True. bUpdateUpdateDate decides whether UpdateDate is stamped.
    ''' </summary>
    Public Sub SaveHyosiData(ByVal bUpdateUpdateDate As Boolean)
        'DB保存 
        UpdateRecordExHyo("t_Mitumori", bgServer, bUpdateUpdateDate)
    End Sub

    ''' <summary>
    ''' Builds one UPDATE statement for row igmMitID of szTable. User-typed strings are bound as
    ''' NVarChar parameters, cut to their column lengths by AddStrParam. Numbers, booleans and dates
    ''' are concatenated into the SQL text. The connection opens only after the whole command is
    ''' built. On error a message is shown and nothing is rethrown.
    ''' </summary>
    Private Sub UpdateRecordExHyo( _
                  ByVal szTable As String, _
                  ByVal bServer As Boolean, _
                  ByVal bUpdateUpdateDate As Boolean)

        Dim szSql As String
        Dim cn As System.Data.SqlClient.SqlConnection = Nothing

        Try
            cn = _
              New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bServer))
            Dim cm As System.Data.SqlClient.SqlCommand = _
              New System.Data.SqlClient.SqlCommand()
            cm.Connection = cn

            szSql = "UPDATE " & szTable & " SET " &
                    "FileInfo = @FileInfo, "
            ' Each string field adds its SET clause and a matching parameter. SqlClient matches
            ' parameters by name, so the order they are added in does not matter.
            AddStrParam(cm, "@FileInfo", txtFileInfo.Text, 100)

            ' SheetNo is a numeric copy of No. For example, "12" stores No "12" and SheetNo 12,
            ' while "A-3" stores No "A-3" and SheetNo 0.
            If IsNumeric(txtNo.Text) Then
                szSql = szSql & "No = @No, " &
                "SheetNo = @SheetNo, "
                cm.Parameters.Add("@SheetNo", System.Data.SqlDbType.Float).Value = CDbl(txtNo.Text)
            Else
                szSql = szSql & "No = @No, " &
                "SheetNo = 0, "
            End If
            ' Added after the If because both branches reference @No.
            AddStrParam(cm, "@No", txtNo.Text, 20)

            ' The date comes from the picker's Text through GetDateNull, so the displayed text,
            ' not Value, decides what is saved. The result is inserted into the SQL text directly.
            szSql = szSql & "Date = " & GetDateNull(dtMitu.Text) & ", "

            ' Tax settings and totals come from the globals loaded by DispHyosiData or changed
            ' elsewhere. They are converted with ToString and placed in the statement.
            szSql = szSql &
            "KojiYosiki = " & Get1or0FromTrueOrFalse(bgKoji) & ", " &
            "TaxKubun = " & igTaxKubun & ", " &
            "TaxRate = " & igTaxRate & ", " &
            "TaxDecimal = " & igTaxDecimal & ", " &
            "HasuDecimal = " & igHasuDecimal & ", " &
            "Kingaku = " & cgGoukeiNoTax.ToString & ", " &
            "Tax = " & cgTax.ToString & ", " &
            "KingakuTax = " & cgGoukeiTax.ToString & ", " &
            "Arari = " & cgGoukeiArari.ToString & ", " &
            "ArariRitu = " & dgGoukeiArariRitu.ToString & ", "

            ' OrderID is the ID selected through the addressee combo, or 0 for the placeholder.
            szSql = szSql &
            "OrderID = " & igmOrdID & ", " &
            "Atena = @Atena, " &
            "AtesakiYubin = @AtesakiYubin, " &
            "AtesakiAdr = @AtesakiAdr, " &
            "AtesakiEigyo = @AtesakiEigyo, " &
            "AtesakiTanto = @AtesakiTanto, " &
            "Keisho = @Keisho, " &
            "Kenmei = @Kenmei, " &
            "Basho = @Basho, " &
            "Gaiyo = @Gaiyo, " &
            "KojiKikan = @KojiKikan, " &
            "Jyoken = @Jyoken, "
            AddStrParam(cm, "@Atena", txtAtena.Text, 100)
            AddStrParam(cm, "@AtesakiYubin", txtAtenaYubin.Text, 20)
            AddStrParam(cm, "@AtesakiAdr", txtAtenaAdr.Text, 100)
            AddStrParam(cm, "@AtesakiEigyo", txtAtenaEigyo.Text, 100)
            AddStrParam(cm, "@AtesakiTanto", txtAtenaTanto.Text, 20)
            AddStrParam(cm, "@Keisho", cmbKeisho.Text, 10)
            AddStrParam(cm, "@Kenmei", txtKenmei.Text, 100)
            AddStrParam(cm, "@Basho", txtBasho.Text, 100)
            AddStrParam(cm, "@Gaiyo", txtGaiyo.Text, 100)
            AddStrParam(cm, "@KojiKikan", txtNoki.Text, 100)
            AddStrParam(cm, "@Jyoken", txtJyoken.Text, 200)

            szSql = szSql &
            "YukoKikanStr = @YukoKikanStr, "
            AddStrParam(cm, "@YukoKikanStr", txtYuko.Text, 100)

            szSql = szSql &
            "Corp = @Corp, " &
            "Eigyosho = @Eigyosho, "
            AddStrParam(cm, "@Corp", txtCorp.Text, 100)
            AddStrParam(cm, "@Eigyosho", cmbEigyo.Text, 100)

            szSql = szSql &
            "Yubin = @Yubin, " &
            "Address = @Address, " &
            "Tel = @Tel, " &
            "Fax = @Fax, " &
            "URL = @URL, " &
            "Email = @Email, " &
            "Tanto = @Tanto, " &
            "TantoEmail = @TantoEmail, " &
            "TantoTel = @TantoTel, " &
            "TantoFax = @TantoFax, "
            AddStrParam(cm, "@Yubin", txtYubin.Text, 10)
            AddStrParam(cm, "@Address", txtAdr.Text, 100)
            AddStrParam(cm, "@Tel", txtTel.Text, 20)
            AddStrParam(cm, "@Fax", txtFax.Text, 20)
            AddStrParam(cm, "@URL", txtUrl.Text, 50)
            AddStrParam(cm, "@Email", txtEmail.Text, 50)
            AddStrParam(cm, "@Tanto", cmbTanto.Text, 20)
            AddStrParam(cm, "@TantoEmail", txtTantoEmail.Text, 50)
            AddStrParam(cm, "@TantoTel", txtTantoTel.Text, 20)
            AddStrParam(cm, "@TantoFax", txtTantoFax.Text, 20)

            ' In Visual Basic CInt and CLng turn True into -1, so the columns written this way get
            ' -1 or 0. The columns written through Get1or0FromTrueOrFalse get that function's
            ' result instead.
            szSql = szSql &
            "PrnSep = " & CInt(bgPrnSep12) & ", " &
            "FontSetInd = " & CLng(bgFontSetInd) & ", " &
            "SameYosiki = " & Get1or0FromTrueOrFalse(bgSameYosiki) & ", " &
            "PrnLayout1 = " & igPrnLayoutNo1 & ", " &
            "PrnLayout2 = " & igPrnLayoutNo2 & ", "

            szSql = szSql &
            "PrnSize1 = " & igPrnSize1 & ", " &
            "PrnSize2 = " & igPrnSize2 & ", "

            szSql = szSql &
            "PrnOrientation1 = " & igPrnOrientation1 & ", " &
            "PrnOrientation2 = " & igPrnOrientation2 & ", " &
            "PrnLM1 = " & igPrnLM1 & ", " &
            "PrnTM1 = " & igPrnTM1 & ", " &
            "PrnRM1 = " & igPrnRM1 & ", " &
            "PrnBM1 = " & igPrnBM1 & ", " &
            "PrnLM2 = " & igPrnLM2 & ", " &
            "PrnTM2 = " & igPrnTM2 & ", " &
            "PrnRM2 = " & igPrnRM2 & ", " &
            "PrnBM2 = " & igPrnBM2 & ", "

            szSql = szSql &
            "Seiyaku = " & Get1or0FromTrueOrFalse(chkSeiyaku.Checked) & ", "

            szSql = szSql &
            "MinusChar = @MinusChar, " &
            "MinusKingakuAka = " & CLng(bgMinusKingakuAka) & ", " &
            "MeishoKikaku = " & igMeishoKikaku & ", " &
            "TankaNo = " & igTankaNo & ", " &
            "GoukeiTaxFmt = " & igGoukeiTaxFmt & ", " &
            "GoukeiKingakuNoTaxFmt = " & igGoukeiKingakuNoTaxFmt & ", " &
            "GoukeiKingakuTaxFmt = " & igGoukeiKingakuTaxFmt & ", "
            ' MinusChar is bound without a length and without truncation. Appending "" turns
            ' Nothing into an empty string.
            cm.Parameters.Add("@MinusChar", System.Data.SqlDbType.NVarChar).Value = szgMinusChar & ""

            szSql = szSql &
            "SetShiftAuto = " & CLng(bgSetShiftAuto) & ", " &
            "ShiftCount = " & igShiftCount & ", " &
            "KikakuShiftCount = " & igKikakuShiftCount & ", " &
            "BcsCsv = " & 0 & ", "

            szSql = szSql &
            "EditPcName = @EditPcName, " &
            "New = 0, "
            cm.Parameters.Add("@EditPcName", System.Data.SqlDbType.NVarChar).Value = GetHostName() & ""

            szSql = szSql &
            "Koza1 = @Koza1, " &
            "Koza2 = @Koza2, " &
            "Koza3 = @Koza3, " &
            "Koza4 = @Koza4, " &
            "Koza5 = @Koza5, " &
            "Koza6 = @Koza6, " &
            "Biko = @Biko, "
            AddStrParam(cm, "@Koza1", txtKoza1.Text, 100)
            AddStrParam(cm, "@Koza2", txtKoza2.Text, 100)
            AddStrParam(cm, "@Koza3", txtKoza3.Text, 100)
            AddStrParam(cm, "@Koza4", txtKoza4.Text, 100)
            AddStrParam(cm, "@Koza5", txtKoza5.Text, 100)
            AddStrParam(cm, "@Koza6", txtKoza6.Text, 100)
            AddStrParam(cm, "@Biko", txtBiko.Text, 200)

            ' Like the estimate date, dSeikyu comes from the picker's Text through GetDateNull.
            szSql = szSql & "dSeikyu = " & GetDateNull(dtSeikyu.Text) & ", "


            szSql = szSql & "bSeikyu = " & Get1or0FromTrueOrFalse(chkSeikyu.Checked) & ", "

            szSql = szSql &
                "RowNo1 = " & igRowNoFmt0 & ", " &
                "RowNo2 = " & igRowNoFmt1 & ", " &
                "RowNo3 = " & igRowNoFmt2 & ", " &
                "RowNo4 = " & igRowNoFmt3 & ", " &
                "RowNo5 = " & igRowNoFmt4 & ", " &
                "RowNo6 = " & igRowNoFmt5 & ", " &
                "RowNoAuto = " & CLng(bgRowNoAuto) & ", "

            szSql = szSql &
            "ExcelYosiki = " & igExcelYosiki & ", " &
            "ExcelNo = " & igExcelNo & ", " &
            "ExcelPageNoFlag = " & igExcelPageNoFlag & ", "

            ' This is the last fixed clause and has no trailing comma. The optional UpdateDate
            ' clause therefore starts with its own comma, so the list is valid with or without it.
            szSql = szSql &
            "Menseki = " & cgMenseki.ToString & ", " &
            "TuboTanka = " & cgTuboTanka.ToString

            If bUpdateUpdateDate Then
                szSql = szSql & ", UpdateDate = " & GetDateTimeNull(Now())
            End If

            ' If igmMitID matches no row, ExecuteNonQuery changes nothing and no error is raised.
            szSql = szSql & " WHERE ID = " & igmMitID.ToString

            cm.CommandText = szSql
            ' The connection opens only for the single execute. The Finally block closes it even
            ' if the execute throws.
            cn.Open()
            cm.ExecuteNonQuery()
            cn.Close()
        Catch ex As System.Exception
            MsgBox("UpdateRecordExHyo() Error", vbExclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Adds an NVarChar parameter of size iLen holding at most iLen characters. For example, a
    ''' 25-character entry with iLen 20 keeps its first 20 characters. Appending "" turns Nothing
    ''' into an empty string before Left runs.
    ''' </summary>
    Private Shared Sub AddStrParam(ByVal cm As System.Data.SqlClient.SqlCommand, ByVal szName As String, ByVal szValue As String, ByVal iLen As Integer)
        cm.Parameters.Add(szName, System.Data.SqlDbType.NVarChar, iLen).Value = Microsoft.VisualBasic.Strings.Left(szValue & "", iLen)
    End Sub


    '以下、コントロール毎の変更時処理
    Private Sub txtNo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNo.TextChanged
        ' The plain edit handlers from here on share this pattern: ignore events raised while
        ' ResetAll fills the controls, otherwise mark this form and its owner as changed.
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub


    ''' <summary>
    ''' Also fires when SetAtenaFromID rewrites the addressee fields after a user choice, so that
    ''' choice counts as an edit too.
    ''' </summary>
    Private Sub txtAtena_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAtena.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtAtenaYubin_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAtenaYubin.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtAtenaAdr_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAtenaAdr.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtAtenaEigyo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAtenaEigyo.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtAtenaTanto_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAtenaTanto.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' The subject, place, summary and period fields share the pattern. Their captions come from
    ''' SetCaptionKoji.
    ''' </summary>
    Private Sub txtKenmei_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKenmei.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtBasho_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBasho.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtGaiyo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGaiyo.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtNoki_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtNoki.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtYuko_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtYuko.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtJyoken_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtJyoken.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' The six Koza fields share the pattern and are saved as Koza1 to Koza6.
    ''' </summary>
    Private Sub txtKoza1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza1.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtKoza2_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza2.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtKoza3_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza3.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtKoza4_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza4.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtKoza5_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza5.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtKoza6_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtKoza6.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub


    Private Sub txtCorp_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtCorp.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' Both selecting from the list and typing into the combo mark the record changed, since
    ''' cmbEigyo.Text is what gets saved.
    ''' </summary>
    Private Sub cmbEigyo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbEigyo.SelectedIndexChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' Typing into the combo raises TextChanged without any change of selected index, so both
    ''' events are handled.
    ''' </summary>
    Private Sub cmbEigyo_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbEigyo.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtYubin_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtYubin.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtAdr_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAdr.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtTel_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTel.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtFax_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFax.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtUrl_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtUrl.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtEmail_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEmail.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub


    ''' <summary>
    ''' Same as the office combo: selecting or typing in cmbTanto marks a change, because its text
    ''' is saved.
    ''' </summary>
    Private Sub cmbTanto_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbTanto.SelectedIndexChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub cmbTanto_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbTanto.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtTantoTel_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTantoTel.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtTantoFax_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTantoFax.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtTantoEmail_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTantoEmail.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' Editing the area immediately recomputes the unit price from the area and the tax-exclusive
    ''' total through GetTuboTanka and shows the result. The other totals are not redisplayed.
    ''' </summary>
    Private Sub txtMenseki_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMenseki.TextChanged
        If bgmInitEnd = False Then Exit Sub

        '変数にセット
        If txtMenseki.Text.Length > 0 Then
            ' An empty box becomes 0 instead of going through Nzd.
            cgMenseki = Nzd(txtMenseki.Text)
        Else
            cgMenseki = 0D
        End If

        '坪単価更新
        cgTuboTanka = GetTuboTanka(cgMenseki, cgGoukeiNoTax)

        '坪単価表示
        txtTuboTanka.Text = DispNum(cgTuboTanka)

        変更あり(True)
    End Sub

    ''' <summary>
    ''' Toggling either check box marks a change. They are saved as Seiyaku and bSeikyu.
    ''' </summary>
    Private Sub chkSeiyaku_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSeiyaku.CheckedChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub chkSeikyu_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSeikyu.CheckedChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub


    ''' <summary>
    ''' Delete or Backspace blanks the picker and shows the underscore placeholder, so GetDateNull
    ''' later receives an empty Text. This handler does not check bgmInitEnd and does not call 変更あり
    ''' itself.
    ''' </summary>
    Private Sub dtMitu_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles dtMitu.KeyDown
        'バックスペース、デリートキーが押された場合
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                'テキストと書式は空に
                dtMitu.Text = ""
                dtMitu.CustomFormat = "______年____月____日"
        End Select
    End Sub

    ''' <summary>
    ''' Marks a change, then puts back the FrmtJPCalender format, which replaces a placeholder set
    ''' by the KeyDown handler once the user picks a date again.
    ''' </summary>
    Private Sub dtMitu_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtMitu.ValueChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)

        dtMitu.Format = DateTimePickerFormat.Custom
        dtMitu.CustomFormat = FrmtJPCalender(dtMitu.Value)
    End Sub

    ''' <summary>
    ''' Same blanking behavior as dtMitu, for the dSeikyu date.
    ''' </summary>
    Private Sub dtSeikyu_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles dtSeikyu.KeyDown
        'バックスペース、デリートキーが押された場合
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                'テキストと書式は空に
                dtSeikyu.Text = ""
                dtSeikyu.CustomFormat = "______年____月____日"
        End Select
    End Sub

    ''' <summary>
    ''' Same as dtMitu_ValueChanged, for the dSeikyu date.
    ''' </summary>
    Private Sub dtSeikyu_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtSeikyu.ValueChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)

        dtSeikyu.Format = DateTimePickerFormat.Custom
        dtSeikyu.CustomFormat = FrmtJPCalender(dtSeikyu.Value)
    End Sub

    Private Sub txtBiko_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBiko.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    Private Sub txtFileInfo_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFileInfo.TextChanged
        If bgmInitEnd = False Then Exit Sub
        変更あり(True)
    End Sub

    ''' <summary>
    ''' Saves only when bgmChgFlag is set, then writes the window settings through WriteMitHyosiXml
    ''' whether or not anything changed.
    ''' </summary>
    Private Sub frmMitHyosi_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '変更があったら一旦保存
        If bgmChgFlag Then
            ' Writes to t_tMitumori, the table DispHyosiData reads, with True as the server
            ' argument and UpdateDate left unchanged.
            UpdateRecordExHyo("t_tMitumori", True, False)
        End If
        'フォームサイズXML保存
        WriteMitHyosiXml(Me)
    End Sub

    ''' <summary>
    ''' All setup happens in ResetAll, which can run again for another record.
    ''' </summary>
    Private Sub frmMitHyosi_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Opens frmMitAtena modally and passes this form to its ResetAll.
    ''' </summary>
    Private Sub btnAtenaSel_Click(sender As System.Object, e As System.EventArgs) Handles btnAtenaSel.Click
        Dim frmAtena As New frmMitAtena
        With frmAtena
            .ResetAll(Me)
            .ShowDialog()
        End With
    End Sub

    '宛名コンボボックスのの選択項目が変更された時の処理
    Private Sub cmbAtena_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAtena.SelectedIndexChanged
        ' Skipped while ResetAll sets SelectedIndex, so the addressee text loaded from the record
        ' is not replaced by master data.
        If bgmInitEnd = False Then Exit Sub
        Dim iInd As Integer = 0

        '該当宛名IDの取得
        igmOrdID = igmOrdIDLst(cmbAtena.SelectedIndex)
        ' The new selection's ID comes from igmOrdIDLst at the same index. The fields are loaded
        ' with the first address set. Choosing the placeholder gives ID 0. If t_MasOrder has no
        ' row 0, the fields stay as they were but the form is still marked changed.
        SetAtenaFromID(igmOrdID, True)

        変更あり(True)

    End Sub

    ''' <summary>
    ''' Copies addressee data from the t_MasOrder row iOrderID into the addressee fields. bAdr1
    ''' chooses Yubin1/Adr1 or Yubin2/Adr2. If no row matches, no field changes. Setting these Text
    ''' properties raises their TextChanged handlers, so once loading is done this counts as an
    ''' edit.
    ''' </summary>
    Public Sub SetAtenaFromID(ByVal iOrderID As Integer, ByVal bAdr1 As Boolean)

        Dim szSel As String                     'SQLステートメント
        szSel = ""
        szSel = "SELECT * FROM t_MasOrder WHERE ID = " & iOrderID.ToString

        Dim cn As System.Data.SqlClient.SqlConnection = Nothing
        Dim cm As System.Data.SqlClient.SqlCommand
        Dim myReader As System.Data.SqlClient.SqlDataReader = Nothing
        Dim iInsertChk As Integer = 0

        '該当宛名IDのレコード取得
        Try
            cn = New System.Data.SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            cm = New System.Data.SqlClient.SqlCommand(szSel, cn)
            cn.Open()
            myReader = cm.ExecuteReader()

            iInsertChk = 0
            If myReader.Read Then

                '各テキストボックス等に表示
                txtAtena.Text = myReader.Item("name").ToString              '宛先
                cmbKeisho.Text = myReader.Item("Keisho").ToString           '敬称
                txtAtenaEigyo.Text = myReader.Item("Eigyosho").ToString     '宛先営業所
                txtAtenaTanto.Text = myReader.Item("TantoName").ToString    '宛先担当者
                ' The payment terms are overwritten only when the master row has a non-empty
                ' value. Otherwise the text already typed in txtJyoken stays.
                If myReader.Item("szPayJyoken").ToString.Length > 0 Then      '支払条件（レコードに値があれば）
                    txtJyoken.Text = myReader.Item("szPayJyoken").ToString
                End If
                ' True selects the first postal code and address of the master row, False the
                ' second.
                If bAdr1 Then                                               '宛先住所
                    txtAtenaYubin.Text = myReader.Item("Yubin1").ToString
                    txtAtenaAdr.Text = myReader.Item("Adr1").ToString
                Else
                    txtAtenaYubin.Text = myReader.Item("Yubin2").ToString
                    txtAtenaAdr.Text = myReader.Item("Adr2").ToString
                End If

            End If
            myReader.Close()
            cn.Close()
        Catch ex As Exception
            ' Shows a message without the exception text. Fields set before the failure keep their
            ' new values.
            MsgBox("SetAtenaFromID() Error", vbInformation)
        Finally
            If myReader IsNot Nothing Then myReader.Close()
            If cn IsNot Nothing Then cn.Close()
        End Try

    End Sub
End Class
