''' <summary>
''' A form whose Cancel button click handler performs no action.
''' </summary>
Public Class frmMsg

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

    End Sub
End Class
