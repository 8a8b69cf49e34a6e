<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMainZipDownload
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
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.optOnly = New System.Windows.Forms.RadioButton()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(57, 264)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(373, 24)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "実行をクリックするとファイルのダウンロードと解凍を開始します。"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtUrl)
        Me.GroupBox1.Controls.Add(Me.btnDisp)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(443, 133)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ZIPファイル"
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(22, 18)
        Me.txtUrl.Multiline = True
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.ReadOnly = True
        Me.txtUrl.Size = New System.Drawing.Size(414, 77)
        Me.txtUrl.TabIndex = 11
        '
        'btnDisp
        '
        Me.btnDisp.Location = New System.Drawing.Point(228, 101)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(208, 24)
        Me.btnDisp.TabIndex = 10
        Me.btnDisp.Text = "ブラウザを開いてダウンロード(&D)"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(298, 220)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(&C)"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(74, 220)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = "実行(&X)"
        '
        'optOnly
        '
        Me.optOnly.AutoSize = True
        Me.optOnly.Checked = True
        Me.optOnly.Location = New System.Drawing.Point(117, 164)
        Me.optOnly.Name = "optOnly"
        Me.optOnly.Size = New System.Drawing.Size(173, 16)
        Me.optOnly.TabIndex = 16
        Me.optOnly.TabStop = True
        Me.optOnly.Text = "必要なエクセルファイルのみ解凍"
        Me.optOnly.UseVisualStyleBackColor = True
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Location = New System.Drawing.Point(117, 186)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(158, 16)
        Me.optAll.TabIndex = 17
        Me.optAll.Text = "全てのエクセルファイルを解凍"
        Me.optAll.UseVisualStyleBackColor = True
        '
        'frmMainZipDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 309)
        Me.ControlBox = False
        Me.Controls.Add(Me.optAll)
        Me.Controls.Add(Me.optOnly)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMainZipDownload"
        Me.Text = "ZIPファイルダウンロードと解凍"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents optOnly As RadioButton
    Friend WithEvents optAll As RadioButton
End Class
