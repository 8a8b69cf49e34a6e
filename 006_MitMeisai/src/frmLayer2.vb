''' <summary>
''' Second step of a two-form flow, reached from frmLayer1. The user picks a count between 5 and 100
''' in steps of 5. Next passes that count to MakeMitumoriData and closes both forms, Back hides this
''' form and reshows frmLayer1, and Cancel closes both forms without building anything.
''' </summary>
Public Class frmLayer2

  Private Sub ResetAll()
    With cmbNum
      .Items.Clear()
      For i As Integer = 1 To 20
        .Items.Add(i * 5)
      Next
      ' Index 1 is the second item, 5 × 2 = 10, which matches the default used by btnNext_Click.
      .SelectedIndex = 1
    End With
  End Sub

  Private Sub cmbNum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNum.SelectedIndexChanged

  End Sub

  Private Sub frmLayer2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

  End Sub

  Private Sub frmLayer2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

  End Sub

  Private Sub frmLayer2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ResetAll()
  End Sub

  Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
    Me.Hide()
    frmLayer1.Show()
  End Sub

  Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
    Dim intLastCount As Integer = 10
    ' The text is read so typed values count too; text that isn't numeric leaves the default of
    ' 10.
    If IsNumeric(cmbNum.Text) Then intLastCount = CInt(cmbNum.Text)
    MakeMitumoriData(intLastCount)
    ' frmLayer1 stays loaded while this form is open, so both are closed to end the flow.
    frmLayer1.Close()
    Me.Close()
  End Sub

  Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
    Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & "File/mitnewlay2.html")
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    frmLayer1.Close()
    Me.Close()
  End Sub

End Class
