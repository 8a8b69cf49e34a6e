''' <summary>
''' Holds the process-wide public state that the other modules read and write in place of
''' parameters. The export routines read szgSrcFullPath and szgDstFullPath, and the Tokyo export
''' also reads szgCorp, so these must be set before either ExOutMain routine is called. Each value
''' keeps its initial setting until some caller assigns it.
''' </summary>
Module ModMain

    Public Const KCSHAPE As String = "KCSHAPE"


    Public bgAllUser As Boolean = True '全てのユーザーか？
    Public szgProductType As String = "FenvovexPM"  'バンドル製品の場合は管理者が書き込み
    Public szgUserNo As String = ""
    Public igNumLic As Integer = 1
    Public szgSheet As String = ""
    Public szgSheetXml As String = ""
    Public szgXmlFname As String = ""
    Public szgXmlFnameSrc As String = ""
    Public szgXmlFnameDst As String = ""
    Public szgXmlFolder As String = ""
    Public szgKimatuGEM As String = ""
    Public szgSinseibi As String = ""
    Public szgDaijinTijiCodeKyokaNo As String = ""
    Public szgExcelFolder As String = ""
    Public szgExcelDstFname As String = ""
    Public szgKessan As String = ""      '決算期
    Public szgKimatubi As String = ""    '期末日
    Public szgAdr As String = ""         '住所
    Public szgCorp As String = ""        '商号
    Public szgDaiName As String = ""     '代表者名
    Public bgKani As Boolean = False
    Public igKaiseiNendo As Integer = 0

    ''' <summary>
    ''' Source template path and destination path for the Excel exports: the source is copied to the
    ''' destination, and only the copy is opened and edited.
    ''' </summary>
    Public szgSrcFullPath As String = ""
    Public szgDstFullPath As String = ""
    Public szgExt As String = ""

    Public igKousinShpNum As Integer = 0
    Public bgPrintImage As Boolean = False

    Public igSeibikyoku As Integer = 0
    Public szgTodo As String = ""
    Public szgHojinNo As String = ""
End Module
