' Assembles one combined XML file at szgXmlFname by writing a 申請書 root by hand and splicing in the
' contents of separately prepared XML files from the Kobetu subfolder of szgXmlFolder. Every
' source name starts with szgDaijinTijiCodeKyokaNo, an underscore, szgSinseibi and another
' underscore, so these globals must be set before either public function runs.
' makeKeieishaSakujyoXmlFile adds two fixed forms. makeKeieishaTuikaHenkoXmlFile adds the numbered
' certificate and career-history series, then the first-page form, then the assistant-experience
' report, and that call order is the element order in the output. Problems with one source only
' show a message box, and the remaining sources are still processed.
Option Strict Off
Option Explicit On

Imports System.IO

Module ModXmlKeieishaTuikaHenko

    Public Function makeKeieishaSakujyoXmlFile() As Boolean
        'リンク

        Dim sr As StreamReader
        Dim sw As StreamWriter

        Dim szXmlFileName As String
        Dim szFolder As String
        Dim szFnameHeader As String


        szXmlFileName = szgXmlFname

        ' "Kobetu\" is appended directly, so szgXmlFolder must already end with a path separator.
        szFolder = szgXmlFolder & "Kobetu\"
        szFnameHeader = szFolder & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"

        'XMLファイルが存在すれば消してしまう

        sw = New StreamWriter(szXmlFileName, False, System.Text.Encoding.GetEncoding("utf-8"))
        ' Every line written through sw ends with a bare LF, including lines copied from source
        ' files.
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        '変更届出書第一面
        'Keieisha_FenvovexKihon
        Dim tsXmlFname As String
        Dim tsXmlTitle As String
        tsXmlFname = szFnameHeader & ("Henkotodoke1men.xml")
        tsXmlTitle = "変更届出書第一面"
        ' Each fixed source has three outcomes: it is missing, it fails checkXmlContent, or it is
        ' appended with appendXmlFile. Each failure shows its own message and processing moves on
        ' to the next source.
        If (File.Exists(tsXmlFname)) Then
            If Not (checkXmlContent(tsXmlFname, "申請書", tsXmlTitle)) Then
                MsgBox("「" & tsXmlTitle & "」" & "XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If Not (appendXmlFile(sw, tsXmlFname)) Then
                    MsgBox("「" & tsXmlTitle & "」" & "XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & tsXmlTitle & "」" & "XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If
        '届出書
        'Keieisha_FenvovexKihon
        tsXmlFname = szFnameHeader & ("223_" & "Todokedesho.xml")
        tsXmlTitle = "届出書"
        If (File.Exists(tsXmlFname)) Then
            If Not (checkXmlContent(tsXmlFname, "申請書", tsXmlTitle)) Then
                MsgBox("「" & tsXmlTitle & "」" & "XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If (appendXmlFile(sw, tsXmlFname) = False) Then
                    MsgBox("「" & tsXmlTitle & "」" & "XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & tsXmlTitle & "」" & "XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        ' The root is closed whatever happened above, so the file ends with </申請書> even if no
        ' source was appended.
        sw.Write("</申請書>" & sw.NewLine)

        sw.Close()

        ' Returns True whenever it finishes, so failures are reported only through message boxes.
        Return True
    End Function

    Public Function makeKeieishaTuikaHenkoXmlFile() As Boolean
        'リンク

        Dim sr As StreamReader
        Dim sw As StreamWriter

        Dim szXmlFileName As String
        Dim szFolder As String
        Dim szFnameHeader As String


        szXmlFileName = szgXmlFname

        szFolder = szgXmlFolder & "Kobetu\"
        szFnameHeader = szFolder & szgDaijinTijiCodeKyokaNo & "_" & szgSinseibi & "_"

        'XMLファイルが存在すれば消してしまう

        sw = New StreamWriter(szXmlFileName, False, System.Text.Encoding.GetEncoding("utf-8"))
        sw.NewLine = vbLf
        sw.Write("<申請書>" & sw.NewLine)

        '経営管理担当者
        'KeieiKanriSekininshaShomeisho
        appendKeieiGyomuKanriSekininshaShomeishoXmlFile(sw, szFnameHeader)

        '常勤役員経営業務の管理責任者の略歴書
        'KeieiKanriSekininshaRyakurekisho
        appendKeieiGyomuKanriSekininshaRyakurekishoXmlFile(sw, szFnameHeader)

        '変更届出書第一面
        'Keieisha_FenvovexKihon
        Dim tsXmlFname As String
        Dim tsXmlTitle As String
        tsXmlFname = szFnameHeader & ("Henkotodoke1men.xml")
        tsXmlTitle = "変更届出書第一面"
        If (File.Exists(tsXmlFname)) Then
            If Not (checkXmlContent(tsXmlFname, "申請書", tsXmlTitle)) Then
                MsgBox("「" & tsXmlTitle & "」" & "XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
            Else
                If Not (appendXmlFile(sw, tsXmlFname)) Then
                    MsgBox("「" & tsXmlTitle & "」" & "XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                End If
            End If
        Else
            MsgBox("「" & tsXmlTitle & "」" & "XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

        '経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書
        'KeieiGyomuNinteiChosho
        appendKeieiGyomuHosaNinteiChoshoXmlFile(sw, szFnameHeader)

        sw.Write("</申請書>" & sw.NewLine)

        sw.Close()

        Return True
    End Function

#Region "経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書"

    '********************************************
    '経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書追加
    Public Sub appendKeieiGyomuHosaNinteiChoshoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Dim tsXmlFname As String
        Dim tsXmlTitle As String

        tsXmlFname = szFnameHeader & ("KeieiGyomuNinteiChosho.xml")
        tsXmlTitle = "経営業務の管理責任者に準ずる地位にあつて経営業務を補佐した経験の認定に関する調書"

        If (File.Exists(tsXmlFname)) Then
            If Not (checkXmlContent(tsXmlFname, "申請書", tsXmlTitle)) Then
                MsgBox("「" & tsXmlTitle & "」" & "XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                ' Returning early only skips the append, and the caller still closes the root
                ' afterwards.
                Return
            End If
            If (appendXmlFile(sw, tsXmlFname) = False) Then
                MsgBox("「" & tsXmlTitle & "」" & "XML追加に失敗しました", MsgBoxStyle.Information, "JCIP XML出力")
                Return
            End If
        Else
            MsgBox("「" & tsXmlTitle & "」" & "XMLファイルがありませんでした", MsgBoxStyle.Information, "JCIP XML出力")
        End If

    End Sub

#End Region

#Region "経営業務管理責任者証明書"
    '経営業務の管理責任者等の略歴書(KeieiKanriSekininshaRyakurekisho)    
    Public Sub appendKeieiGyomuKanriSekininshaRyakurekishoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Dim i As Long
        Dim j As Long

        Dim KekkaCd As Long

        Dim sNo As String
        Dim XmlFname As String

        i = 1
        j = 0
        ' Example: if 001 and 003 exist and pass the check, the wrapper opens once before 001,
        ' both bodies follow, and it closes once after the loop. If no valid file is found,
        ' nothing is written.
        Do While i <= 100
            sNo = Format(i, "000")

            XmlFname = szFnameHeader & "07_" & "KeieiKanriSekininshaRyakurekisho" & "_" & sNo & ".xml"
            If (File.Exists(XmlFname) = True) Then
                ' A file that fails the check is skipped and does not increase j, so it can
                ' neither open the wrapper nor cause it to be closed.
                If Not (checkXmlContent(XmlFname, "申請書", "常勤役員等経営業務の管理責任者等の略歴書")) Then
                    MsgBox("「常勤役員等経営業務の管理責任者等の略歴書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Else
                    If j = 0 Then
                        sw.Write(vbTab & "<" & "常勤役員等経営業務の管理責任者等の略歴書" & ">" & sw.NewLine)
                    End If
                    KekkaCd = appendKeieiGyoumuKanriSekininshaRyakurekisho(sw, XmlFname)
                    If (KekkaCd = False) Then
                        MsgBox("「常勤役員等経営業務の管理責任者等の略歴書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    j = j + 1
                End If
            End If

            i = i + 1
        Loop
        If (j > 0) Then
            sw.Write(vbTab & "</" & "常勤役員等経営業務の管理責任者等の略歴書" & ">" & sw.NewLine)
        End If

    End Sub

    ''' <summary>
    ''' Copies the body of one source file into sw. The first three lines are read and discarded,
    ''' then lines are copied verbatim until one contains the section's closing tag. That line is
    ''' dropped, along with everything after it and anything sharing its line. If the tag never
    ''' appears, the rest of the file is copied. The result is True whenever the method finishes.
    ''' </summary>
    Private Function appendKeieiGyoumuKanriSekininshaRyakurekisho(ByRef sw As StreamWriter, ByVal szFname As String) As Boolean
        Dim sr As StreamReader
        Dim s As String
        Dim res As Boolean

        '必要なhtml項目をコピーしてくる

        sr = New StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))
        s = ""
        s = sr.ReadLine '<?xml version = "1.0" encoding=...
        s = sr.ReadLine '<年度>
        s = sr.ReadLine '<申請書>
        '
        Do While (sr.Peek > -1)
            s = sr.ReadLine '</常勤役員等経営業務の管理責任者等の略歴書>
            If (InStr(s, "</常勤役員等経営業務の管理責任者等の略歴書>") > 0) Then
                Exit Do
            End If
            sw.Write(s & sw.NewLine)
        Loop
        sr.Close()

        Return True
    End Function

    '********************************************
    '経営業務管理責任者証明書
    'KeieiGyomuKanriSekininshaShomeisho
    Public Sub appendKeieiGyomuKanriSekininshaShomeishoXmlFile(ByVal sw As StreamWriter, ByVal szFnameHeader As String)
        Dim i As Long
        Dim j As Long

        Dim KekkaCd As Long

        Dim sNo As String
        Dim XmlFname As String

        i = 1
        j = 0
        Do While i <= 100
            sNo = Format(i, "000")

            XmlFname = szFnameHeader & "07_" & "KeieiGyomuKanriSekininshaShomeisho" & "_" & sNo & ".xml"
            If (File.Exists(XmlFname) = True) Then
                If Not (checkXmlContent(XmlFname, "申請書", "常勤役員等経営業務の管理責任者等証明書")) Then
                    MsgBox("「経営業務の管理責任者等証明書」XMLファイルが異常です", MsgBoxStyle.Information, "JCIP XML出力")
                Else
                    If j = 0 Then
                        sw.Write(vbTab & "<" & "常勤役員等経営業務の管理責任者等証明書" & ">" & sw.NewLine)
                    End If
                    KekkaCd = appendKeieiGyoumuKanriSekininshaShomeisho(sw, XmlFname)
                    If (KekkaCd = False) Then
                        MsgBox("「経営業務の管理責任者等証明書」XML追加に失敗しました", MsgBoxStyle.Information)
                    End If
                    j = j + 1
                End If
            End If

            i = i + 1
        Loop
        If (j > 0) Then
            sw.Write(vbTab & "</" & "常勤役員等経営業務の管理責任者等証明書" & ">" & sw.NewLine)
        End If

    End Sub

    '********************************************
    '経営業務管理責任者証明書
    Private Function appendKeieiGyoumuKanriSekininshaShomeisho(ByRef sw As StreamWriter, ByVal szFname As String) As Boolean
        Dim sr As StreamReader
        Dim s As String
        Dim res As Boolean

        '必要なhtml項目をコピーしてくる

        sr = New StreamReader(szFname, System.Text.Encoding.GetEncoding("utf-8"))
        s = ""
        s = sr.ReadLine '<?xml version = "1.0" encoding=...
        s = sr.ReadLine '<年度>
        s = sr.ReadLine '<申請書>
        '
        Do While (sr.Peek > -1)
            s = sr.ReadLine '</常勤役員等経営業務の管理責任者等証明書>
            If (InStr(s, "</常勤役員等経営業務の管理責任者等証明書" & ">") > 0) Then
                Exit Do
            End If
            sw.Write(s & sw.NewLine)
        Loop
        sr.Close()

        Return True
    End Function
#End Region

End Module
