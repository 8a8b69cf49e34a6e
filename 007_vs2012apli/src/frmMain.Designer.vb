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
        Me.btnExe = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.txtSrcFname = New System.Windows.Forms.TextBox()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtZipFname = New System.Windows.Forms.TextBox()
        Me.btnChgSrcFname = New System.Windows.Forms.Button()
        Me.btnChgZipFname = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnExe
        '
        Me.btnExe.Location = New System.Drawing.Point(448, 47)
        Me.btnExe.Name = "btnExe"
        Me.btnExe.Size = New System.Drawing.Size(161, 38)
        Me.btnExe.TabIndex = 0
        Me.btnExe.Text = "圧縮実行"
        Me.btnExe.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(448, 101)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(161, 38)
        Me.btnExpand.TabIndex = 1
        Me.btnExpand.Text = "解凍実行"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'txtSrcFname
        '
        Me.txtSrcFname.Location = New System.Drawing.Point(33, 57)
        Me.txtSrcFname.Name = "txtSrcFname"
        Me.txtSrcFname.Size = New System.Drawing.Size(367, 19)
        Me.txtSrcFname.TabIndex = 2
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(31, 42)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(55, 12)
        Me.lbl1.TabIndex = 3
        Me.lbl1.Text = "srcFname"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "ZIP Fname"
        '
        'txtZipFname
        '
        Me.txtZipFname.Location = New System.Drawing.Point(33, 111)
        Me.txtZipFname.Name = "txtZipFname"
        Me.txtZipFname.Size = New System.Drawing.Size(367, 19)
        Me.txtZipFname.TabIndex = 4
        '
        'btnChgSrcFname
        '
        Me.btnChgSrcFname.Location = New System.Drawing.Point(311, 33)
        Me.btnChgSrcFname.Name = "btnChgSrcFname"
        Me.btnChgSrcFname.Size = New System.Drawing.Size(88, 24)
        Me.btnChgSrcFname.TabIndex = 6
        Me.btnChgSrcFname.Text = "変更"
        Me.btnChgSrcFname.UseVisualStyleBackColor = True
        '
        'btnChgZipFname
        '
        Me.btnChgZipFname.Location = New System.Drawing.Point(311, 90)
        Me.btnChgZipFname.Name = "btnChgZipFname"
        Me.btnChgZipFname.Size = New System.Drawing.Size(88, 24)
        Me.btnChgZipFname.TabIndex = 7
        Me.btnChgZipFname.Text = "変更"
        Me.btnChgZipFname.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(632, 262)
        Me.Controls.Add(Me.btnChgZipFname)
        Me.Controls.Add(Me.btnChgSrcFname)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtZipFname)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.txtSrcFname)
        Me.Controls.Add(Me.btnExpand)
        Me.Controls.Add(Me.btnExe)
        Me.Name = "frmMain"
        Me.Text = "frmMain"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnExe As System.Windows.Forms.Button
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents txtSrcFname As System.Windows.Forms.TextBox
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtZipFname As System.Windows.Forms.TextBox
    Friend WithEvents btnChgSrcFname As System.Windows.Forms.Button
    Friend WithEvents btnChgZipFname As System.Windows.Forms.Button
End Class
