<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXmlTest
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnMakeXml = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnMakeXml
        '
        Me.btnMakeXml.Location = New System.Drawing.Point(100, 104)
        Me.btnMakeXml.Name = "btnMakeXml"
        Me.btnMakeXml.Size = New System.Drawing.Size(381, 23)
        Me.btnMakeXml.TabIndex = 0
        Me.btnMakeXml.Text = "XMLファイル作成"
        Me.btnMakeXml.UseVisualStyleBackColor = True
        '
        'frmXmlTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.btnMakeXml)
        Me.Name = "frmXmlTest"
        Me.Text = "frmXmlTest"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnMakeXml As System.Windows.Forms.Button
End Class
