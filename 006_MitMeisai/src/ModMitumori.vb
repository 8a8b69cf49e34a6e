''' <summary>
''' Holds company details and settings in shared globals, and holds the database routines that move
''' an estimate between the saved tables (t_Mitumori, t_MitMeisai) and the working copy
''' (t_tMitumori, tblMeisaiTmp). MakeMitumoriData builds a new estimate in this order: GetCorpInf
''' loads the company globals, CreateNewRecord inserts the saved header row and stores its identity
''' in igMitID, leftover temporary rows for that ID are deleted, and the header is copied into
''' t_tMitumori under the same ID. On save, UpdateRecordExHyoFromTmp and CopyMitMeisaiData carry the
''' working header fields and line rows back to the saved tables. Saved tables are reached through
''' GetCnStringMitumori(bgServer) and working tables through GetCnStringMitumori(True). Each
''' statement is built as a string and run on its own short-lived connection, and failures end in a
''' message box or a default return value.
''' </summary>
Module ModMitumori

    ''' <summary>
    ''' GetCorpInf reads the t_Corp row with this ID.
    ''' </summary>
    Public igCorpID As Integer = 0
    ''' <summary>
    ''' CreateNewRecord writes this flag into KojiYosiki through CInt, so True is stored as -1 and
    ''' False as 0.
    ''' </summary>
    Public bgKoji As Boolean = False
    ''' <summary>
    ''' This name stays in use whenever GetCorpInf finds no row or fails before reaching CompName.
    ''' The other company fields start empty.
    ''' </summary>
    Public szgCorpName As String = "valtenia"
    ''' <summary>
    ''' GetCorpInf fills this from the Eigyosho column of t_Corp, and CreateNewRecord writes it to
    ''' the Eigyosho column with a length of 100 given to GetStrLenSql.
    ''' </summary>
    Public szg営業所名 As String = ""
    ''' <summary>
    ''' Most of these fields use the same column name when read from t_Corp and when written by
    ''' CreateNewRecord. szgCorpName goes from CompName to Corp, and szgAdr goes from Adr to
    ''' Address.
    ''' </summary>
    Public szgYubin As String = ""
    Public szgAdr As String = ""
    Public szgTel As String = ""
    Public szgFax As String = ""
    Public szgUrl As String = ""
    Public szgEmail As String = ""
    ''' <summary>
    ''' GetCorpInf reads the six account fields from Koza1 to Koza6 of t_Corp, and CreateNewRecord
    ''' writes each one to the column with the same number, each with a length of 100.
    ''' </summary>
    Public szgKoza1 As String = ""
    Public szgKoza2 As String = ""
    Public szgKoza3 As String = ""
    Public szgKoza4 As String = ""
    Public szgKoza5 As String = ""
    Public szgKoza6 As String = ""

    ''' <summary>
    ''' These values go into the integer totals-format columns as plain unquoted numbers. For
    ''' example, PRNGOUKEI_YENBAR is written as 1.
    ''' </summary>
    Public Const PRNGOUKEI_YENBAR As Integer = 1
    Public Const PRNGOUKEI_YEN As Integer = 2
    Public Const PRNGOUKEI_NONE As Integer = 3

    ''' <summary>
    ''' This writes to the working copy t_tMitumori only, on the GetCnStringMitumori(True)
    ''' connection, which is used for all t_tMitumori and tblMeisaiTmp access here. The saved
    ''' t_Mitumori rows use bgServer.
    ''' </summary>
    Public Sub 全体合計更新Ex(ByVal iMitID As Integer, ByVal dMitKingakuNuki As Decimal, ByVal dTax As Decimal, _
    ByVal dMitKingakuKomi As Decimal, ByVal dArari As Decimal, ByVal dArariRitu As Double, _
    ByVal dMensaki As Decimal, ByVal dTuboTanka As Decimal)

        Dim szSQL As String = ""
        Dim cnn As SqlClient.SqlConnection = Nothing
        Try
            ' The arguments map onto columns in order: dMitKingakuNuki to Kingaku, dTax to Tax,
            ' dMitKingakuKomi to KingakuTax, dArari and dArariRitu to Arari and ArariRitu,
            ' dMensaki to Menseki and dTuboTanka to TuboTanka. Each value is appended through
            ' ToString with no quotes.
            szSQL = "UPDATE t_tMitumori SET  Kingaku = " & dMitKingakuNuki.ToString & _
            ",  Tax = " & dTax.ToString & _
            ",  KingakuTax = " & dMitKingakuKomi.ToString & _
            ",  Arari = " & dArari.ToString & _
            ",  ArariRitu = " & dArariRitu.ToString & _
            ", "
            szSQL = szSQL & "Menseki = " & dMensaki.ToString & ", "
            szSQL = szSQL & "TuboTanka = " & dTuboTanka.ToString
            ' An ID with no working row matches nothing, and SQL Server reports no error for that,
            ' so no message appears.
            szSQL = szSQL & " WHERE ID = " & iMitID.ToString
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()
        Catch ex As Exception
            MsgBox("全体合計更新Ex()に失敗しました", MsgBoxStyle.Exclamation)
        Finally
            ' The Finally close covers the exception path. Calling Close on a SqlConnection that
            ' is already closed has no effect, so the earlier explicit close does no harm.
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Nothing here removes existing t_MitMeisai rows for iMitID first, so a second call for the
    ''' same ID tries to insert the same lines again.
    ''' </summary>
    Public Sub CopyMitMeisaiData(ByVal iMitID As Integer)
        '見積書監修画面で保存時にt_tMitumoriのレコードをt_Mitumoriにコピーする
        Dim szSQL As String = ""
        szSQL = "SELECT "
        ' This select list mirrors the insert list in CopyMitMeisaiDataItem, with RowNo in place
        ' of No. The item method reads every value by name from this reader, so a column added
        ' there must also be selected here.
        szSQL = szSQL & "MitID, LayNo1, LayNo2, LayNo3, LayNo4, LayNo5, LayNo6, LayNo, " & _
                "NoInLay, Category, Align, RowNo, "
        szSQL = szSQL & "Meisho, MeishoFont, Kikaku, KikakuFont, "
        szSQL = szSQL & "Unit, UnitFont, MitNum, MitNumFont, MitTanka, MitTankaFont, MitKingaku, MitKingakuFont, "
        szSQL = szSQL & "GenNum, GenTanka, GenKingaku, "
        szSQL = szSQL & "RomuMitTanka, RomuGenTanka, RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku, "
        szSQL = szSQL & "RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku, "
        szSQL = szSQL & "Format, Arari, ArariRitu, Tekiyo, TekiyoFont "
        ' Only rows with RowCat = 1 are copied, in RowNo order. Each RowNo is written into the No
        ' column of t_MitMeisai.
        szSQL = szSQL & "FROM tblMeisaiTmp WHERE RowCat = " & ROWCAT_MIT.ToString & " AND MitID = " & iMitID.ToString & " "
        szSQL = szSQL & " ORDER BY RowNo"

        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Try
            ' The source rows come from the working connection, while each insert in
            ' CopyMitMeisaiDataItem goes to the bgServer connection.
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rd = cmd.ExecuteReader

            ' The reader stays open while each row is inserted over its own connection. A failed
            ' row shows a message and the loop goes on with the next row.
            While rd.Read
                ' rd is passed ByRef but is only read. Each call takes the current row's values by
                ' column name and does not advance the reader.
                CopyMitMeisaiDataItem(iMitID, rd)
            End While
            rd.Close()
            cnn.Close()
        Catch ex As Exception
            ' This message covers failures in opening or reading the source. Failures of single
            ' inserts are reported inside CopyMitMeisaiDataItem with their own message and do not
            ' reach this handler.
            MsgBox("CopyMitMeisaiData() Error", MsgBoxStyle.Exclamation)
        Finally
            If rd IsNot Nothing Then rd.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The column list and the value list must stay in the same order. MitID is taken from iMitID,
    ''' not from the source row.
    ''' </summary>
    Private Sub CopyMitMeisaiDataItem(ByVal iMitID As Integer, ByRef rd As SqlClient.SqlDataReader)
        Dim szSQL As String = "INSERT INTO t_MitMeisai ("
        szSQL = szSQL & "MitID, LayNo1, LayNo2, LayNo3, LayNo4, LayNo5, LayNo6, LayNo, " & _
                "NoInLay, Category, Align, No, "
        szSQL = szSQL & "Meisho, MeishoFont, Kikaku, KikakuFont, "
        szSQL = szSQL & "Unit, UnitFont, MitNum, MitNumFont, MitTanka, MitTankaFont, MitKingaku, MitKingakuFont, "
        szSQL = szSQL & "GenNum, GenTanka, GenKingaku, "
        szSQL = szSQL & "RomuMitTanka, RomuGenTanka, RomuMitBugake, RomuGenBugake, RomuMitKingaku, RomuGenKingaku, "
        szSQL = szSQL & "RomuAddMitTanka, RomuAddGenTanka, RomuAddMitBugake, RomuAddGenBugake, RomuAddMitKingaku, RomuAddGenKingaku, "
        szSQL = szSQL & "Format, Arari, ArariRitu, Tekiyo, TekiyoFont "
        szSQL = szSQL & ") VALUES ( "
        ' The layout and position values are appended through ToString with no quotes.
        ' DBNull.ToString gives an empty string, so a NULL here leaves an empty value slot, the
        ' statement does not parse, and this row is skipped after the error message.
        szSQL = szSQL & iMitID.ToString & ", " & rd("LayNo1").ToString & ", " & rd("LayNo2").ToString & _
        ", " & rd("LayNo3").ToString & ", " & rd("LayNo4").ToString & ", " & rd("LayNo5").ToString & _
        ", " & rd("LayNo6").ToString & ", " & rd("LayNo").ToString & ", " & rd("NoInLay").ToString & _
        ", " & rd("Category").ToString & ", " & rd("Align").ToString & ", " & rd("RowNo") & ", "
        ' Text columns are wrapped in single quotes here after GetStrSql. The amounts below get no
        ' quotes added here, so the result of GetNullStringSingleQuate must already be a complete
        ' SQL literal.
        szSQL = szSQL & "'" & GetStrSql(rd("Meisho")) & "', '" & GetStrSql(rd("MeishoFont")) & "', '" & _
        GetStrSql(rd("Kikaku")) & "', '" & GetStrSql(rd("KikakuFont")) & "', "
        szSQL = szSQL & "'" & GetStrSql(rd("Unit")) & "', '" & GetStrSql(rd("UnitFont")) & "', "
        szSQL = szSQL & GetNullStringSingleQuate(rd("MitNum")) & ", '" & GetStrSql(rd("MitNumFont")) & "', "
        szSQL = szSQL & GetNullStringSingleQuate(rd("MitTanka")) & ", '" & GetStrSql(rd("MitTankaFont")) & "', "
        szSQL = szSQL & GetNullStringSingleQuate(rd("MitKingaku")) & ", '" & GetStrSql(rd("MitKingakuFont")) & "', "

        ' The Gen values follow the Mit values in both the column list and the value list, and the
        ' two orders must stay matched.
        szSQL = szSQL & GetNullStringSingleQuate(rd("GenNum")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("GenTanka")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("GenKingaku")) & ", "

        ' The Romu block takes Tanka, Bugake and Kingaku in turn, each with Mit before Gen. The
        ' column list above uses the same six-column order.
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuMitTanka")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuGenTanka")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuMitBugake")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuGenBugake")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuMitKingaku")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuGenKingaku")) & ", "

        ' The RomuAdd block repeats the Romu ordering exactly, so any new column in one block
        ' needs a matching place in both lists.
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddMitTanka")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddGenTanka")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddMitBugake")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddGenBugake")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddMitKingaku")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("RomuAddGenKingaku")) & ", "

        ' Format is treated as text and quoted, while Arari and ArariRitu after it are numeric and
        ' go through GetNullStringSingleQuate.
        szSQL = szSQL & "'" & GetStrSql(rd("Format")) & "', "
        szSQL = szSQL & GetNullStringSingleQuate(rd("Arari")) & ", "
        szSQL = szSQL & GetNullStringSingleQuate(rd("ArariRitu")) & ", "
        szSQL = szSQL & "'" & GetStrSql(rd("Tekiyo")) & "', '" & GetStrSql(rd("TekiyoFont")) & "' )"

        ' The destination follows bgServer like the other saved-table access. The caller's reader
        ' still holds the working connection open, so this insert needs its own connection.
        Dim cnn As New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
        Try
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("CopyMitMeisaiDataItem() Error", MsgBoxStyle.Exclamation)
        Finally
            ' The connection is created before the Try, so it is never Nothing here and needs no
            ' check.
            cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' False clears the editing computer's name to an empty string, and True stamps this computer's
    ''' host name.
    ''' </summary>
    Public Sub UpdateEditFlag(ByVal iMitID As Integer, ByVal bEditFlag As Boolean)
        Dim szSQL As String = ""
        ' Both branches update only the saved t_Mitumori row. Nothing here checks whether another
        ' computer's name is already stored, so the last call decides the value.
        If bEditFlag = False Then
            szSQL = "UPDATE t_Mitumori SET EditPcName = '' WHERE ID = " & iMitID.ToString
        Else
            ' The host name is placed between quotes as returned by GetHostName. With bEditFlag
            ' True, every call overwrites EditPcName with this computer's name.
            szSQL = "UPDATE t_Mitumori SET EditPcName = '" & GetHostName() & "' WHERE ID = " & iMitID.ToString
        End If

        Dim cnn As SqlClient.SqlConnection = Nothing
        Try
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()
        Catch ex As Exception
            MsgBox("UpdateEditFlag() Error", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' This reads the whole working header row for iMitID and hands the open reader to
    ''' UpdateRecordExHyoFromTmpBody, which builds and runs the UPDATE against the saved table.
    ''' </summary>
    Public Sub UpdateRecordExHyoFromTmp(ByVal iMitID As Integer, ByVal bUpdateUpdateDate As Boolean)
        '監修画面で保存時にt_tMitumoriから見積書情報をt_Mitumoriにコピーする
        Dim szSQL As String = "SELECT * FROM t_tMitumori WHERE ID = " & iMitID.ToString

        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Try
            ' The working header is read on the True connection, matching the other t_tMitumori
            ' access in this module.
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rd = cmd.ExecuteReader
            ' When the working copy has no row for this ID, the saved row is left unchanged and
            ' nothing is reported. Errors here are also silent.
            If rd.Read = True Then
                ' The reader stays on this single row during the body call, and the body opens a
                ' separate bgServer connection for its update.
                UpdateRecordExHyoFromTmpBody(iMitID, bUpdateUpdateDate, rd)
            End If
            rd.Close()
            cnn.Close()
        Catch ex As Exception

        Finally
            If rd IsNot Nothing Then rd.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Private Sub UpdateRecordExHyoFromTmpBody(ByVal iMitID As Integer, ByVal bUpdateUpdateDate As Boolean, ByRef rd As SqlClient.SqlDataReader)
        Dim szSQL As String
        Dim cnn As SqlClient.SqlConnection = Nothing
        Try
            ' FileInfo is given a length of 100 for GetStrLenSql, and No below is given 20. Both
            ' are quoted as text.
            szSQL = "UPDATE t_Mitumori SET FileInfo = '" & GetStrLenSql(rd("FileInfo"), 100) & "', "
            ' SheetNo takes the value of No only when No is numeric. For example, "1101" gives
            ' SheetNo 1101, while "A-12" gives 0. No itself is always stored as text.
            If IsNumeric(rd("No")) = True Then
                szSQL = szSQL & "No = '" & GetStrLenSql(rd("No"), 20) & "', SheetNo = " & rd("No") & ", "
            Else
                szSQL = szSQL & "No = '" & GetStrLenSql(rd("No"), 20) & "', SheetNo = 0, "
            End If
            ' Date and dSeikyu go through GetDateNull with no quotes added here, so its result
            ' must already be a complete date literal or NULL.
            szSQL = szSQL & "Date = " & GetDateNull(rd("Date")) & ", "
            ' Saving also stamps this computer as the editor and clears the New flag.
            szSQL = szSQL & "EditPcName = '" & GetHostName() & "', " & "New = 0, "
            szSQL = szSQL & "dSeikyu = " & GetDateNull(rd("dSeikyu")) & ", "
            ' CBool throws on a DBNull bSeikyu. The whole update is then skipped and the error
            ' message shown.
            szSQL = szSQL & "bSeikyu = " & Get1or0FromTrueOrFalse(CBool(rd("bSeikyu"))) & ", "
            ' ExcelYosiki, ExcelNo and ExcelPageNoFlag are appended as raw values. A DBNull in any
            ' of them leaves an empty slot, and the whole update is then skipped with the error
            ' message.
            szSQL = szSQL & "ExcelYosiki = " & rd("ExcelYosiki") & ", " & "ExcelNo = " & rd("ExcelNo") & ", " & "ExcelPageNoFlag = " & rd("ExcelPageNoFlag") & ", "
            ' Only the fields in this statement move from the working copy. Totals such as Kingaku
            ' and Tax are not part of it.
            szSQL = szSQL & "Menseki = " & GetNullKingaku(rd("Menseki")) & ", " & "TuboTanka = " & GetNullKingaku(rd("TuboTanka"))

            ' UpdateDate changes only when the caller asks for it. Otherwise the saved row keeps
            ' its previous value.
            If bUpdateUpdateDate = True Then
                ' GetDateTimeNull(Now) stamps the local time of this computer, not the server's
                ' time.
                szSQL = szSQL & ", UpdateDate = " & GetDateTimeNull(Now)
            End If
            szSQL = szSQL & " WHERE ID = " & iMitID.ToString
            ' This connection is needed because the caller's reader still occupies the working
            ' connection, and the saved table is reached through bgServer in any case.
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()

        Catch ex As Exception
            MsgBox("UpdateRecordExHyoFromTmpBody() Error", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' This reads the saved t_Mitumori row, not the working copy. An area that 全体合計更新Ex writes to
    ''' t_tMitumori appears here only after UpdateRecordExHyoFromTmpBody copies Menseki across.
    ''' </summary>
    Public Function GetMenseki(ByVal iMitID As Integer) As Decimal
        Dim szSQL As String = ""
        Dim cMenseki As Decimal = 0
        szSQL = "SELECT Menseki FROM t_Mitumori WHERE ID = " & iMitID.ToString
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Try
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rd = cmd.ExecuteReader
            If rd.Read = True Then
                ' A missing row, a NULL area or any error all return 0.
                cMenseki = IIf(TypeOf rd("Menseki") Is DBNull, 0, rd("Menseki"))
            End If
            rd.Close()
            cnn.Close()
        Catch ex As Exception
        Finally
            If rd IsNot Nothing Then rd.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
        GetMenseki = cMenseki
    End Function

    ''' <summary>
    ''' Fills the szg company globals from the t_Corp row at igCorpID, so that CreateNewRecord can
    ''' copy them into a new header row.
    ''' </summary>
    Private Sub GetCorpInf()
        '会社・部門情報を取得する関数
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rs As SqlClient.SqlDataReader = Nothing
        Try
            Dim szSQL As String = "SELECT * FROM t_Corp WHERE ID = " & igCorpID.ToString
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)

            cnn.Open()
            rs = cmd.ExecuteReader
            ' Exit Sub inside the Try still runs the Finally block. The reader and connection are
            ' therefore closed a second time there, which has no effect on objects that are
            ' already closed.
            If rs.Read = False Then
                MsgBox("会社情報の取得に失敗しました", MsgBoxStyle.Exclamation)
                rs.Close()
                cnn.Close()
                Exit Sub
            End If
            ' Assigning a DBNull column to a String throws. The catch then leaves this and every
            ' later field with its earlier value, so a partial update is possible.
            szgCorpName = rs("CompName")
            ' Each assignment converts the column value to String. The order of these lines sets
            ' how far a partial update gets before a NULL column stops it.
            szg営業所名 = rs("Eigyosho")
            szgYubin = rs("Yubin")
            szgAdr = rs("Adr")
            szgTel = rs("Tel")
            szgFax = rs("Fax")
            szgUrl = rs("URL")
            szgEmail = rs("Email")

            ' The six account lines follow the same conversion rule as the fields above.
            szgKoza1 = rs("Koza1")
            szgKoza2 = rs("Koza2")
            szgKoza3 = rs("Koza3")
            szgKoza4 = rs("Koza4")
            szgKoza5 = rs("Koza5")
            szgKoza6 = rs("Koza6")

            rs.Close()
            cnn.Close()
        Catch ex As Exception
        Finally
            If rs IsNot Nothing Then rs.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Public Sub MakeMitumoriData(ByVal iNumMeisai As Integer)
        ' The title is the text of the first node in frmLayer1.tv1. An empty tree throws here
        ' before any record is written, and with no Try in this method the exception goes to the
        ' caller.
        Dim szTitle As String = frmLayer1.tv1.Nodes(0).Text

        ' These starting values are fixed. Every estimate made here begins with No "1101", TankaNo
        ' 1 and a Basho equal to the title.
        Dim szMitNo As String = "1101"
        Dim szAtena As String = "顧客１１１１"
        Dim szKeisho As String = "御中"
        Dim iTankaNo As Integer = 1
        Dim szBasho As String = szTitle
        Dim bEstimate As Boolean = False
        Dim bTitleLayer As Boolean = True

        '   会社情報を取得する
        Call GetCorpInf()
        '   見積書新規レコードを作成する
        CreateNewRecord(szTitle, CStr(False), szMitNo, szAtena, szKeisho, iTankaNo)
        '   見積書明細テンポラリをクリアする
        DeleteMitMeisaiTmp(igMitID)
        ' This clears any temporary header and line rows left under the same ID, so the copy below
        ' does not meet an existing row.
        DeleteMitumoriTmp(igMitID)

        '   見積書テンポラリレコードを作成する
        CopyTmpMitumoriTableFromMitumoriTable(True)

        ' The title is passed both as szBasho and, through bTitleLayer = True, as the title layer
        ' for the initial line rows of the new ID.
        SetMitMeisaiInitData(igMitID, bTitleLayer, szBasho, iNumMeisai, bEstimate)
        ' The new ID is saved only after the header and line setup have run.
        SaveInitFileMitID(igMitID)
    End Sub

    ''' <summary>
    ''' The source connection follows bgServer, the same as other t_Mitumori access, and the
    ''' destination is always the True connection used for t_tMitumori. Passing bSetMitID = True
    ''' keeps igMitID as the row's ID.
    ''' </summary>
    Public Sub CopyTmpMitumoriTableFromMitumoriTable(ByVal bNewFlag As Boolean)
        Dim bSrcLocal As Boolean = True
        Dim szSrcTable As String = "t_Mitumori"
        Dim bDstLocal As Boolean
        Dim iNewFlag As Integer
        Dim szDstTable As String = "t_tMitumori"

        bDstLocal = True
        ' bSrcLocal simply takes the value of bgServer, so its starting value of True is always
        ' overwritten.
        If bgServer = True Then
            bSrcLocal = True
        Else
            bSrcLocal = False
        End If
        ' iNewFlag is the value written to the New column of the copy. For example, True gives 1,
        ' whatever New held in the saved row.
        If bNewFlag = True Then
            iNewFlag = 1
        Else
            iNewFlag = 0
        End If
        ' igMitID serves both as the source filter and, through bSetMitID = True, as the value of
        ' the copied ID column, so the t_tMitumori row carries the same ID as the saved row.
        CopyMitumoriTableEx(bSrcLocal, szSrcTable, igMitID, bDstLocal, szDstTable, iNewFlag, True)
    End Sub

    ''' <summary>
    ''' Deleting an ID with no row affects nothing and shows no message.
    ''' </summary>
    Public Sub DeleteMitumoriTmp(ByVal iMitID As Integer)
        ' Only the working header row is removed. Line rows in tblMeisaiTmp are cleared separately
        ' by DeleteMitMeisaiTmp, which MakeMitumoriData calls just before this.
        Dim szSQL = "DELETE FROM t_tMitumori WHERE ID = " & iMitID.ToString
        Dim cnn As SqlClient.SqlConnection = Nothing
        Try
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(True))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
            cnn.Close()
        Catch ex As Exception
            MsgBox("見積書レコード削除に失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies one header row between any two tables with this header layout, choosing the source
    ''' and destination connections independently through the two Local flags.
    ''' </summary>
    Public Sub CopyMitumoriTableEx(ByVal bSrcLocal As Boolean, _
    ByVal szSrcTable As String, _
    ByVal iSrcID As Integer, _
    ByVal bDstLocal As Boolean, _
    ByVal szDstTable As String, _
    ByVal iNewFlag As Integer, _
    ByVal bSetMitID As Boolean)

        Dim szSQL As String = ""
        Dim szSQL_Insert As String = ""
        Try
            '   見積書テーブルから１レコードコピーする
            szSQL = "SELECT * FROM " & szSrcTable
            ' The ID condition is added only when iSrcID > 0. For 0 or a negative ID, the first
            ' row the unfiltered query returns is the one copied.
            If iSrcID > 0 Then
                AppendSqlStringCondition(szSQL, "ID = " & iSrcID)
            End If

            ' The source reader is opened here, and the insert uses a second connection because
            ' this one is busy while the reader is open.
            Dim cnO As New SqlClient.SqlConnection(GetCnStringMitumori(bSrcLocal))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnO)
            Dim rsO As SqlClient.SqlDataReader
            cnO.Open()
            rsO = cmd.ExecuteReader
            ' With no source row, nothing is inserted and the method returns after the message.
            If rsO.Read = False Then
                MsgBox("ﾚｺｰﾄﾞがありません", MsgBoxStyle.Exclamation)
                rsO.Close()
                cnO.Close()
                Exit Sub
            End If

            ' The value list is built from the current row only. Any further rows the query would
            ' return are ignored.
            Dim cnN As New SqlClient.SqlConnection(GetCnStringMitumori(bDstLocal))
            ' The inner Finally closes the destination connection, the reader and the source
            ' connection even when building or running the insert throws. The outer Catch then
            ' shows the failure message.
            Try
                szSQL_Insert = CopyMitumoriTableExGetInsertString(bSrcLocal, szSrcTable, iSrcID, bDstLocal, szDstTable, iNewFlag, bSetMitID, rsO)

                Dim cmdN As New SqlClient.SqlCommand(szSQL_Insert, cnN)
                cnN.Open()
                cmdN.ExecuteNonQuery()
            Finally
                cnN.Close()

                rsO.Close()
                cnO.Close()
            End Try
        Catch ex As Exception
            MsgBox("見積書テーブルのコピーに失敗しました", MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Function CopyMitumoriTableExGetInsertString(ByVal bSrcLocal As Boolean, _
    ByVal szSrcTable As String, _
    ByVal iSrcID As Integer, _
    ByVal bDstLocal As Boolean, _
    ByVal szDstTable As String, _
    ByVal iNewFlag As Integer, _
    ByVal bSetMitID As Boolean, _
    ByRef rsSrc As SqlClient.SqlDataReader) As String

        Dim szSQL_Insert As String = ""
        ' The destination table name is placed into the statement as given, so szDstTable must be
        ' a table with this full column set.
        szSQL_Insert = "INSERT INTO " & szDstTable & " ("
        ' When bSetMitID is True, the ID goes into both the column list and the value list. The
        ' two lists must keep the same count and order, so any column added above needs its value
        ' at the same position below.
        If bSetMitID = True Then
            szSQL_Insert = szSQL_Insert & "ID, "
        End If
        ' Each column named here has exactly one value below at the same position. No is quoted
        ' text, while SheetNo is appended raw.
        szSQL_Insert = szSQL_Insert & "No, SheetNo, Date, KojiYosiki, " & _
                                      "TaxKubun, TaxRate, TaxDecimal, HasuDecimal, " & _
                                      "Kingaku, Tax, KingakuTax, Arari, ArariRitu, " & _
                                      "ZenkaiSeikyuKingaku, NyukinKingaku, " & _
                                      "KurikosiKingaku, KonkaiSeikyuKingaku, OrderID, " & _
                                      "Atena, Keisho, AtesakiYubin, " & _
                                      "AtesakiAdr, AtesakiEigyo, AtesakiTanto, " & _
                                      "Kenmei, FileInfo, Basho, Gaiyo, KojiKikan, " & _
                                      "Jyoken, YukoKikanStr, " & _
                                      "Corp, Eigyosho, Yubin, Address, Tel, Fax, URL, Email, Tanto, " & _
                                      "TantoTel, TantoFax, TantoEmail, " & _
                                      "Koza1, Koza2, Koza3, Koza4, Koza5, Koza6, " & _
                                      "dSeikyu, bSeikyu, bOvwDis, Biko, " & _
                                      "PrnSep, FontSetInd, SameYosiki, " & _
                                      "PrnLayout1, PrnLayout2, "
        szSQL_Insert = szSQL_Insert & "PrnSize1, PrnSize2, " & _
                                      "PrnSizeW1, PrnSizeH1, PrnSizeW2, PrnSizeH2, " & _
                                      "PrnOrientation1, PrnOrientation2, " & _
                                      "PrnLM1, PrnTM1, PrnRM1, PrnBM1, PrnLM2, PrnTM2, PrnRM2, PrnBM2, " & _
                                      "Seiyaku, MinusChar, MinusKingakuAka, " & _
                                      "MeishoKikaku, TankaNo, GoukeiTaxFmt, " & _
                                      "GoukeiKingakuNoTaxFmt, GoukeiKingakuTaxFmt, " & _
                                      "ShiftCount, KikakuShiftCount, BcsCsv, " & _
                                      "EditPcName, New, " & _
                                      "CreateDate, UpdateDate, " & _
                                      "RowNo1, RowNo2, RowNo3, RowNo4, RowNo5, RowNo6, RowNoAuto, " & _
                                      "SetShiftAuto, ExcelYosiki, ExcelNo, " & _
                                      "ExcelPageNoFlag, " & _
                                      "Menseki, TuboTanka) VALUES ("
        If bSetMitID = True Then
            ' rsSrc("id") finds the ID column because SqlDataReader falls back to a
            ' case-insensitive name match. The same holds for "kingaku" below.
            szSQL_Insert = szSQL_Insert & rsSrc("id") & ", "
        End If
        ' Most amounts are appended raw, but Arari and ArariRitu go through
        ' GetNullStringSingleQuate. KojiYosiki is passed through Get1or0FromTrueOrFalse.
        szSQL_Insert = szSQL_Insert & "'" & GetStrSql(rsSrc("No")) & "', " & rsSrc("SheetNo") & ", " & _
                                      GetDateNull(rsSrc("Date")) & ", " & _
                                      Get1or0FromTrueOrFalse(rsSrc("KojiYosiki")) & ", " & rsSrc("TaxKubun") & ", " & _
                                      rsSrc("TaxRate") & ", " & rsSrc("TaxDecimal") & ", " & rsSrc("HasuDecimal") & ", " & _
                                      rsSrc("kingaku") & ", " & rsSrc("Tax") & ", " & rsSrc("KingakuTax") & ", " & _
                                      GetNullStringSingleQuate(rsSrc("Arari")) & ", " & _
                                      GetNullStringSingleQuate(rsSrc("ArariRitu")) & ", " & _
                                      rsSrc("ZenkaiSeikyuKingaku") & ", " & rsSrc("NyukinKingaku") & ", " & _
                                      rsSrc("KurikosiKingaku") & ", " & rsSrc("KonkaiSeikyuKingaku") & ", " & _
                                      rsSrc("OrderID") & ", " & _
                                      "'" & GetStrSql(rsSrc("Atena")) & "', '" & GetStrSql(rsSrc("Keisho")) & "', '" & _
                                      GetStrSql(rsSrc("AtesakiYubin")) & "', '" & _
                                      GetStrSql(rsSrc("AtesakiAdr")) & "', '" & _
                                      GetStrSql(rsSrc("AtesakiEigyo")) & "', '" & _
                                      GetStrSql(rsSrc("AtesakiTanto")) & "', " & _
                                      "'" & GetStrSql(rsSrc("Kenmei")) & "', " & _
                                      "'" & GetStrSql(rsSrc("FileInfo")) & "', " & _
                                      "'" & GetStrSql(rsSrc("Basho")) & "', '" & _
                                      GetStrSql(rsSrc("Gaiyo")) & "', " & _
                                      "'" & GetStrSql(rsSrc("KojiKikan")) & "', '" & _
                                      GetStrSql(rsSrc("Jyoken")) & "', " & _
                                      "'" & GetStrSql(rsSrc("YukoKikanStr")) & "', '" & _
                                      GetStrSql(rsSrc("Corp")) & "', '" & _
                                      GetStrSql(rsSrc("Eigyosho")) & "', " & _
                                      "'" & GetStrSql(rsSrc("Yubin")) & "', '" & _
                                      GetStrSql(rsSrc("Address")) & "', "
        ' Tel through Koza6 are text and follow the same quote-after-GetStrSql pattern as the
        ' address block above.
        szSQL_Insert = szSQL_Insert & "'" & GetStrSql(rsSrc("Tel")) & "', '" & _
                                      GetStrSql(rsSrc("Fax")) & "', '" & _
                                      GetStrSql(rsSrc("URL")) & "', '" & _
                                      GetStrSql(rsSrc("Email")) & "', '" & _
                                      GetStrSql(rsSrc("Tanto")) & "', " & _
                                      "'" & GetStrSql(rsSrc("TantoTel")) & "', '" & _
                                      GetStrSql(rsSrc("TantoFax")) & "', '" & _
                                      GetStrSql(rsSrc("TantoEmail")) & "', '" & _
                                      GetStrSql(rsSrc("Koza1")) & "', '" & _
                                      GetStrSql(rsSrc("Koza2")) & "', '" & _
                                      GetStrSql(rsSrc("Koza3")) & "', '" & _
                                      GetStrSql(rsSrc("Koza4")) & "', '" & _
                                      GetStrSql(rsSrc("Koza5")) & "', '" & _
                                      GetStrSql(rsSrc("Koza6")) & "', " & _
                                      GetDateNull(rsSrc("dSeikyu")) & ", " & Get1or0FromTrueOrFalse(rsSrc("bSeikyu")) & ", " & _
                                      Get1or0FromTrueOrFalse(rsSrc("bOvwDis")) & ", '" & _
                                      GetStrSql(rsSrc("Biko")) & "', "
        ' The print settings are all appended raw, except SameYosiki, which goes through
        ' Get1or0FromTrueOrFalse like the other flag columns.
        szSQL_Insert = szSQL_Insert & rsSrc("PrnSep") & ", " & rsSrc("FontSetInd") & ", " & _
                                      Get1or0FromTrueOrFalse(rsSrc("SameYosiki")) & ", " & _
                                      rsSrc("PrnLayout1") & ", " & _
                                      rsSrc("PrnLayout2") & ", " & _
                                      rsSrc("PrnSize1") & ", " & rsSrc("PrnSize2") & ", " & _
                                      rsSrc("PrnSizeW1") & ", " & rsSrc("PrnSizeH1") & ", " & _
                                      rsSrc("PrnSizeW2") & ", " & rsSrc("PrnSizeH2") & ", " & _
                                      rsSrc("PrnOrientation1") & ", " & rsSrc("PrnOrientation2") & ", " & _
                                      rsSrc("PrnLM1") & ", " & rsSrc("PrnTM1") & ", " & _
                                      rsSrc("PrnRM1") & ", " & rsSrc("PrnBM1") & ", " & _
                                      rsSrc("PrnLM2") & ", " & rsSrc("PrnTM2") & ", " & _
                                      rsSrc("PrnRM2") & ", " & rsSrc("PrnBM2") & ", "

        ' EditPcName is the only column here that uses GetNullStringSQ. CreateDate and UpdateDate
        ' are copied through GetDateTimeNull, so the copy keeps the source row's timestamps, while
        ' New takes iNewFlag.
        szSQL_Insert = szSQL_Insert & rsSrc("Seiyaku") & ", '" & GetStrSql(rsSrc("MinusChar")) & "', " & _
                                      rsSrc("MinusKingakuAka") & ", " & rsSrc("MeishoKikaku") & ", " & _
                                      rsSrc("TankaNo") & ", " & rsSrc("GoukeiTaxFmt") & ", " & _
                                      rsSrc("GoukeiKingakuNoTaxFmt") & ", " & rsSrc("GoukeiKingakuTaxFmt") & ", " & _
                                      rsSrc("ShiftCount") & ", " & rsSrc("KikakuShiftCount") & ", " & _
                                      rsSrc("BcsCsv") & ", " & _
                                      GetNullStringSQ(rsSrc("EditPcName")) & ", " & _
                                      iNewFlag & ", " & _
                                      GetDateTimeNull(rsSrc("CreateDate")) & ", " & _
                                      GetDateTimeNull(rsSrc("UpdateDate")) & ", "

        ' The final group ends with " )", which closes the VALUES list opened above.
        szSQL_Insert = szSQL_Insert & rsSrc("RowNo1") & ", " & rsSrc("RowNo2") & ", " & _
                                      rsSrc("RowNo3") & ", " & rsSrc("RowNo4") & ", " & _
                                      rsSrc("RowNo5") & ", " & rsSrc("RowNo6") & ", " & _
                                      rsSrc("RowNoAuto") & ", " & _
                                      rsSrc("SetShiftAuto") & ", " & rsSrc("ExcelYosiki") & ", " & _
                                      rsSrc("ExcelNo") & ", " & _
                                      rsSrc("ExcelPageNoFlag") & ", " & _
                                      rsSrc("Menseki") & ", " & rsSrc("TuboTanka") & " )"

        CopyMitumoriTableExGetInsertString = szSQL_Insert
    End Function

    ''' <summary>
    ''' szTitle fills FileInfo through GetStrSql and Kenmei with a length of 100. Basho, Gaiyo and
    ''' Jyoken start as empty strings, and Tanto, TantoEmail, TantoTel, TantoFax and Biko also start
    ''' empty.
    ''' </summary>
    Public Sub CreateNewRecord(ByVal szTitle As String, _
    ByVal bTmpFlag As String, _
    ByVal szMitNo As String, _
    ByVal szAtena As String, _
    ByVal szKeisho As String, _
    ByVal iTankaNo As Integer)
        '見積書作成で使用開始ボタン押下時に、見積書新規レコードを作成する

        Dim szBasho As String = szTitle

        Dim szSQL As String
        Dim szTable As String
        Dim cnn As SqlClient.SqlConnection = Nothing
        Try

            ' bTmpFlag is a string parsed with CBool. "True" or "False" work, but a string CBool
            ' cannot parse throws and ends in the failure message.
            If CBool(bTmpFlag) = False Then
                szTable = "t_Mitumori"
            Else
                szTable = "t_tMitumori"
            End If
            szSQL = "INSERT INTO " & szTable & " ("
            If CBool(bTmpFlag) = True Then
                szSQL = szSQL & "ID, "
            End If
            szSQL = szSQL & "FileInfo, No, Date, KojiYosiki, " & _
                            "TaxKubun, TaxRate, TaxDecimal, HasuDecimal, " & _
                            "Kingaku, Tax, KingakuTax, " & _
                            "ZenkaiSeikyuKingaku, NyukinKingaku, " & _
                            "KurikosiKingaku, KonkaiSeikyuKingaku, "
            szSQL = szSQL & "Atena, Keisho, Kenmei, Basho, Gaiyo, " & _
                            "Jyoken, Corp, Eigyosho, "
            szSQL = szSQL & "Yubin, Address, Tel, Fax, URL, Email, Tanto, TantoEmail, " & _
                            "TantoTel, TantoFax, Koza1, Koza2, Koza3, Koza4, Koza5, Koza6, Biko, "
            szSQL = szSQL & "PrnSep, FontSetInd, " & _
                            "PrnLayout1, PrnLayout2, PrnSize1, PrnSize2, " & _
                            "PrnSizeW1, PrnSizeH1, PrnSizeW2, PrnSizeH2, " & _
                            "PrnOrientation1, PrnOrientation2, "
            szSQL = szSQL & "PrnLM1, PrnTM1, PrnRM1, PrnBM1, PrnLM2, PrnTM2, PrnRM2, PrnBM2, "
            szSQL = szSQL & "Seiyaku, MinusChar, MinusKingakuAka, " & _
                            "MeishoKikaku, TankaNo, GoukeiTaxFmt, " & _
                            "GoukeiKingakuNoTaxFmt, GoukeiKingakuTaxFmt, " & _
                            "ShiftCount, KikakuShiftCount, BcsCsv, EditPcName, " & _
                            "New, CreateDate, UpdateDate, "
            szSQL = szSQL & "RowNo1, RowNo2, RowNo3, RowNo4, RowNo5, RowNo6, " & _
                            "RowNoAuto "
            szSQL = szSQL & ") VALUES ("
            If CBool(bTmpFlag) = True Then
                szSQL = szSQL & igMitID & ", "
            End If

            szSQL = szSQL & "'" & GetStrSql(szTitle) & "', " & _
                            "'" & GetStrSql(szMitNo) & "', " & _
                            "'" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "', " & _
                            CInt(bgKoji) & ", "
            ' The seven zeros fill Kingaku, Tax, KingakuTax, ZenkaiSeikyuKingaku, NyukinKingaku,
            ' KurikosiKingaku and KonkaiSeikyuKingaku, in that order.
            szSQL = szSQL & igTaxKubun & "," & igTaxRate & "," & igTaxDecimal & "," & igHasuDecimal & ",0, 0, 0, 0, 0, 0, 0, "
            ' Atena is given a length of 100 and Keisho a length of 10 for GetStrLenSql.
            szSQL = szSQL & "'" & GetStrLenSql(szAtena, 100) & "', '" & _
                            GetStrLenSql(szKeisho, 10) & "', '" & _
                            GetStrLenSql(szTitle, 100) & "', '', '', '', "
            szSQL = szSQL & "'" & GetStrLenSql(szgCorpName, 100) & "', " & _
                            "'" & GetStrLenSql(szg営業所名, 100) & "', " & _
                            "'" & GetStrLenSql(szgYubin, 10) & "', " & _
                            "'" & GetStrLenSql(szgAdr, 100) & "', " & _
                            "'" & GetStrLenSql(szgTel, 20) & "', " & _
                            "'" & GetStrLenSql(szgFax, 20) & "', " & _
                            "'" & GetStrLenSql(szgUrl, 50) & "', " & _
                            "'" & GetStrLenSql(szgEmail, 50) & "', " & _
                            "'', '', '', '', '" & _
                            GetStrLenSql(szgKoza1, 100) & "', '" & _
                            GetStrLenSql(szgKoza2, 100) & "', '" & _
                            GetStrLenSql(szgKoza3, 100) & "', '" & _
                            GetStrLenSql(szgKoza4, 100) & "', '" & _
                            GetStrLenSql(szgKoza5, 100) & "', '" & _
                            GetStrLenSql(szgKoza6, 100) & "', '', "

            ' After the two layout numbers come PrnSize1/2 = 1, the four PrnSizeW/H = 0 and
            ' PrnOrientation1/2 = 1. The next line holds the left, top, right and bottom margins
            ' for the first layout, then for the second.
            szSQL = szSQL & CInt(bgPrnSep12) & ", 0, " & igPrnLayoutNo1 & ", " & igPrnLayoutNo2 & _
                            ", 1, 1, 0, 0, " & _
                            "0, 0, 1, 1, "
            szSQL = szSQL & "10, 10, 2, 2, 10, 10, 2, 2, "
            ' The three totals-format columns start at PRNGOUKEI_YENBAR.
            ' ShiftCount and KikakuShiftCount start at 4, and BcsCsv starts at 0.
            szSQL = szSQL & "0, '-', 0, " & igMeishoKikaku & ", " & iTankaNo & ", " & PRNGOUKEI_YENBAR & ", " & _
                            PRNGOUKEI_YENBAR & ", " & PRNGOUKEI_YENBAR & ", 4, 4, " & 0 & ", " & _
                            GetNullStringSQ(GetHostName()) & ", "
            ' New = 1 marks the row as new. UpdateRecordExHyoFromTmpBody sets it back to 0 on
            ' save.
            szSQL = szSQL & "1, "
            szSQL = szSQL & "'" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "', '" & _
                            Format(Now(), "yyyy/MM/dd HH:mm:ss") & "', "
            ' The numbering globals are offset by one against the columns: igRowNoFmt0 goes to
            ' RowNo1, and so on up to igRowNoFmt5 in RowNo6. GetMitumoriTable reads them back with
            ' the same offset.
            szSQL = szSQL & igRowNoFmt0 & ", " & _
                            igRowNoFmt1 & ", " & _
                            igRowNoFmt2 & ", " & _
                            igRowNoFmt3 & ", "
            szSQL = szSQL & igRowNoFmt4 & ", " & _
                            igRowNoFmt5 & ", "
            ' RowNoAuto stores bgSetItemNo as 1 or 0, and GetMitumoriTable converts it back into
            ' bgSetItemNo.
            If bgSetItemNo = True Then
                szSQL = szSQL & "1 "
            Else
                szSQL = szSQL & "0 "
            End If
            szSQL = szSQL & ")"

            ' Both branches connect through bgServer, including the t_tMitumori branch.
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            If CBool(bTmpFlag) = False Then
                ' The insert and the identity lookup run in one batch, so SCOPE_IDENTITY reports
                ' the ID of this row. Only the t_Mitumori path does this; the t_tMitumori path
                ' inserts igMitID explicitly and leaves it unchanged.
                cmd.CommandText = szSQL & "; SELECT CAST(SCOPE_IDENTITY() AS int)"
                igMitID = CInt(cmd.ExecuteScalar())
            Else
                cmd.ExecuteNonQuery()
            End If
            cnn.Close()

        Catch ex As Exception
            MsgBox("見積書新規レコード作成に失敗しました", MsgBoxStyle.Exclamation)
        Finally
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Public Function IsLayerMitumori(ByVal iID As Integer) As Boolean
        '指定されたIDの見積書にレイヤーが含まれていればTrueを返す

        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rs As SqlClient.SqlDataReader = Nothing
        Try
            ' Category 2 rows are the ones counted as layers. Any row found returns True, and any
            ' error returns False.
            Dim szSQL As String = "SELECT Category FROM t_MitMeisai WHERE MitID = " & iID & " AND Category = " & MITMCAT_OYA
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)

            cnn.Open()
            rs = cmd.ExecuteReader
            ' Only existence matters, so the first row read decides the answer even when the query
            ' matches many rows.
            If rs.Read = False Then
                IsLayerMitumori = False
            Else
                IsLayerMitumori = True
            End If
            rs.Close()
            cnn.Close()
        Catch ex As Exception
            IsLayerMitumori = False
        Finally
            If rs IsNot Nothing Then rs.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Loads the numbering and layout settings of a saved estimate into globals. For MeishoKikaku,
    ''' RowNo1 to RowNo6 and RowNoAuto, this reverses what CreateNewRecord writes from the same
    ''' globals.
    ''' </summary>
    Public Sub GetMitumoriTable(ByVal iMitID As Integer)
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rs As SqlClient.SqlDataReader = Nothing
        Try
            Dim szSQL As String = "SELECT * FROM t_Mitumori WHERE ID = " & iMitID.ToString
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rs = cmd.ExecuteReader
            ' With no row the globals keep their previous values. A conversion error part-way
            ' leaves the earlier fields updated and the rest unchanged, with no message.
            If rs.Read = True Then
                igMeishoKikaku = rs("MeishoKikaku")
                igTankaNo = rs("TankaNo")
                igShiftCount = rs("ShiftCount")
                igKikakuShiftCount = rs("KikakuShiftCount")
                ' RowNo1 fills igRowNoFmt0, and each later column fills the global one number
                ' lower, matching the offset used in CreateNewRecord.
                igRowNoFmt0 = rs("RowNo1")
                igRowNoFmt1 = rs("RowNo2")
                igRowNoFmt2 = rs("RowNo3")
                igRowNoFmt3 = rs("RowNo4")
                igRowNoFmt4 = rs("RowNo5")
                igRowNoFmt5 = rs("RowNo6")
                ' RowNoAuto and SetShiftAuto are converted to Boolean on assignment, so any
                ' nonzero value becomes True.
                bgSetItemNo = rs("RowNoAuto")
                bgSetShiftAuto = rs("SetShiftAuto")
            End If
            rs.Close()
            cnn.Close()
        Catch ex As Exception
        Finally
            If rs IsNot Nothing Then rs.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Sub

    Public Function GetMinLayer(ByVal iMitID As Integer) As Integer
        '見積書明細テーブルから最小のLayNoの値を求める
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rs As SqlClient.SqlDataReader = Nothing
        Try
            ' This reads the saved t_MitMeisai, so lines that exist only in tblMeisaiTmp are not
            ' considered. For example, LayNo values 3, 1 and 2 return 1.
            Dim szSQL As String = "SELECT MIN(LayNo) AS MinLayNo FROM t_MitMeisai WHERE MitID = " & iMitID.ToString
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rs = cmd.ExecuteReader
            ' MIN over no rows gives NULL, so an estimate with no lines returns 0, the same value
            ' as an error.
            If rs.Read = False Then
                GetMinLayer = 0
            Else
                If TypeOf rs("MinLayNo") Is DBNull Then
                    GetMinLayer = 0
                Else
                    ' A negative LayNo would be returned as it is, since only NULL is replaced by
                    ' 0.
                    GetMinLayer = CInt(rs("MinLayNo"))
                End If
            End If
            rs.Close()
            cnn.Close()
        Catch ex As Exception
            GetMinLayer = 0
        Finally
            If rs IsNot Nothing Then rs.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Function

    Public Function GetHasuDecimal(ByVal iMitID As Integer) As Integer
        '見積書テーブルから端数処理の値を求める
        Dim cnn As SqlClient.SqlConnection = Nothing
        Dim rs As SqlClient.SqlDataReader = Nothing
        Try
            ' HasuDecimal is read from the saved t_Mitumori row, not the working copy.
            Dim szSQL As String = "SELECT HasuDecimal FROM t_Mitumori WHERE ID = " & iMitID.ToString
            cnn = New SqlClient.SqlConnection(GetCnStringMitumori(bgServer))
            Dim cmd As New SqlClient.SqlCommand(szSQL, cnn)
            cnn.Open()
            rs = cmd.ExecuteReader
            ' 1 is returned for a missing row, a NULL value or any error.
            If rs.Read = False Then
                GetHasuDecimal = 1
            Else
                If TypeOf rs("HasuDecimal") Is DBNull Then
                    GetHasuDecimal = 1
                Else
                    ' The column value is converted to Integer on assignment.
                    GetHasuDecimal = rs("HasuDecimal")
                End If
            End If
            rs.Close()
            cnn.Close()
        Catch ex As Exception
            GetHasuDecimal = 1
        Finally
            If rs IsNot Nothing Then rs.Close()
            If cnn IsNot Nothing Then cnn.Close()
        End Try
    End Function
    Public Function GetTuboTanka(ByVal cMenseki As Decimal, _
    ByVal cKingakuNoTax As Decimal) As Decimal
        Dim cTuboTanka As Decimal
        ' Zero area returns 0 instead of dividing by zero. For example, 3,000,000 / 30 = 100,000.
        ' The result is not rounded here, so 1,000 / 3 keeps its full Decimal fraction.
        If cMenseki = 0 Then
            cTuboTanka = 0
        Else
            ' The sign follows normal division, so a negative amount over a positive area gives a
            ' negative result, as in -600,000 / 20 = -30,000.
            cTuboTanka = cKingakuNoTax / cMenseki
        End If
        GetTuboTanka = cTuboTanka
    End Function
End Module
