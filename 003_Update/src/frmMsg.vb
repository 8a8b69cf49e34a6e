Public Class frmMsg
    Inherits System.Windows.Forms.Form
    Public bgCancel As Boolean

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#End Region

    Private Sub frmMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bgCancel = True
    End Sub
End Class
