Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUpdateVer As System.Windows.Forms.Label
    Friend WithEvents lblProductVer As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl1 = New System.Windows.Forms.Label
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblUpdateVer = New System.Windows.Forms.Label
        Me.lblProductVer = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.pb1 = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl1
        '
        Me.lbl1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl1.Location = New System.Drawing.Point(11, 20)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(448, 20)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "ﾌﾟﾛｸﾞﾗﾑをｱｯﾌﾟﾃﾞｰﾄ（ﾏｲﾅｰﾊﾞｰｼﾞｮﾝｱｯﾌﾟ）します。"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(168, 209)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(112, 30)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "実行(&X)"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(393, 209)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 30)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(&C)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblUpdateVer)
        Me.GroupBox1.Controls.Add(Me.lblProductVer)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(99, 98)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 90)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ﾊﾞｰｼﾞｮﾝ情報"
        '
        'lblUpdateVer
        '
        Me.lblUpdateVer.Location = New System.Drawing.Point(291, 60)
        Me.lblUpdateVer.Name = "lblUpdateVer"
        Me.lblUpdateVer.Size = New System.Drawing.Size(79, 20)
        Me.lblUpdateVer.TabIndex = 9
        Me.lblUpdateVer.Text = "2.001"
        '
        'lblProductVer
        '
        Me.lblProductVer.Location = New System.Drawing.Point(291, 30)
        Me.lblProductVer.Name = "lblProductVer"
        Me.lblProductVer.Size = New System.Drawing.Size(79, 20)
        Me.lblProductVer.TabIndex = 8
        Me.lblProductVer.Text = "2.000"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(112, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 20)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "更新後"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(112, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "現在のﾌﾟﾛｸﾞﾗﾑ"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(657, 30)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "有償ﾊﾞｰｼﾞｮﾝｱｯﾌﾟ（ﾒｼﾞｬｰﾊﾞｰｼﾞｮﾝｱｯﾌﾟ）は該当ﾊﾞｰｼﾞｮﾝのディスクが必要です。"
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(99, 246)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(448, 25)
        Me.pb1.TabIndex = 12
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(234, 286)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(117, 15)
        Me.lblStatus.TabIndex = 13
        Me.lblStatus.Text = "　　　　　　　　　　　"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 15)
        Me.ClientSize = New System.Drawing.Size(806, 403)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lbl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ｱｯﾌﾟﾃﾞｰﾄ"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
