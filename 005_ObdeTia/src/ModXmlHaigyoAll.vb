''' <summary>
''' Assembles the top-level XML file at szgXmlFname as plain text from individual XML files in the
''' Kobetu folder. Both builders write the root "申請書", append fragments, and close the root. Each
''' append helper follows the same steps: check that the file exists, check its root and child
''' element with checkXmlContent, append it with ModXmlWriter.appendXmlFile, and show a message for
''' each kind of failure. A failure never stops the caller, so the remaining fragments are still
''' appended and the root is always closed. appendHenkotodoke2222menXmlFile is also called from
''' other modules.
''' </summary>
Module ModXmlHaigyoAll
    '廃業届ありファイル
    Public Function makeHaigyoAllXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String
        Dim wFname As String

        fname = ModMain.szgXmlFname
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"

        ' False overwrites any existing file.
        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        ' This is the same file and check as appendHaigyoTodokeXmlFile, written inline here.
        wFname = fnameKobetu & "224_Haigyotodoke.xml"
        If System.IO.File.Exists(wFname) Then
            If checkXmlContent(wFname, "申請書", "廃業届") = False Then
                MsgBox("「廃業届」XMLファイルが異常です", vbInformation, "JCIP XML出力")
            Else
                If ModXmlWriter.appendXmlFile(sw, wFname) = False Then
                    MsgBox("「廃業届」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「廃業届」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If

        ' Every branch above reaches this line, so the root is closed even when no fragment was
        ' added.
        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function

    '廃業届なしファイル
    Public Function makeHaigyoIchibuXmlFile() As Boolean
        Dim fname As String
        Dim fnameKobetu As String

        fname = ModMain.szgXmlFname
        fnameKobetu = ModMain.szgXmlFolder & "Kobetu\" _
                & ModMain.szgDaijinTijiCodeKyokaNo & "_" & ModMain.szgSinseibi & "_"

        Dim sw = New System.IO.StreamWriter(fname, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        ' This call order decides the element order: certificate, second page of the change
        ' notice, notification, then closure notice.
        ModXmlSenninGijyutushaSinkiKosin.appendSenninGijyutushaShomeishoSinkiHenkoXmlFile(sw, fnameKobetu)
        appendHenkotodoke2222menXmlFile(sw, fnameKobetu)
        appendTodokedeshoXmlFile(sw, fnameKobetu)
        appendHaigyoTodokeXmlFile(sw, fnameKobetu)

        sw.Write("</申請書>" & sw.NewLine)
        sw.Close()
        Return True
    End Function
    '変更第二面
    Public Sub appendHenkotodoke2222menXmlFile(sw As System.IO.StreamWriter, szFnameHeader As String)
        ' The file name has no number, so at most one second-page file is appended.
        Dim fname As String = szFnameHeader & "Henkotodoke2men.xml"
        If System.IO.File.Exists(fname) Then
            If checkXmlContent(fname, "申請書", "変更届出書第二面") = False Then
                MsgBox("「変更届出書第二面」XMLファイルが異常です", vbInformation, "JCIP XML出力")
                Return
            Else
                If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                    MsgBox("「変更届出書第二面」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                    Return
                End If
            End If
        Else
            ' A missing file only shows a warning, and the caller goes on to its next fragment.
            MsgBox("「変更届出書第二面」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
    End Sub
    '廃業届
    Public Sub appendHaigyoTodokeXmlFile(sw As System.IO.StreamWriter, szFnameHeader As String)
        ' This is the same file checked inline by makeHaigyoAllXmlFile.
        Dim fname As String = szFnameHeader & "224_Haigyotodoke.xml"
        If System.IO.File.Exists(fname) Then
            If checkXmlContent(fname, "申請書", "廃業届") = False Then
                MsgBox("「廃業届」XMLファイルが異常です", vbInformation, "JCIP XML出力")
                Return
            Else
                If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                    MsgBox("「廃業届」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                    Return
                End If
            End If
        Else
            MsgBox("「廃業届」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
    End Sub
    '届出書
    Public Sub appendTodokedeshoXmlFile(sw As System.IO.StreamWriter, szFnameHeader As String)
        ' The file name must contain "届出書" as a child of the "申請書" root to pass the content check.
        Dim fname As String = szFnameHeader & "223_Todokedesho.xml"
        If System.IO.File.Exists(fname) Then
            If checkXmlContent(fname, "申請書", "届出書") = False Then
                MsgBox("「届出書」XMLファイルが異常です", vbInformation, "JCIP XML出力")
                Return
            Else
                If ModXmlWriter.appendXmlFile(sw, fname) = False Then
                    MsgBox("「届出書」XML追加に失敗しました", vbInformation, "JCIP XML出力")
                    Return
                End If
            End If
        Else
            MsgBox("「届出書」XMLファイルがありませんでした", vbInformation, "JCIP XML出力")
        End If
    End Sub

End Module
