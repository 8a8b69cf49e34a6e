''' <summary>
''' Main form whose Load handler runs the whole CSV export through main, which then exits the
''' application.
''' </summary>
Public Class frmMain

    '-------------------------------------------------------------------------------
    '　処理概要：フォームロード
    '　引　　数：なし
    '　戻り値　：なし
    '-------------------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        main()
    End Sub
End Class
