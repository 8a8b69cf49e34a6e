''' <summary>
''' Entry point that runs one zip command read from the ini file, using the first command-line
''' argument as the product type.
''' </summary>
Module ModMain
    Sub Main(ByVal CmdArgs() As String)
        Dim blRtn As Boolean

        If CmdArgs.Length = 0 Then
            Exit Sub
        End If
        ' Must be set before ReadIniFile, because GetTmpFolder builds the ini file's folder from
        ' szgProductType.
        szgProductType = CmdArgs(0)
        Call ReadIniFile()
        Select Case szgCmd
            Case "MakeZip"  'バックアップファイルを作成する処理
                blRtn = makeZip(szgZipSrcFolder, szgZipFname, "")   'ver 1.4.0.0 ADD
                If blRtn = False Then
                    MsgBox("メモリ不足などの理由で、ZIPファイルの作成に失敗しました。拡張子「bak」の通常のバックアップファイルを作成します。")
                    ' Dir returns an empty string when no file matches, so Kill runs only when a
                    ' partial ZIP file was left behind.
                    If Len(Dir(szgZipFname)) > 0 Then   'ZIPファイルがあれば、削除する
                        Kill(szgZipFname)
                    End If
                End If
                End      'ちゃんとしたコマンドラインだった場合のみ、工程を終了する
            Case "ExtractZip"   '素材パックの制作に関するコマンドラインの時
                blRtn = extractZip(szgZipFname, szgZipDstFolder, False, "")
                If blRtn = False Then
                    MsgBox("ZIPファイルの解凍に失敗しました。")
                End If
                End      'ちゃんとしたコマンドラインだった場合のみ、工程を終了する
        End Select
    End Sub

End Module
