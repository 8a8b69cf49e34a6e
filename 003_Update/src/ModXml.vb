Imports System.Xml

Module ModXml

    ''' <summary>
    ''' Loads Update.xml from the product URL and returns the first child's version attribute, or
    ''' DEFVERSION when the URL is empty, the text is not numeric or any step fails.
    ''' </summary>
    Public Function GetUpdateFileVersionNum(ByVal szUrl As String, ByRef iNum As Integer, ByRef szHeader As String) As String

        Dim doc As New System.Xml.XmlDocument
        Dim szfilename As String
        Dim szGetVer As String

        doc.XmlResolver = Nothing

        If Len(szUrl) = 0 Then
            Return DEFVERSION
        End If

        szfilename = szUrl & "Update.xml"

        Try

            doc.Load(szfilename)

            Dim elem As XmlElement
            elem = CType(doc.DocumentElement.FirstChild, XmlElement)

            szGetVer = elem.GetAttribute("version")
            If IsNumeric(szGetVer) Then
                GetUpdateFileVersionNum = szGetVer
            Else
                GetUpdateFileVersionNum = DEFVERSION
            End If

            ' num comes from that element's first child and is assigned only when numeric, so iNum
            ' otherwise keeps the caller's value.
            szGetVer = CType(elem.FirstChild, XmlElement).GetAttribute("num")

            If IsNumeric(szGetVer) Then
                iNum = CInt(szGetVer)
            End If

            Dim elemLast As XmlElement
            elemLast = CType(elem.LastChild, XmlElement)
            szHeader = elemLast.GetAttribute("header")

        Catch ex As Exception
            ' Any failure, including a missing element, shows its message and returns DEFVERSION;
            ' values already assigned by reference stay.
            MessageBox.Show(ex.Message, "GetUpdateFileVersion() error")
            Return DEFVERSION
        End Try

    End Function


End Module
