''' <summary>
''' Holds the program's shared state as public module fields and constants: mode, running totals,
''' print layout choices, grid column indexes, row-number formats, window geometry and the help file
''' location. InitGlobalVar is the setup entry point. It fills the help path and mode ids, reads the
''' ini settings, derives the layer values from igMitID, loads saved window geometry through
''' ReadMitMeisaiXml in ModXml, and in detail mode fetches the linked table. Every field is Public,
''' so any code can read or overwrite it, and a field holds its intended value only after
''' InitGlobalVar and the settings readers have run.
''' </summary>
Module ModVariable

    ''' <summary>
    ''' Set to 1 by InitGlobalVar; nothing else in this module assigns it.
    ''' </summary>
    Public igNumLic As Integer

    ''' <summary>
    ''' Defaults to detail mode, so InitGlobalVar fetches the linked table unless igMode is changed
    ''' to VB25MITMEISAIMODE_KAISO first. Using a constant declared further down is allowed because
    ''' VB resolves constants at compile time, whatever their order.
    ''' </summary>
    Public igMode As Integer = VB25MITMEISAIMODE_MEISAI
    ''' <summary>
    ''' Running totals start at zero; amounts are Decimal to stay exact, and dgGoukeiArariRitu is
    ''' the one Double among them.
    ''' </summary>
    Public cgGoukeiNoTax As Decimal = 0
    Public cgTax As Decimal = 0
    Public cgGoukeiTax As Decimal = 0
    Public cgGoukeiArari As Decimal = 0
    Public dgGoukeiArariRitu As Double = 0
    Public cgMenseki As Decimal = 0
    Public cgTuboTanka As Decimal = 0
    Public igExcelYosiki As Integer
    Public igExcelNo As Integer
    Public igExcelPageNoFlag As Integer
    Public igGoukeiTaxFmt As Integer
    Public igGoukeiKingakuNoTaxFmt As Integer
    Public igGoukeiKingakuTaxFmt As Integer
    Public bgPrnSep12 As Boolean
    Public bgFontSetInd As Boolean
    Public bgSameYosiki As Boolean
    Public igPrnLayoutNo1 As Integer
    Public igPrnLayoutNo2 As Integer
    Public igPrnSize1 As Integer
    Public igPrnSize2 As Integer
    Public igPrnOrientation1 As Integer
    Public igPrnOrientation2 As Integer
    Public szgMinusChar As String
    Public bgMinusKingakuAka As Boolean
    ''' <summary>
    ''' Document-kind codes run from 1 to 6 with no zero, so an Integer left at its default of 0
    ''' matches none of them.
    ''' </summary>
    Public Const PRNCAT_MITUMORI = 1
    Public Const PRNCAT_NOUHIN = 2
    Public Const PRNCAT_SEIKYU = 3
    Public Const PRNCAT_URIAGE = 4
    Public Const PRNCAT_JYURYO = 5
    Public Const PRNCAT_ARARI = 6
    ''' <summary>
    ''' PAGE_NONE is 0, so an Integer left at its default already equals it.
    ''' </summary>
    Public Const PAGE_NONE = 0
    Public Const PAGE_NO = 1
    Public Const PAGE_NOSUM = 2
    Public Const PRNHM_H = 1
    Public Const PRNHM_HM = 2
    Public Const PRNHM_M = 3
    ''' <summary>
    ''' The size and orientation codes both start at 1, so an Integer left at 0 matches neither
    ''' value of either pair.
    ''' </summary>
    Public Const PRNSIZE_A4 = 1
    Public Const PRNSIZE_B5 = 2
    Public Const PRNORIEN_V = 1
    Public Const PRNORIEN_H = 2
    ''' <summary>
    ''' Row counts for each combination of style, paper and orientation. In every pair the vertical
    ''' count exceeds the horizontal one, and A4 exceeds B5; for example, HM on A4 gives 16 vertical
    ''' against 11 horizontal.
    ''' </summary>
    Public Const NUMMEISAI_HM_A4_H = 11
    Public Const NUMMEISAI_HM_A4_V = 16
    Public Const NUMMEISAI_HM_B5_H = 9
    Public Const NUMMEISAI_HM_B5_V = 12
    Public Const NUMMEISAI_M_A4_H = 17
    Public Const NUMMEISAI_M_A4_V = 24
    Public Const NUMMEISAI_M_B5_H = 14
    Public Const NUMMEISAI_M_B5_V = 20


    ''' <summary>
    ''' Fixed layout ids run consecutively from 999 through 1028, thirty ids in all. Because
    ''' PRNLAYIND_STARTID equals the first of them, subtracting it gives a zero-based offset from 0
    ''' to 29; for example, 1001 - 999 = 2.
    ''' </summary>
    Public Const PRNLAYIND_STARTID = 999
    Public Const PRNLAYIND_ADRN_A4_V = 999
    Public Const PRNLAYIND_ADRS_A4_V = 1000
    ''' <summary>
    ''' Standard layouts come in colour blocks of four ids, ordered A4 vertical, A4 horizontal, B5
    ''' vertical, B5 horizontal. They start at 1001 and advance by 4 per colour, so pink starts at
    ''' 1017.
    ''' </summary>
    Public Const PRNLAYIND_STD_A4_V = 1001
    Public Const PRNLAYIND_STD_A4_H = 1002
    Public Const PRNLAYIND_STD_B5_V = 1003
    Public Const PRNLAYIND_STD_B5_H = 1004
    Public Const PRNLAYIND_STD_A4_V_GREEN = 1005
    Public Const PRNLAYIND_STD_A4_H_GREEN = 1006
    Public Const PRNLAYIND_STD_B5_V_GREEN = 1007
    Public Const PRNLAYIND_STD_B5_H_GREEN = 1008
    Public Const PRNLAYIND_STD_A4_V_CREEM = 1009
    Public Const PRNLAYIND_STD_A4_H_CREEM = 1010
    Public Const PRNLAYIND_STD_B5_V_CREEM = 1011
    Public Const PRNLAYIND_STD_B5_H_CREEM = 1012
    Public Const PRNLAYIND_STD_A4_V_BLUE = 1013
    Public Const PRNLAYIND_STD_A4_H_BLUE = 1014
    Public Const PRNLAYIND_STD_B5_V_BLUE = 1015
    Public Const PRNLAYIND_STD_B5_H_BLUE = 1016
    Public Const PRNLAYIND_STD_A4_V_PINK = 1017
    Public Const PRNLAYIND_STD_A4_H_PINK = 1018
    Public Const PRNLAYIND_STD_B5_V_PINK = 1019
    Public Const PRNLAYIND_STD_B5_H_PINK = 1020

    ''' <summary>
    ''' GB2108 alone has five ids, 1024 to 1028, but only one name constant and one row count, so
    ''' those constants cannot tell the five apart.
    ''' </summary>
    Public Const PRNLAYIND_GB834 = 1021
    Public Const PRNLAYIND_GB884 = 1022
    Public Const PRNLAYIND_GB1176 = 1023
    Public Const PRNLAYIND_GB2108M = 1024
    Public Const PRNLAYIND_GB2108N = 1025
    Public Const PRNLAYIND_GB2108S = 1026
    Public Const PRNLAYIND_GB2108U = 1027
    Public Const PRNLAYIND_GB2108J = 1028

    ''' <summary>
    ''' Equals the count of fixed ids from 999 to 1028 above, so adding a fixed layout means
    ''' changing both.
    ''' </summary>
    Public Const NUMTEIKEILAYOUT = 30
    ''' <summary>
    ''' Display names pair one to one with the PRNLAYIND ids of the same suffix.
    ''' </summary>
    Public Const PRNLAYNAME_ADRN_A4_V = "住所有 納品 A4 縦"
    Public Const PRNLAYNAME_ADRS_A4_V = "住所有 請求 A4 縦"

    Public Const PRNLAYNAME_STD_A4_V = "標準　A4　縦　ｸﾞﾚｲ"
    Public Const PRNLAYNAME_STD_A4_H = "標準　A4　横　ｸﾞﾚｲ"
    Public Const PRNLAYNAME_STD_B5_V = "標準　B5　縦　ｸﾞﾚｲ"
    Public Const PRNLAYNAME_STD_B5_H = "標準　B5　横　ｸﾞﾚｲ"
    Public Const PRNLAYNAME_STD_A4_V_GREEN = "標準　A4　縦　緑"
    Public Const PRNLAYNAME_STD_A4_H_GREEN = "標準　A4　横　緑"
    Public Const PRNLAYNAME_STD_B5_V_GREEN = "標準　B5　縦　緑"
    Public Const PRNLAYNAME_STD_B5_H_GREEN = "標準　B5　横　緑"
    Public Const PRNLAYNAME_STD_A4_V_CREEM = "標準　A4　縦　ｸﾘｰﾑ"
    Public Const PRNLAYNAME_STD_A4_H_CREEM = "標準　A4　横　ｸﾘｰﾑ"
    Public Const PRNLAYNAME_STD_B5_V_CREEM = "標準　B5　縦　ｸﾘｰﾑ"
    Public Const PRNLAYNAME_STD_B5_H_CREEM = "標準　B5　横　ｸﾘｰﾑ"
    Public Const PRNLAYNAME_STD_A4_V_BLUE = "標準　A4　縦　青"
    Public Const PRNLAYNAME_STD_A4_H_BLUE = "標準　A4　横　青"
    Public Const PRNLAYNAME_STD_B5_V_BLUE = "標準　B5　縦　青"
    Public Const PRNLAYNAME_STD_B5_H_BLUE = "標準　B5　横　青"
    Public Const PRNLAYNAME_STD_A4_V_PINK = "標準　A4　縦　ﾋﾟﾝｸ"
    Public Const PRNLAYNAME_STD_A4_H_PINK = "標準　A4　横　ﾋﾟﾝｸ"
    Public Const PRNLAYNAME_STD_B5_V_PINK = "標準　B5　縦　ﾋﾟﾝｸ"
    Public Const PRNLAYNAME_STD_B5_H_PINK = "標準　B5　横　ﾋﾟﾝｸ"

    Public Const PRNLAYNAME_GB834 = "ﾋｻｺﾞ　GB834"
    Public Const PRNLAYNAME_GB884 = "ﾋｻｺﾞ　GB884"
    Public Const PRNLAYNAME_GB1176 = "ﾋｻｺﾞ　GB1176"
    Public Const PRNLAYNAME_GB2108 = "ﾋｻｺﾞ　GB2108"

    Public Const NUMMAXSTDLAYOUT = 5000
    Public Const NUMMAXTEIKEILAYOUT = 6000

    Public Const NUMMEISAI_GB834 = 16
    Public Const NUMMEISAI_GB884 = 19
    Public Const NUMMEISAI_GB1176 = 13
    Public Const NUMMEISAI_GB2108 = 19

    ''' <summary>
    ''' These start empty, and nothing in this module assigns them.
    ''' </summary>
    Public szgNebiki As String = ""
    Public szgShokei As String = ""
    Public szgZappi As String = ""
    Public szgRomuhi As String = ""


    Public Const ROWCAT_MIT = 1
    Public Const ROWCAT_GEN = 2

    Public Const MEISHOKIKAKU_TATE = 1
    Public Const MEISHOKIKAKU_YOKO = 2
    Public Const MEISHOKIKAKU_MEISHO = 3

    ''' <summary>
    ''' Defaults to MEISHOKIKAKU_TATE, one of the three codes just above.
    ''' </summary>
    Public igMeishoKikaku As Integer = MEISHOKIKAKU_TATE

    Public Const MITMALN_LEFT = 1
    Public Const MITMALN_CENTER = 2
    Public Const MITMALN_RIGHT = 3

    ''' <summary>
    ''' Row category codes run from 1 to 16; MITMCAT_ZAPPI and MITMCAT_ROMUHI sit apart from the
    ''' rest but continue the same sequence.
    ''' </summary>
    Public Const MITMCAT_NORMAL = 1
    Public Const MITMCAT_OYA = 2
    Public Const MITMCAT_SHOUKEI = 3
    Public Const MITMCAT_GOUKEI = 4
    Public Const MITMCAT_KINGAKUNOTAX = 5
    Public Const MITMCAT_TAX = 6
    Public Const MITMCAT_KINGAKUTAX = 7
    Public Const MITMCAT_RANGAI = 8
    Public Const MITMCAT_HOJYO = 9
    Public Const MITMCAT_DAIKAOYA = 10
    Public Const MITMCAT_BESSIOYA = 11
    Public Const MITMCAT_ELEMENTOYA = 12
    Public Const MITMCAT_QBEKEI = 13
    Public Const MITMCAT_NEBIKI = 14

    Public Const MITMCAT_ZAPPI = 15
    Public Const MITMCAT_ROMUHI = 16

    ''' <summary>
    ''' Fixed row numbers are spaced 100 apart from 30100 and pair by name with
    ''' MITMCAT_KINGAKUNOTAX, MITMCAT_TAX, MITMCAT_KINGAKUTAX and MITMCAT_RANGAI.
    ''' </summary>
    Public Const ROWNO_KINGAKUNOTAX = 30100
    Public Const ROWNO_TAX = 30200
    Public Const ROWNO_KINGAKUTAX = 30300
    Public Const ROWNO_RANGAI = 30400

    Public Const DISPDTNULL = "______年____月____日"

    ''' <summary>
    ''' Pipe-separated entries take the form "#n;prefix", with n from 0 to 8, and n matches the
    ''' ROWNO_ constants below; for example, ROWNO_ALBIG (3) selects the "#3;" entry. Entry 0 has a
    ''' single space as its prefix and no named constant.
    ''' </summary>
    Public Const ROWNO_STR = "#0; |#1;１．|#2;1.|#3;Ａ．|#4;A.|#5;（１）|#6;(1)|#7;（Ａ）|#8;(A)"
    Public Const ROWNO_NOBIG = 1
    Public Const ROWNO_NOSMA = 2
    Public Const ROWNO_ALBIG = 3
    Public Const ROWNO_ALSMA = 4
    Public Const ROWNO_NOBIGKAK = 5
    Public Const ROWNO_NOSMAKAK = 6
    Public Const ROWNO_ALBIGKAK = 7
    Public Const ROWNO_ALSMAKAK = 8

    Public Const MAXLAY = 10

    ''' <summary>
    ''' Grid column indexes run from 0 through 19 with no gaps, and the six layer columns sit at 2
    ''' to 7. They are variables rather than constants, so any code can reassign them, and each must
    ''' stay distinct from the others.
    ''' </summary>
    Public COLID As Integer = 0
    Public COLMITID As Integer = 1
    Public COLLAYNO1 As Integer = 2
    Public COLLAYNO2 As Integer = 3
    Public COLLAYNO3 As Integer = 4
    Public COLLAYNO4 As Integer = 5
    Public COLLAYNO5 As Integer = 6
    Public COLLAYNO6 As Integer = 7
    Public COLLAYNO As Integer = 8
    Public COLNOINLAY As Integer = 9
    Public COLCATEGORY As Integer = 10
    Public COLROWNO As Integer = 11
    Public COLMEISHO As Integer = 12
    Public COLKIKAKU As Integer = 13
    Public COLUNIT As Integer = 14
    Public COLNUM As Integer = 15
    Public COLTANKA As Integer = 16
    Public COLKINGAKU As Integer = 17
    Public COLARARI As Integer = 18
    Public COLBIKO As Integer = 19

    ''' <summary>
    ''' bgSuper decides whether ModXml reads and writes under MitumoriSuper or Mitumori.
    ''' </summary>
    Public bgSuper As Boolean = False
    Public bgAllUser As Boolean = True
    Public szgMitumoriFolder As String = ""
    ''' <summary>
    ''' Starts at 0; InitGlobalVar passes it to GetMinLayer, IsLayerMitumori and GetMitumoriTable.
    ''' </summary>
    Public igMitID As Integer = 0
    Public igOyaMitMeisaiID As Integer = 0
    Public igMinLayer As Integer = 0
    Public bgLayerMitumori As Boolean = False
    ''' <summary>
    ''' An upper bound of 6 gives seven slots, indices 0 to 6.
    ''' </summary>
    Public igLayNo(6) As Integer
    Public igShiftCount As Integer = 0
    Public igKikakuShiftCount As Integer = 0
    Public igRowNoFmt As Integer = 0
    Public bgSetShiftAuto As Boolean = True
    Public bgKikakuTop As Boolean = False
    Public bgSetItemNo As Boolean = True
    Public bgCopyTankaBiko As Boolean = False
    ''' <summary>
    ''' ReadMitMeisaiXml fills these from MitMeisai.xml; a non-numeric value becomes 0, and a failed
    ''' read leaves the current values.
    ''' </summary>
    Public igLeft As Integer = 0
    Public igTop As Integer = 0
    Public igWidth As Integer = 0
    Public igHeight As Integer = 0
    ''' <summary>
    ''' Filled from MitHyosi.xml; a non-numeric width or height falls back to 600 by 400 rather than
    ''' 0.
    ''' </summary>
    Public igHyosiLeft As Integer = 0
    Public igHyosiTop As Integer = 0
    Public igHyosiWidth As Integer = 0
    Public igHyosiHeight As Integer = 0

    Public igSelRomuTodoIndex As Integer = 0
    Public igSelRomuKoshuIndex As Integer = 0

    ''' <summary>
    ''' The upper bound is VB25MITMEISAIMODE_MEISAI + 1 = 3, giving indices 0 to 3, so both mode
    ''' codes 1 and 2 are valid indexes.
    ''' </summary>
    Public igID(VB25MITMEISAIMODE_MEISAI + 1) As Integer

    Public Const VB25MITMEISAIMODE_KAISO = 1
    Public Const VB25MITMEISAIMODE_MEISAI = 2

    ''' <summary>
    ''' Default row-number formats take values from the 0 to 8 range of ROWNO_STR; for example,
    ''' igRowNoFmt1 = 3 picks the "#3;" entry, ROWNO_ALBIG.
    ''' </summary>
    Public igRowNoFmt0 As Integer = 0
    Public igRowNoFmt1 As Integer = 3
    Public igRowNoFmt2 As Integer = 1
    Public igRowNoFmt3 As Integer = 6
    Public igRowNoFmt4 As Integer = 2
    Public igRowNoFmt5 As Integer = 4
    Public bgRowNoAuto As Boolean = True

    Public igTankaNo As Integer = 1

    ''' <summary>
    ''' A relative folder; InitGlobalVar builds szgHelpFile without using it.
    ''' </summary>
    Public szgHelpFolder As String = "html/Mitumori/"
    Public szgHelpFile As String = ""

    ''' <summary>
    ''' The order matters: help path and mode ids come first, then ini settings, then the three
    ''' lookups keyed on igMitID, then window geometry. The linked-table fetch runs last and only in
    ''' detail mode.
    ''' </summary>
    Public Sub InitGlobalVar()
        ' The help path is GetAppPath's result with Mitumori.chm appended after AppendBackslash.
        szgHelpFile = GetAppPath()
        AppendBackslash(szgHelpFile)
        szgHelpFile = szgHelpFile & "Mitumori.chm"
        bgServer = True
        igNumLic = 1
        ' Both mode slots are reset to 0 on every initialisation.
        igID(VB25MITMEISAIMODE_KAISO) = 0
        igID(VB25MITMEISAIMODE_MEISAI) = 0
        szgLocalInstance = "k_core"

        '.iniファイル読み込み
        ReadMitMeisaiIniFile()
        ' These calls take igMitID, so it must hold the intended id by now; the ini read is the
        ' only call made before them here.
        igMinLayer = GetMinLayer(igMitID)
        bgLayerMitumori = IsLayerMitumori(igMitID)
        'Xml設定ファイル読み込み
        ReadMitMeisaiXml()
        ' In KAISO mode the table is not fetched here.
        If igMode = VB25MITMEISAIMODE_MEISAI Then
            'リンクテーブル取得
            GetMitumoriTable(igMitID)
        End If
    End Sub

    ''' <summary>
    ''' Two sets of four values, all defaulting to 0, suffixed 1 and 2 like the paired
    ''' igPrnLayoutNo, igPrnSize and igPrnOrientation fields.
    ''' </summary>
    Public igPrnLM1 As Integer = 0
    Public igPrnTM1 As Integer = 0
    Public igPrnRM1 As Integer = 0
    Public igPrnBM1 As Integer = 0
    Public igPrnLM2 As Integer = 0
    Public igPrnTM2 As Integer = 0
    Public igPrnRM2 As Integer = 0
    Public igPrnBM2 As Integer = 0

End Module
