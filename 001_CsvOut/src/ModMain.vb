''' <summary>
''' Runs one CSV export chosen by the Category key in CsvOut.ini: MIT, EMP, ORD or TANKA. Any other
''' value, including the empty string returned when the ini file is missing, runs nothing. The
''' application exits afterwards in every case.
''' </summary>
Module ModMain

    '-------------------------------------------------------------------------------
    '　機能：メインメニュー
    '　機能説明：
    '  iniファイルのカテゴリーがMITの場合、見積書のcsv出力処理を実行
    '  iniファイルのカテゴリーがEMPの場合、エンドユーザーのcsv出力処理を実行
    '  iniファイルのカテゴリーがORDの場合、発注書のcsv出力処理を実行
    '  iniファイルのカテゴリーがTANKAの場合、発注単価のcsv出力処理を実行
    '-------------------------------------------------------------------------------
    Public Sub main()
        Dim szProgName As String

        'カテゴリー取得
        szProgName = getCategoryFromIniFile()

        Select Case szProgName
            Case "MIT"  '見積書の場合
                csvOutMitumori()

            Case "EMP"  'エンドユーザーの場合
                csvOutEmp()

            Case "ORD" '発注の場合
                csvOutOrd()

            Case "TANKA" '発注単価の場合
                csvOutTanka()

        End Select

        ' main is called from frmMain's Load handler, so this exit also closes that form once the
        ' export is done.
        Application.Exit()
    End Sub

End Module
