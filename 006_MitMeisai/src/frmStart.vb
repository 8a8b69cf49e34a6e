Imports MitMeisai.ModMitumori

Public Class frmStart
    ''' <summary>
    ''' Hidden minimized start form. It opens the first window modally, then exits the application
    ''' when that window closes.
    ''' </summary>
    Private Sub frmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frmMit As frmMitMeisai
        Me.Cursor = Cursors.WaitCursor
        InitGlobalVar()

        ' Mode 2 first deletes and recopies this ID's Tmp data.
        If igMode = VB25MITMEISAIMODE_MEISAI Then
            DeleteMitMeisaiTmp(igMitID)
            DeleteMitumoriTmp(igMitID)
            CopyTmpMitumoriTableFromMitumoriTable(False)
            ' The default instance: the row font dialog marks it as changed.
            frmMit = frmMitMeisai
            ' Mono gives a form shown while another runs a modal loop no mouse input, and the editor
            ' shows its cover form modelessly: there the editor is shown modelessly and the
            ' application ends when it closes.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                AddHandler frmMit.FormClosed, Sub() Me.Close()
                frmMit.Show()
                Exit Sub
            End If
            With frmMit
                .ShowDialog()
            End With
        Else
            With frmLayer1
                .ShowDialog()
            End With
        End If

        Me.Close()
        Application.Exit()
    End Sub
End Class
