''' <summary>
''' Form class whose Load handler is empty.
''' </summary>
Public Class frmMsg

    Private Sub frmMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
