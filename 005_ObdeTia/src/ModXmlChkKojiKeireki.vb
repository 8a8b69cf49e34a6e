''' <summary>
''' Rewrites the generated XML file at szgXmlFnameSrc into szgXmlFnameDst, line by line in UTF-8
''' with LF endings, and replaces its "工事経歴書" block with numbered individual files from the Kobetu
''' folder. Three passes share one reader: copy lines up to the opening tag, discard lines through
''' the closing tag, then copy the rest. Tags are found by exact whole-line comparison, so the match
''' depends on the source using one leading tab. If the opening tag never appears, the file is
''' copied unchanged.
''' </summary>
Module ModXmlChkKojiKeireki

    ''' <summary>
    ''' 一旦XMLファイル作成した後、
    ''' 「工事経歴書」繰り返しに囲まれる為、XMLファイルを修正する。
    ''' </summary>
    ''' <returns></returns>
    Public Function chgKojiKeirekiXml() As Boolean
        ' Assigning the function name sets the default result, True.
        chgKojiKeirekiXml = True
        Dim fnameSrc As String = szgXmlFnameSrc
        Dim fnameDst As String = szgXmlFnameDst
        ' This is only a file-name prefix; appendKkXmlFile adds "02_KojiKeireki_NN.xml" to it.
        Dim fnameKobetu As String = szgXmlFolder & "Kobetu\" _
                & szgDaijinTijiCodeKyokaNo & "_" _
                & szgKimatuGEM & "_"

        Dim sLine As String = ""      '行
        Dim sr As System.IO.StreamReader =
            New System.IO.StreamReader(fnameSrc, System.Text.Encoding.GetEncoding("utf-8"))
        Dim sw As System.IO.StreamWriter
        ' If the destination cannot be created, the source reader is closed before rethrowing so
        ' its file is not left open.
        Try
            sw = New System.IO.StreamWriter(fnameDst, False,
                        System.Text.Encoding.GetEncoding("utf-8"))
        Catch
            sr.Close()
            Throw
        End Try
        ' Every write appends sw.NewLine explicitly, so output lines end in LF whatever endings
        ' the source had.
        sw.NewLine = vbLf

        While sr.Peek() > -1
            sLine = sr.ReadLine()
            If sLine = vbTab & "<工事経歴書>" Then
                If appendKkXmlFile(sw, fnameKobetu) = False Then
                    MsgBox("工事経歴書追加時にエラーが発生しました。",
                               vbInformation, "JCIP XML出力")
                    chgKojiKeirekiXml = False
                End If
                ' The loop is left after the insertion whether or not it succeeded, so the old
                ' block is never copied.
                Exit While
            Else
                sw.Write(sLine & sw.NewLine)
            End If
        End While
        ' Skips the old block, including its closing tag line.
        While sr.Peek() > -1
            sLine = sr.ReadLine()
            If sLine = vbTab & "</工事経歴書>" Then
                Exit While
            End If
        End While
        While sr.Peek() > -1
            sLine = sr.ReadLine()
            sw.Write(sLine & sw.NewLine)
        End While
        sw.Close()
        sr.Close()
    End Function

    Private Function appendKkXmlFile(sw As System.IO.StreamWriter, szFnameHeader As String) As Boolean
        Dim cnt As Long = 1
        Dim retCnt As Long = 0
        Dim strKey As String = ""
        Dim fname As String = ""
        ' Tries numbers 01 to 30; for example, cnt = 3 gives prefix & "02_KojiKeireki_03.xml".
        ' Missing numbers are skipped, so gaps are allowed.
        For cnt = 1 To 30
            strKey = Format(cnt, "00")
            fname = szFnameHeader & "02_KojiKeireki_" & strKey & ".xml"
            If System.IO.File.Exists(fname) Then
                ' A file that fails the content check is reported and left out, and it is not
                ' counted.
                If checkXmlContent(fname, "申請書", "工事経歴書") = False Then
                    MsgBox("「工事経歴書」XMLファイルが異常です", vbInformation, "JCIP XML出力")
                Else
                    ' The opening tag is written only before the first valid file, so if no file
                    ' is valid the block is dropped without an empty wrapper.
                    If retCnt = 0 Then
                        sw.Write(vbTab & "<工事経歴書>" & sw.NewLine)
                    End If
                    If ModXmlWriter.appendXmlFileKk(sw, fname) = False Then
                        MsgBox("「工事経歴書」XML追加に失敗しました", vbInformation)
                    End If
                    ' Counted even when appending fails, so the closing tag is still written to
                    ' match the opening tag.
                    retCnt = retCnt + 1
                End If
            End If
        Next
        If retCnt > 0 Then
            sw.Write(vbTab & "</工事経歴書>" & sw.NewLine)
        End If
        Return True
    End Function
End Module
