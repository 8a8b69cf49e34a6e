<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMitAtena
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
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.dv1 = New System.Windows.Forms.DataGridView
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtKensaku = New System.Windows.Forms.TextBox
        Me.rbAdr1 = New System.Windows.Forms.RadioButton
        Me.rbAdr2 = New System.Windows.Forms.RadioButton
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(521, 42)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(95, 30)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "選択実行(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(521, 78)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 30)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(521, 154)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(95, 30)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "ﾍﾙﾌﾟ(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'dv1
        '
        Me.dv1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dv1.Location = New System.Drawing.Point(14, 31)
        Me.dv1.Name = "dv1"
        Me.dv1.RowTemplate.Height = 21
        Me.dv1.Size = New System.Drawing.Size(501, 397)
        Me.dv1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "検索文字"
        '
        'txtKensaku
        '
        Me.txtKensaku.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtKensaku.Location = New System.Drawing.Point(71, 6)
        Me.txtKensaku.Name = "txtKensaku"
        Me.txtKensaku.Size = New System.Drawing.Size(159, 19)
        Me.txtKensaku.TabIndex = 0
        '
        'rbAdr1
        '
        Me.rbAdr1.AutoSize = True
        Me.rbAdr1.Location = New System.Drawing.Point(236, 9)
        Me.rbAdr1.Name = "rbAdr1"
        Me.rbAdr1.Size = New System.Drawing.Size(55, 16)
        Me.rbAdr1.TabIndex = 5
        Me.rbAdr1.TabStop = True
        Me.rbAdr1.Text = "住所１"
        Me.rbAdr1.UseVisualStyleBackColor = True
        '
        'rbAdr2
        '
        Me.rbAdr2.AutoSize = True
        Me.rbAdr2.Location = New System.Drawing.Point(297, 9)
        Me.rbAdr2.Name = "rbAdr2"
        Me.rbAdr2.Size = New System.Drawing.Size(55, 16)
        Me.rbAdr2.TabIndex = 6
        Me.rbAdr2.TabStop = True
        Me.rbAdr2.Text = "住所２"
        Me.rbAdr2.UseVisualStyleBackColor = True
        '
        'frmMitAtena
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 440)
        Me.Controls.Add(Me.rbAdr2)
        Me.Controls.Add(Me.rbAdr1)
        Me.Controls.Add(Me.txtKensaku)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dv1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmMitAtena"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "宛先　選択"
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents dv1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKensaku As System.Windows.Forms.TextBox
    Friend WithEvents rbAdr1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdr2 As System.Windows.Forms.RadioButton
End Class
