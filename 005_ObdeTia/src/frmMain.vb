''' <summary>
''' Main form for one export run, configured from the command line and an ini file before any button
''' is pressed. On load it checks the product name, reads settings into shared globals such as
''' szgSheet, szgTodo and the source and destination paths, and either runs a batch conversion at
''' once or fills the file-name boxes for the user. The Execute button then picks an export routine
''' from szgSheet, igSeibikyoku and szgTodo. The two Change buttons only overwrite szgSrcFullPath or
''' szgDstFullPath, which the export routines read afterwards.
''' </summary>
Public Class frmMain

    '---------------------------------------------------------------------
    ' フォームロード
    '---------------------------------------------------------------------
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Index 0 is the program path, so at least three more arguments (user number, a region
        ' value, product) are required; fewer raises an out-of-range exception here.
        Dim sCmds() As String = System.Environment.GetCommandLineArgs()
        szgUserNo = sCmds(1)                    ' ユーザNO
        Dim sTodo As String = sCmds(2)
        Dim sProduct As String = sCmds(3)

        ' Only these ten product names are accepted, and each is copied unchanged into
        ' szgProductType.
        Select Case sProduct
            Case "FenvovexPM"
                szgProductType = "FenvovexPM"
            Case "FenvovexSP"
                szgProductType = "FenvovexSP"
            Case "FenvovexS"
                szgProductType = "FenvovexS"
            Case "FenvovexFree"
                szgProductType = "FenvovexFree"
            Case "Fenvovex"
                szgProductType = "Fenvovex"
            Case "Nyusatu"
                szgProductType = "Nyusatu"
            Case "Kousin"
                szgProductType = "Kousin"
            Case "MitumoriS"
                szgProductType = "MitumoriS"
            Case "Mitumori"
                szgProductType = "Mitumori"
            Case "KksBunseki"
                szgProductType = "KksBunseki"
            Case Else
                ' An unknown product leaves the load handler before the ini file is read, so the
                ' form opens with empty file boxes and unset settings.
                Return
        End Select

        ' If reading the ini file fails, End terminates the whole process without showing the
        ' form.
        If ReadFenvovexExOut2007IniFile() = False Then
            End
        End If

        '*****************************************
        '**  ファイル作成ツール -> kcx         **
        '*****************************************
        Select Case szgSheet
            ' These sheet values are batch jobs that finish without user input; any other value
            ' falls through to the interactive setup below.
            Case "makeKcxFile"                      ' ファイル作成ツール -> kcx
                makeKcxFile(szgSrcFullPath, szgExcelDstFname)
                ' Me.Close does not leave the handler, so the text box and path setup after this
                ' Select still runs before the form closes.
                Me.Close()
            Case "extractKcxFile"                   ' kcx -> ファイル作成ツール
                extractKcxFile(szgExcelDstFname, szgSrcFullPath)
                Me.Close()

            Case "Encode"                           ' aesファイル作成
                AesEncode(szgSrcFullPath, szgExcelDstFname)
                Me.Close()

            Case "Decode"                           ' aes -> kcx ファイル作成
                AesDecode(szgSrcFullPath, szgExcelDstFname)
                Me.Close()

            Case "TestEncDec"
                testEncDec()
                Me.Close()
            Case "makeXmlFile"
                makeXmlFile(szgSheetXml)
                Me.Close()
        End Select

        txtSrc.Text = System.IO.Path.GetFileName(szgSrcFullPath)
        ' An empty region from the settings becomes the national ministry default, which later
        ' selects the Case Else routines.
        If szgTodo.Length = 0 Then szgTodo = "国交省"
        txtDst.Text = System.IO.Path.GetFileName(szgExcelDstFname)

        ' The default destination is built from the Excel folder, passed through AppendBackslash,
        ' plus the file name shown in txtDst; btnChgDst can replace it with a full path.
        szgDstFullPath = szgExcelFolder     ' ...\FenvovexExOutCreatable\エクセル
        AppendBackslash(szgDstFullPath)
        szgDstFullPath = szgDstFullPath + txtDst.Text

    End Sub

    '-----------------------------------------------------------------
    ' 実行ボタンクリック
    '-----------------------------------------------------------------
    Private Sub btnExe_Click(sender As Object, e As EventArgs) Handles btnExe.Click
        ' オリジナル
        If chkPrintImage.Checked = True Then
            ' The checkbox state is copied into a global so the export routines can read it.
            bgPrintImage = True
        Else
            bgPrintImage = False
        End If

        Me.lblMsg.Visible = True

        ' The wait cursor is never reset because the form closes on every path below.
        Me.Cursor = Cursors.WaitCursor

        Select Case igSeibikyoku

            ' For this bureau, five sheets are handled here and return straight away, so the
            ' region-specific routines below are never reached for them.
            Case SEIBIKYOKU_KKS

                Select Case szgSheet
                    ' Under this bureau the management-scale sheet always uses the R0105 routine,
                    ' whatever szgTodo holds.
                    Case "経営規模"
                        FenvovexKeieiKiboR0105KksExOutMain()             ' 経営規模を仕上げる
                        Me.Close()
                        Return
                    Case "種類別完工高"
                        FenvovexKankoExOutMain()            ' 請負工事の完成工事高
                        Me.Close()
                        Return
                    Case "その他"
                        FenvovexEtcExOutMain()              ' その他
                        Me.Close()
                        Return
                    Case "職員名簿"
                        FenvovexEngMeiboExOutMain()         ' 研究開発 ... 職員名簿
                        Me.Close()
                        Return
                    Case "CPDEngMeibo"
                        FenvovexCpdEngMeiboExOutMain()         ' CPD報告書より ... 職員名簿
                        Me.Close()
                        Return
                End Select

        End Select

        ' This Select is reached for every other bureau, and for the KKS bureau when the sheet is
        ' not one of the five above.
        Select Case szgSheet
            Case "経営規模"
                ' 経営規模
                Select Case szgTodo
                    ' Six regions have their own management-scale layouts; any other value,
                    ' including the default set in Load, uses the national routine.
                    Case "北海道"
                        FenvovexKeieiKiboH2811HokkaidoExOutMain()
                    Case "青森県"
                        FenvovexKeieiKiboH2811AomoriExOutMain()
                    Case "奈良県"
                        FenvovexKeieiKiboH2811NaraExOutMain()
                    Case "京都府"
                        FenvovexKeieiKiboR0501KyotoExOutMain()
                    Case "滋賀県"
                        FenvovexKeieiKiboH2811SigaExOutMain()
                    Case "徳島県"
                        FenvovexKeieiKiboH2811TokushimaExOutMain()
                    Case Else
                        FenvovexKeieiKiboR0105KksExOutMain()          ' 国交省
                        ' 近畿地方整備局
                        ' 関東地方整備局
                End Select
            Case "種類別完工高"
                FenvovexKankoExOutMain()            ' 請負工事の完成工事高
            Case "その他"
                FenvovexEtcExOutMain()              ' その他
            Case "職員名簿"
                Select Case szgTodo
                    ' These regions use the H28 staff-list layout; a region missing from the list,
                    ' such as 北海道, goes to Case Else.
                    Case "近畿地方",
                         "宮城県", "青森県", "石川県", "福島県",
                         "茨城県", "群馬県", "埼玉県", "千葉県", "東京都", "神奈川県",
                         "山梨県", "新潟県", "長野県", "静岡県",
                         "愛知県", "岐阜県", "三重県",
                         "京都府", "大阪府", "兵庫県", "奈良県", "和歌山県", "滋賀県",
                         "岡山県", "広島県", "鳥取県", "山口県",
                         "徳島県", "香川県", "高知県", "愛媛県",
                         "福岡県", "佐賀県", "大分県", "長崎県", "宮崎県", "鹿児島県"

                        ' 近畿地方、青森県
                        ' H28.03.02 他2件
                        FenvovexEngMeiboExOutMainH28()           ' 職員名簿
                    ' For example, the default szgTodo of 国交省 matches none of the names above and
                    ' so uses the older staff-list routine.
                    Case Else
                        FenvovexEngMeiboExOutMain()           ' 研究開発 ... 職員名簿
                End Select
            Case "職員名簿新規"
                FenvovexEngMeiboExOutMainNew()          ' 申請名簿 ... 職員名簿
            Case "職員名簿変更"
                FenvovexEngMeiboExOutMainChg()          ' 変更勧告 ... 職員名簿
            Case "建設機械"
                FenvovexKikaiExOutMain()            ' 建設機械
            Case "ISO"
                FenvovexISOExOutMain()              ' ISO
            Case "CPDEngMeibo"
                FenvovexCpdEngMeiboExOutMain()         ' CPD報告書より ... 職員名簿
            Case "GinouMeibo"
                FenvovexGinouMeiboExOutMain()       ' とりあえず神奈川用
            Case "継続雇用"
                FenvovexKeizokuKoyoExOutMain()      ' 雇用環境・・・
            Case "工事経歴書"
                工事経歴書ExOutMain()            ' 建設業法に基づく工事経歴書
            Case "東京都別とじ用表紙"
                TokyoBetutojiExOutMain()          ' 東京都別とじ用表紙
            Case "埼玉県技術職員略歴書"
                SaitamaGiryakuExOutMain()         ' 埼玉県技術職員略歴書
            Case "山梨県健康保険厚生年金保険適用確認願"
                YamanashiHokenKakuninExOutMain()  ' 山梨健保Excel出力
            Case "兵庫県技術職員名簿付表"
                FenvovexEngMeiboFuhyoExOutMain()    ' 兵庫技術者名簿付表
            Case "近畿技術職員名簿200"
                KinkiEngMeibo200ExOutMain()
            Case "近畿１級監理受講者名簿"
                Kinki1kyuKanriJyukoExOutMain()
            Case "近畿建設業経理士等名簿"
                KinkiKeirisiMeiboExOutMain()
            Case "委任状"
                IninjyoExOutMain()
            Case Else
                ' An unrecognised sheet name only shows a message and then falls through to the
                ' close below.
                MsgBox("シート名エラー", vbInformation)

        End Select

        ' The form closes after every export or error, so each run of the program handles one
        ' sheet.
        Me.Close()

    End Sub

    '-----------------------------------------------------------------
    ' キャンセルボタンクリック
    '-----------------------------------------------------------------
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '-----------------------------------------------------------------
    ' 変更(S)ボタンクリック
    '-----------------------------------------------------------------
    Private Sub btnChgSrc_Click(sender As Object, e As EventArgs) Handles btnChgSrc.Click
        Dim sDrcSpecFname As String
        sDrcSpecFname = getSrcFname()            ' 元になるエクセルファイルが選択されます。
        ' An empty name means the dialog was cancelled, so the previous source path is kept.
        If sDrcSpecFname.Length = 0 Then
            Return
        End If
        szgSrcFullPath = sDrcSpecFname
        ' Dir reduces the existing file's full path to just its file name for display.
        txtSrc.Text = Dir(sDrcSpecFname)
    End Sub
    Private Function getDstFname() As String

        ' The dialog opens in the Excel folder and suggests the file name currently shown in
        ' txtDst.
        Dim sfDlg As New SaveFileDialog()

        'はじめのファイル名を指定する
        'はじめに「ファイル名」で表示される文字列を指定する
        sfDlg.FileName = txtDst.Text
        'はじめに表示されるフォルダを指定する
        'カレントディレクトリを指定する場合は、"" または指定しない
        sfDlg.InitialDirectory = szgExcelFolder
        '[ファイルの種類]に表示される選択肢を指定する
        sfDlg.Filter = _
    "xlsxファイル(*.xlsx)|*.xlsx|" & _
    "xlsファイル(*.xls)|*.xls|" & _
    "すべてのファイル(*.*)|*.*"
        '[ファイルの種類]ではじめに選択されるものを指定する
        sfDlg.FilterIndex = 0
        'タイトルを設定する
        sfDlg.Title = "保存するファイルを確認してください"
        'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
        sfDlg.RestoreDirectory = True
        '既に存在するファイル名を指定したとき警告を表示する
        'デフォルトでTrueなので指定する必要はない
        sfDlg.OverwritePrompt = True
        '存在しないパスが指定されたとき警告を表示する
        'デフォルトでTrueなので指定する必要はない
        sfDlg.CheckPathExists = True

        'ダイアログを表示する
        If sfDlg.ShowDialog() = DialogResult.OK Then
            ' An empty string stands for Cancel, which btnChgDst checks by length.
            getDstFname = sfDlg.FileName
        Else
            getDstFname = ""
        End If

    End Function
    Private Sub btnChgDst_Click(sender As Object, e As EventArgs) Handles btnChgDst.Click
        Dim sDrcSpecFname As String
        sDrcSpecFname = getDstFname()
        If sDrcSpecFname.Length = 0 Then
            Return
        End If
        ' The chosen full path replaces the folder-based default built in Load, while the box
        ' shows only the file name.
        szgDstFullPath = sDrcSpecFname
        txtDst.Text = System.IO.Path.GetFileName(sDrcSpecFname)
    End Sub
End Class
