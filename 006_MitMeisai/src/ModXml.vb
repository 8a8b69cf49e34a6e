' Saves and restores two forms' position and size in small XML files under the corporate
' application-data folder, in a Mitumori or MitumoriSuper subfolder chosen by bgSuper. Each writer
' emits a FormSize element holding Left, Top, Width and Height in that order. The matching reader
' walks those elements strictly in sequence, so a writer and its reader must change together.
' Readers store into ModVariable's geometry fields and discard any error, keeping whatever values
' were already there.
Imports System.Xml

Module ModXml

    ''' <summary>
    ''' Fills igLeft, igTop, igWidth and igHeight. On any failure, such as a missing file or
    ''' elements out of order, control jumps to L_Err; fields already read keep their new values and
    ''' the rest keep their old ones.
    ''' </summary>
    Public Sub ReadMitMeisaiXml()
        'すべてのユーザーの権限をもったXmlファイル
        On Error GoTo L_Err
        Dim szPath As String = GetAppDataCorpFolder()
        AppendBackslash(szPath)
        If bgSuper Then
            szPath = szPath & "MitumoriSuper"
        Else
            szPath = szPath & "Mitumori"
        End If
        AppendBackslash(szPath)
        szPath = szPath & "MitMeisai.xml"
        Dim szTemp As String
        Dim readerXml As XmlTextReader = New XmlTextReader(szPath)
        ' Turns off resolving of external resources while parsing.
        readerXml.XmlResolver = Nothing
        ' Positions the reader on the first node; ReadStartElement then requires the content to
        ' begin with FormSize.
        readerXml.Read()    'xmlデータを読み込む

        '位置・サイズ
        readerXml.ReadStartElement("FormSize")
        readerXml.ReadStartElement("Left")
        szTemp = readerXml.ReadString()
        ' A blank or non-numeric value becomes 0; for example, "" gives 0 and "120" gives 120.
        If IsNumeric(szTemp) Then
            igLeft = CInt(szTemp)
        Else
            igLeft = 0
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Top")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igTop = CInt(szTemp)
        Else
            igTop = 0
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Width")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igWidth = CInt(szTemp)
        Else
            igWidth = 0
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Height")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igHeight = CInt(szTemp)
        Else
            igHeight = 0
        End If
        readerXml.ReadEndElement()
        readerXml.Close()
        Exit Sub
' The error is discarded, and the reader is closed if one was created.
L_Err:
        If readerXml IsNot Nothing Then readerXml.Close()
    End Sub

    ''' <summary>
    ''' Overwrites MitMeisai.xml with frm1's current bounds. Unlike the readers it has no error
    ''' handler, so a failure to create or write the file raises to the caller.
    ''' </summary>
    Public Sub WriteMitMeisaiXml(ByRef frm1 As Form)
        Dim szPath As String = GetAppDataCorpFolder()
        AppendBackslash(szPath)
        If bgSuper Then
            szPath = szPath & "MitumoriSuper"
        Else
            szPath = szPath & "Mitumori"
        End If
        AppendBackslash(szPath)
        szPath = szPath & "MitMeisai.xml"
        Dim writerXml As XmlTextWriter = New XmlTextWriter(szPath, System.Text.Encoding.UTF8)

        writerXml.Formatting = Formatting.Indented
        writerXml.Indentation = 4

        writerXml.WriteStartElement("FormSize")    'start element (FormSize)
        ' The Integer bounds reach the string parameter by implicit conversion, producing plain
        ' digits that IsNumeric accepts on reading.
        writerXml.WriteElementString("Left", frm1.Left)
        writerXml.WriteElementString("Top", frm1.Top)
        writerXml.WriteElementString("Width", frm1.Width)
        writerXml.WriteElementString("Height", frm1.Height)
        writerXml.WriteEndElement()     'end of FormSize
        writerXml.Close()
    End Sub

    ''' <summary>
    ''' Works like ReadMitMeisaiXml, but reads MitHyosi.xml and fills the igHyosi fields.
    ''' </summary>
    Public Sub ReadMitHyosiXml()
        'すべてのユーザーの権限をもったXmlファイル
        On Error GoTo L_Err
        Dim szPath As String = GetAppDataCorpFolder()
        AppendBackslash(szPath)
        If bgSuper Then
            szPath = szPath & "MitumoriSuper"
        Else
            szPath = szPath & "Mitumori"
        End If
        AppendBackslash(szPath)
        szPath = szPath & "MitHyosi.xml"
        Dim szTemp As String
        Dim readerXml As XmlTextReader = New XmlTextReader(szPath)
        readerXml.XmlResolver = Nothing
        readerXml.Read()    'xmlデータを読み込む

        '位置・サイズ
        readerXml.ReadStartElement("FormSize")
        readerXml.ReadStartElement("Left")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igHyosiLeft = CInt(szTemp)
        Else
            igHyosiLeft = 0
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Top")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igHyosiTop = CInt(szTemp)
        Else
            igHyosiTop = 0
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Width")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igHyosiWidth = CInt(szTemp)
        Else
            ' Width and height fall back to 600 and 400 when non-numeric, while Left and Top fall
            ' back to 0.
            igHyosiWidth = 600
        End If
        readerXml.ReadEndElement()
        readerXml.ReadStartElement("Height")
        szTemp = readerXml.ReadString()
        If IsNumeric(szTemp) Then
            igHyosiHeight = CInt(szTemp)
        Else
            igHyosiHeight = 400
        End If
        readerXml.ReadEndElement()

        readerXml.Close()
        Exit Sub
' Errors are discarded here too, leaving any unread igHyosi fields as they were.
L_Err:
    End Sub

    ''' <summary>
    ''' Writes the same four elements as WriteMitMeisaiXml, but to MitHyosi.xml, the file
    ''' ReadMitHyosiXml reads.
    ''' </summary>
    Public Sub WriteMitHyosiXml(ByRef frm1 As Form)
        Dim szPath As String = GetAppDataCorpFolder()
        AppendBackslash(szPath)
        If bgSuper Then
            szPath = szPath & "MitumoriSuper"
        Else
            szPath = szPath & "Mitumori"
        End If
        AppendBackslash(szPath)
        szPath = szPath & "MitHyosi.xml"
        Dim writerXml As XmlTextWriter = New XmlTextWriter(szPath, System.Text.Encoding.UTF8)

        writerXml.Formatting = Formatting.Indented
        writerXml.Indentation = 4

        writerXml.WriteStartElement("FormSize")    'start element (FormSize)
        writerXml.WriteElementString("Left", frm1.Left)
        writerXml.WriteElementString("Top", frm1.Top)
        writerXml.WriteElementString("Width", frm1.Width)
        writerXml.WriteElementString("Height", frm1.Height)
        writerXml.WriteEndElement()     'end of FormSize
        writerXml.Close()
    End Sub

End Module
