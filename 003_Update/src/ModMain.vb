Imports System.Net
Imports System.Net.Sockets

Module ModMain

    ''' <summary>
    ''' Base address probed by CheckConnectInetServer before any update data is fetched.
    ''' </summary>
    Public Const SERVERURL As String = "http://update1.evbenex.co.jp"
    ''' <summary>
    ''' Version GetUpdateFileVersionNum falls back to when the product URL is empty, the version
    ''' attribute is not numeric or Update.xml cannot be read.
    ''' </summary>
    Public Const DEFVERSION As String = "1.000"

    ''' <summary>
    ''' Reads Patch.ini, picks the product's program, display name and update URL, waits until the
    ''' server answers, then compares the installed version with the one in the server's Update.xml;
    ''' check-only mode records the outcome in UpdateCheck.ini, otherwise the user either launches
    ''' the program or goes on to frmMain.
    ''' </summary>
    Public Sub Main(ByVal CmdArgs() As String)

        Dim szProductType As String = ""
        Dim szProgramFileName As String = ""
        Dim szProductName As String = ""
        Dim szUrlBase As String = ""
        Dim igVersionNum As Integer = 1
        Dim szgVersion As String
        Dim igUpdateVersionNum As Integer
        Dim igNum As Integer
        Dim szMajorVersion As String = ""
        Dim szVersionFrom As String = ""
        ' Keys missing from Patch.ini leave these initial values unchanged, because
        ' GetPrivateProfileString assigns only when it finds the key.
        Dim szUserNo As String = "23-123456"
        Dim bCheckOnly As Boolean = False


        If Not GetIniFile(szProductType, szMajorVersion, szVersionFrom, szUserNo, bCheckOnly) Then
            Exit Sub
        End If


        Dim szHeader As String

        ' Must be set before ExistRegistryEntry, which picks its registry key from this global.
        szgProductType = szProductType

        'レジストリが、全てのユーザーに適用されているのか調べる
        If ExistRegistryEntry() Then
            bgAllUser = True
        Else
            bgAllUser = False
        End If

        ' Codes without a case here, including some free codes that GetFolderNameFromProductType
        ' accepts, leave szUrlBase empty, so GetUpdateFileVersionNum returns DEFVERSION and the
        ' comparison below uses 1000.
        Select Case szProductType
            Case "Fenvovex"
                szProgramFileName = "Fenvovex.exe"
                szProductName = "経審大臣(R)"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/FenvovexV170/"

            Case "FenvovexFree"
                szProgramFileName = "FenvovexFree.exe"
                szProductName = "経審大臣(R)フリー版"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/FenvovexFreeV170/"

            Case "FenvovexS"
                szProgramFileName = "FenvovexSuper.exe"
                szProductName = "経審大臣(R)Super"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/FenvovexSV140/"

            Case "FenvovexSP"
                szProgramFileName = "FenvovexSP.exe"
                szProductName = "経審大臣(R)Super+"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/FenvovexSPV140/"

            Case "FenvovexPM"
                szProgramFileName = "FenvovexPM.exe"
                szProductName = "経審大臣Premium(R)"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/FenvovexPMV130/"

            Case "Nyusatu"
                szProgramFileName = "Nyusatu.exe"
                szProductName = "入札大臣(R)"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/NyusatuV170/"

            Case "Kousin"
                szProgramFileName = "Kousin.exe"
                szProductName = "更新大臣(R)"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/KousinV170/"

            Case "Mitumori"
                szProgramFileName = "Mitumori.exe"
                szProductName = "見積大臣(R)"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/MitumoriV125/"

            Case "MitumoriS"
                szProgramFileName = "MitumoriSuper.exe"
                szProductName = "見積大臣(R)Super"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/MitumoriSV105/"

            Case "MitumoriFree"
                szProgramFileName = "MitumoriFree.exe"
                szProductName = "見積大臣(R)フリー版"
                szUrlBase = "http://update1.evbenex.co.jp/update95"
                szUrlBase = szUrlBase & "/MitumoriFreeV125/"

        End Select

        ' Scales the decimal version to thousandths so versions compare as integers, e.g. "1.250"
        ' and "1.25" both give 1250; text that is not numeric makes the implicit conversion throw.
        igVersionNum = szVersionFrom * 1000

        Dim frmMsg As frmMsg
        ' Repeats until the server answers: the status form is shown only in interactive mode,
        ' DoEvents lets it paint before the blocking request, and Cancel ends the whole process
        ' with End.
        Do
            frmMsg = New frmMsg
            With frmMsg
                .lblMsg.Text = "ｻｰﾊﾞに接続しています"
                .btnCancel.Visible = False
                If Not bCheckOnly Then
                    .Show()
                End If
            End With
            Application.DoEvents()
            If CheckConnectInetServer() Then
                Exit Do
            End If
            frmMsg.Close()
            If MsgBox("ｻｰﾊﾞに接続できませんでした。再試行しますか？", MsgBoxStyle.RetryCancel) <> MsgBoxResult.Retry Then
                End
            End If
        Loop
        ' Closes the form left open by the pass that reached the server.
        frmMsg.Close()

        igNum = 0
        szHeader = ""

        ' Also fills igNum and szHeader by reference from Update.xml; both are handed on to
        ' frmMain.
        szgVersion = GetUpdateFileVersionNum(szUrlBase, igNum, szHeader)

        igUpdateVersionNum = szgVersion * 1000

        Application.DoEvents()

        ' Check-only mode shows no prompt: it writes True to UpdateCheck.ini only when the server
        ' version is strictly higher, then exits.
        If bCheckOnly Then
            If igUpdateVersionNum <= igVersionNum Then
                SaveInitFile(False)
                Exit Sub
            Else
                SaveInitFile(True)
                Exit Sub
            End If

        Else

            ' An equal version counts as up to date, e.g. installed "1.250" against server "1.25"
            ' gives 1250 on both sides.
            If igUpdateVersionNum <= igVersionNum Then
                Select Case MsgBox("ｱｯﾌﾟﾃﾞｰﾄするﾌｧｲﾙはありません。" & szProductName & "を起動します", MsgBoxStyle.OkCancel, "ﾊﾞｰｼﾞｮﾝの確認")
                    Case MsgBoxResult.Ok
                        ProgramExe(szProgramFileName)
                End Select
                Exit Sub
            End If

            Dim frmMain As frmMain

            frmMain = New frmMain

            With frmMain
                .lblProductVer.Text = szVersionFrom
                .lblUpdateVer.Text = szgVersion
                .szgProductType = szProductType
                .szgUrl = szUrlBase
                .igNum = igNum
                .szHeader = szHeader
                ' ShowDialog blocks, so Main returns only after frmMain closes.
                .ShowDialog()
            End With


        End If

    End Sub

    ''' <summary>
    ''' Starts the named program from the updater's own folder, e.g. "C:\App" and "Prog.exe" give
    ''' "C:\App\Prog.exe".
    ''' </summary>
    Private Sub ProgramExe(ByVal szProgramName As String)

        Dim wc As New WebClient

        Dim szAppPath As String

        szAppPath = GetAppPath()
        AppendBackslash(szAppPath)

        szAppPath = szAppPath & szProgramName

        Shell(szAppPath, AppWinStyle.NormalFocus)

    End Sub


    ''' <summary>
    ''' Fills the five values by reference from the Env section of Patch.ini in the per-user folder;
    ''' any runtime error, such as the file being absent, jumps to the handler, which shows a
    ''' message and returns False so Main exits.
    ''' </summary>
    Private Function GetIniFile(ByRef szProductType As String, ByRef szMajorVersion As String, ByRef szVersionFrom As String _
                                , ByRef szUserNo As String, ByRef bCheckOnly As Boolean) As Boolean

        Dim szIniFilePath As String
        Dim szRet As String = ""

        On Error GoTo GetIniFileErr

        szIniFilePath = GetPrivateAppDataCorpFolder()
        AppendBackslash(szIniFilePath)
        szIniFilePath = szIniFilePath & "Patch.ini"

        GetPrivateProfileString("Env", "ProductType", szProductType, szIniFilePath)
        GetPrivateProfileString("Env", "MajorVersion", szMajorVersion, szIniFilePath)
        GetPrivateProfileString("Env", "VersionFrom", szVersionFrom, szIniFilePath)
        GetPrivateProfileString("Env", "UserNo", szUserNo, szIniFilePath)
        ' Only the exact texts "True" or "False" are recognised; anything else keeps False.
        bCheckOnly = GetPrivateProfileBool("Env", "Check", False, szIniFilePath)

        GetIniFile = True

        Exit Function

