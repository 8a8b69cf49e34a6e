<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnExe = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnChgDst = New System.Windows.Forms.Button()
        Me.txtDst = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnChgSrc = New System.Windows.Forms.Button()
        Me.txtSrc = New System.Windows.Forms.TextBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.chkPrintImage = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(227, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 25)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "キャンセル(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnExe
        '
        Me.btnExe.Location = New System.Drawing.Point(96, 160)
        Me.btnExe.Name = "btnExe"
        Me.btnExe.Size = New System.Drawing.Size(79, 25)
        Me.btnExe.TabIndex = 14
        Me.btnExe.Text = "実行(&X)"
        Me.btnExe.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(131, 12)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "エクセル出力するファイル名"
        '
        'btnChgDst
        '
        Me.btnChgDst.Location = New System.Drawing.Point(392, 67)
        Me.btnChgDst.Name = "btnChgDst"
        Me.btnChgDst.Size = New System.Drawing.Size(79, 25)
        Me.btnChgDst.TabIndex = 12
        Me.btnChgDst.Text = "変更(&D)"
        Me.btnChgDst.UseVisualStyleBackColor = True
        '
        'txtDst
        '
        Me.txtDst.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtDst.Enabled = False
        Me.txtDst.Location = New System.Drawing.Point(33, 70)
        Me.txtDst.Name = "txtDst"
        Me.txtDst.Size = New System.Drawing.Size(342, 19)
        Me.txtDst.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(116, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "元になるエクセルファイル"
        '
        'btnChgSrc
        '
        Me.btnChgSrc.Location = New System.Drawing.Point(392, 24)
        Me.btnChgSrc.Name = "btnChgSrc"
        Me.btnChgSrc.Size = New System.Drawing.Size(79, 25)
        Me.btnChgSrc.TabIndex = 9
        Me.btnChgSrc.Text = "変更(&S)"
        Me.btnChgSrc.UseVisualStyleBackColor = True
        '
        'txtSrc
        '
        Me.txtSrc.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtSrc.Enabled = False
        Me.txtSrc.Location = New System.Drawing.Point(33, 27)
        Me.txtSrc.Name = "txtSrc"
        Me.txtSrc.Size = New System.Drawing.Size(342, 19)
        Me.txtSrc.TabIndex = 8
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Location = New System.Drawing.Point(98, 135)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(218, 12)
        Me.lblMsg.TabIndex = 16
        Me.lblMsg.Text = "エクセル出力実行中!!　しばらくお待ち下さい。"
        Me.lblMsg.Visible = False
        '
        'chkPrintImage
        '
        Me.chkPrintImage.AutoSize = True
        Me.chkPrintImage.Checked = True
        Me.chkPrintImage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPrintImage.Location = New System.Drawing.Point(100, 106)
        Me.chkPrintImage.Name = "chkPrintImage"
        Me.chkPrintImage.Size = New System.Drawing.Size(187, 16)
        Me.chkPrintImage.TabIndex = 17
        Me.chkPrintImage.Text = "打ち消し線・○印等の画像を印刷"
        Me.chkPrintImage.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 193)
        Me.Controls.Add(Me.chkPrintImage)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnExe)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnChgDst)
        Me.Controls.Add(Me.txtDst)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnChgSrc)
        Me.Controls.Add(Me.txtSrc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMain"
        Me.Text = "エクセル出力"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnExe As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnChgDst As System.Windows.Forms.Button
    Friend WithEvents txtDst As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnChgSrc As System.Windows.Forms.Button
    Friend WithEvents txtSrc As System.Windows.Forms.TextBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents chkPrintImage As System.Windows.Forms.CheckBox

End Class
