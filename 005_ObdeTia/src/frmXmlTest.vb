''' <summary>
''' Test form whose button builds the XML through makeKeieiKiboXmlFile.
''' </summary>
Public Class frmXmlTest
    Private Sub btnMakeXml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeXml.Click
        ModXmlKeieiKibo.makeKeieiKiboXmlFile()
    End Sub
End Class