GetIniFileErr:
        MsgBox("パッチ情報を正しく入手できませんでした", MsgBoxStyle.Exclamation)
        GetIniFile = False

    End Function

    ''' <summary>
    ''' Records whether a newer version exists; Boolean.ToString writes "True" or "False", the same
    ''' texts GetPrivateProfileBool accepts.
    ''' </summary>
    Public Sub SaveInitFile(ByVal bExistUpdateFile As Boolean)

        Dim szFullPath As String = ""

        szFullPath = GetPrivateAppDataCorpFolder()
        AppendBackslash(szFullPath)
        szFullPath = szFullPath & "UpdateCheck.ini"

        WritePrivateProfileString("Env", "Exist UpdateFile", bExistUpdateFile.ToString, szFullPath)


    End Sub

    Private Function CheckConnectInetServer() As Boolean

        Dim wr As WebResponse
        Dim stat As Integer

        Try
            ' GetResponse throws a WebException both for network failures and for HTTP error
            ' statuses, so only a successful response yields True.
            wr = WebRequest.Create(SERVERURL).GetResponse()
            wr.GetResponseStream().Close()
            wr.Close()
            CheckConnectInetServer = True

        Catch ex As WebException

            stat = ex.Status

            CheckConnectInetServer = False
        Catch ex As Exception

            CheckConnectInetServer = False

        End Try

    End Function

End Module
