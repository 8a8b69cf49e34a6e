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
        If igMode = 2 Then
            DeleteMitMeisaiTmp(igMitID)
            DeleteMitumoriTmp(igMitID)
            CopyTmpMitumoriTableFromMitumoriTable(False)
            ' The default instance: the row font dialog marks it as changed.
            frmMit = frmMitMeisai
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
