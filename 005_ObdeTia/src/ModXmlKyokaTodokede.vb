' Writes the 届出書 XML file at szgXmlFname from SinPage.txt, a Shift_JIS text file in the temp
' folder whose lines each hold a label and a value separated by a comma. The writer uses UTF-8,
' tab indentation and LF line breaks, which puts each element on its own line, the layout that
' line-based readers such as checkXmlContent rely on. sinPageExport maps the lines to 31 fixed
' element names purely by position.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml

Module ModXmlKyokaTodokede
    Public Function makeKyokaTodokedeXmlFile() As Boolean
        Dim tmpFolder As String = ModFolder.GetTmpFolder
        ModFolder.AppendBackslash(tmpFolder)

        Dim sinPageFpath As String = tmpFolder & "SinPage.txt"
        Dim fname As String = szgXmlFname
        Dim srcPage As New StreamReader(sinPageFpath, System.Text.Encoding.GetEncoding("shift_jis"))
        Dim settings As New XmlWriterSettings()
        settings.Encoding = Encoding.UTF8
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.NewLineOnAttributes = True
        settings.NewLineChars = vbLf
        Dim xw As XmlWriter = Nothing

        Try
            xw = XmlWriter.Create(fname, settings)
            xw.WriteStartElement("申請書")
            xw.WriteStartElement("届出書")
            ' An empty SinPage.txt leaves an empty 届出書 element. Otherwise exactly 31 lines are
            ' read, and any lines after them are ignored.
            If srcPage.Peek > -1 Then
                sinPageExport(xw, srcPage)
            End If
            xw.WriteEndElement()

            xw.WriteEndElement()
            xw.Flush()
        Finally
            ' srcPage is opened before the Try, so it is still closed here when XmlWriter.Create
            ' fails.
            If xw IsNot Nothing Then xw.Close()
            srcPage.Close()
        End Try
        Return True

    End Function

    Private Function itemExp(ByRef xw As XmlWriter, ByRef srPage As StreamReader, ByVal szCntName As String) As Boolean
        Dim read As String = ""
        ' The second comma field becomes the element text, so "許可番号,123" writes 123 as the 許可番号
        ' text. With fewer than 31 lines, ReadLine returns Nothing and the call throws.
        read = srPage.ReadLine.Split(","c)(1)
        xw.WriteElementString(szCntName, read)
        Return True
    End Function


    Private Function sinPageExport(ByRef xw As XmlWriter, ByRef srPage As StreamReader) As Boolean
        itemExp(xw, srPage, "届出の内容_1建設業法第7条第1号に掲げる基準を満たさなくなつた")
        itemExp(xw, srPage, "届出の内容_2建設業法第7条第2号又は同法第15条第2号に掲げる基準を満たさなくなつた")
        itemExp(xw, srPage, "届出の内容_3専任技術者を削除した")
        itemExp(xw, srPage, "届出の内容_4欠格要件に該当するに至つた")
        itemExp(xw, srPage, "作成年月日")
        itemExp(xw, srPage, "届出先")
        itemExp(xw, srPage, "届出者1")
        itemExp(xw, srPage, "届出者2")
        itemExp(xw, srPage, "届出者3")
        itemExp(xw, srPage, "代理人1")
        itemExp(xw, srPage, "代理人2")
        itemExp(xw, srPage, "大臣知事コード")
        itemExp(xw, srPage, "般特区分")
        itemExp(xw, srPage, "許可年度")
        itemExp(xw, srPage, "許可番号")
        itemExp(xw, srPage, "許可年月日")
        itemExp(xw, srPage, "経営業務の管理責任者等_氏名")
        itemExp(xw, srPage, "経営業務の管理責任者等_生年月日")
        itemExp(xw, srPage, "専任の技術者_氏名1")
        itemExp(xw, srPage, "専任の技術者_生年月日1")
        itemExp(xw, srPage, "専任の技術者_営業所の名称1")
        itemExp(xw, srPage, "専任の技術者_建設工事の種類1")
        itemExp(xw, srPage, "専任の技術者_氏名2")
        itemExp(xw, srPage, "専任の技術者_生年月日2")
        itemExp(xw, srPage, "専任の技術者_営業所の名称2")
        itemExp(xw, srPage, "専任の技術者_建設工事の種類2")
        itemExp(xw, srPage, "専任の技術者_氏名3")
        itemExp(xw, srPage, "専任の技術者_生年月日3")
        itemExp(xw, srPage, "専任の技術者_営業所の名称3")
        itemExp(xw, srPage, "専任の技術者_建設工事の種類3")
        itemExp(xw, srPage, "具体的事由")

        Return True
    End Function

End Module
