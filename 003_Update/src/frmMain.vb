Public Class frmMain
    Inherits System.Windows.Forms.Form
    Public bgCancel As Boolean
    Public igMode As Long
    Public szgProductType As String
    Public szgUrl As String
    Public igNum As Integer
    Public szHeader As String
    Public Const MODE_START As Integer = 1
    Public Const MODE_DOWNLOAD As Integer = 2
    Public iCount As Integer = 0

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#End Region

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bgCancel = True
        Select Case igMode
            Case MODE_START
                If ExistUpdateFile(szgProductType) = True Then
                    Call DeleteUpdateFile(szgProductType)
                End If
                Me.Close()
            Case MODE_DOWNLOAD
                bgCancel = True
        End Select
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Call DownloadMsi(szgUrl, szgProductType, igNum, szHeader)
        Me.Close()
    End Sub
    '
    ' msiファイル からなるCD　をダウンロード
    '
    Private Sub DownloadMsi(ByVal szUrl As String, ByVal szProductType As String, ByVal iNumCab As Integer, _
                            ByVal szHeader As String)
        Dim szFolder As String = ""
        Dim szFname As String = GetMsiFilename(szProductType) & ".msi"

        szFolder = ModFolder.GetPrivateAppDataCorpFolder
        ModFolder.AppendBackslash(szFolder)
        szFolder = szFolder & ModFolder.GetFolderNameFromProductType(szProductType)
        ModFolder.AppendBackslash(szFolder)
        szFolder = szFolder & "temp"
        ModFolder.AppendBackslash(szFolder)

        igMode = MODE_DOWNLOAD
        lblStatus.Text = "ダウンロード中"
        Application.DoEvents()
        If DownloadFile(szUrl, szFolder, szFname) = True Then
            Dim i As Integer
            Dim iper As Integer = 0
            For i = 1 To iNumCab
                iper = (((i - 1) / iNumCab) * 100)
                lblStatus.Text = "ダウンロード中：" + iper.ToString + "%　終了"
                pb1.Value = iper
                Application.DoEvents()
                If bgCancel = True Then Exit Sub
                szFname = szHeader & i.ToString & ".CAB"
                If DownloadFile(szUrl, szFolder, szFname) = False Then Exit Sub
            Next i

            ' updateファイル保存
            lblStatus.Text = "ダウンロード終了"
            pb1.Value = 100
            Application.DoEvents()
            If bgCancel = True Then Exit Sub

            Call ModFile.SaveUpdateFile(szProductType)
            Diagnostics.Process.Start(szFolder + GetMsiFilename(szProductType) + ".msi")
        End If
    End Sub

    Private Sub MsiExe(ByVal szUrl As String, ByVal szProductType As String)
        Diagnostics.Process.Start(szUrl + GetMsiFilename(szProductType) + ".msi")

    End Sub
    '
    ' ProductTypeからmsiファイル名取得
    '
    Private Function GetMsiFilename(ByVal szProductType As String) As String
        Dim szFname As String
        Select Case szProductType
            Case "Fenvovex"
                szFname = "Fenvovex"
            Case "FenvovexFree"
                szFname = "FenvovexFree"
            Case "FenvovexS"
                szFname = "FenvovexSuper"
            Case "FenvovexSP"
                szFname = "FenvovexSP"
            Case "FenvovexPM"
                szFname = "FenvovexPM"
            Case "Nyusatu"
                szFname = "Nyusatu"
            Case "NyusatuFree"
                szFname = "NyusatuFree"
            Case "Kousin"
                szFname = "Kousin"
            Case "KousinFree"
                szFname = "KousinFree"
            Case "Mitumori"
                szFname = "Mitumori"
            Case "MitumoriS"
                szFname = "MitumoriSuper"
            Case "MitumoriFree"
                szFname = "MitumoriFree"
            Case Else
                MsgBox("GetMsiFilename() parameter error", MsgBoxStyle.Information)
                szFname = ""
        End Select
        Return szFname
    End Function

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' 初期設定
        '
        igMode = MODE_START
        bgCancel = False

    End Sub

End Class
