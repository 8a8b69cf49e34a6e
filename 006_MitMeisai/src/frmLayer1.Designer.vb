<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLayer1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLayer1))
        Me.tv1 = New System.Windows.Forms.TreeView()
        Me.btnAddNode = New System.Windows.Forms.Button()
        Me.btnDelNode = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.編集EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.追加AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.全展開XToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.保存SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.読み込みRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnInitNode物品販売 = New System.Windows.Forms.Button()
        Me.btnInitNode電気工事 = New System.Windows.Forms.Button()
        Me.btnInitNode建設工事 = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.dv1 = New System.Windows.Forms.DataGridView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tv1
        '
        Me.tv1.Location = New System.Drawing.Point(12, 12)
        Me.tv1.Name = "tv1"
        Me.tv1.Size = New System.Drawing.Size(301, 243)
        Me.tv1.TabIndex = 0
        '
        'btnAddNode
        '
        Me.btnAddNode.Location = New System.Drawing.Point(327, 119)
        Me.btnAddNode.Name = "btnAddNode"
        Me.btnAddNode.Size = New System.Drawing.Size(85, 24)
        Me.btnAddNode.TabIndex = 1
        Me.btnAddNode.Text = "子階層追加"
        Me.btnAddNode.UseVisualStyleBackColor = True
        '
        'btnDelNode
        '
        Me.btnDelNode.Location = New System.Drawing.Point(327, 149)
        Me.btnDelNode.Name = "btnDelNode"
        Me.btnDelNode.Size = New System.Drawing.Size(85, 24)
        Me.btnDelNode.TabIndex = 2
        Me.btnDelNode.Text = "削除"
        Me.btnDelNode.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.Location = New System.Drawing.Point(327, 179)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(85, 24)
        Me.btnExpand.TabIndex = 3
        Me.btnExpand.Text = "全展開"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(340, 386)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(78, 24)
        Me.btnNext.TabIndex = 10
        Me.btnNext.Text = "次へ(&N) >>"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(12, 386)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(78, 24)
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "ヘルプ(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(256, 386)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "キャンセル(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.編集EToolStripMenuItem, Me.削除DToolStripMenuItem, Me.追加AToolStripMenuItem, Me.ToolStripMenuItem2, Me.全展開XToolStripMenuItem, Me.ToolStripMenuItem1, Me.保存SToolStripMenuItem, Me.読み込みRToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(147, 148)
        '
        '編集EToolStripMenuItem
        '
        Me.編集EToolStripMenuItem.Name = "編集EToolStripMenuItem"
        Me.編集EToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.編集EToolStripMenuItem.Text = "編集(&E)"
        '
        '削除DToolStripMenuItem
        '
        Me.削除DToolStripMenuItem.Name = "削除DToolStripMenuItem"
        Me.削除DToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.削除DToolStripMenuItem.Text = "削除(&D)"
        '
        '追加AToolStripMenuItem
        '
        Me.追加AToolStripMenuItem.Name = "追加AToolStripMenuItem"
        Me.追加AToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.追加AToolStripMenuItem.Text = "子階層追加(&A)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(143, 6)
        '
        '全展開XToolStripMenuItem
        '
        Me.全展開XToolStripMenuItem.Name = "全展開XToolStripMenuItem"
        Me.全展開XToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.全展開XToolStripMenuItem.Text = "全展開(&X)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(143, 6)
        '
        '保存SToolStripMenuItem
        '
        Me.保存SToolStripMenuItem.Name = "保存SToolStripMenuItem"
        Me.保存SToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.保存SToolStripMenuItem.Text = "保存(&S)"
        '
        '読み込みRToolStripMenuItem
        '
        Me.読み込みRToolStripMenuItem.Name = "読み込みRToolStripMenuItem"
        Me.読み込みRToolStripMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.読み込みRToolStripMenuItem.Text = "読み込み(&R)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 267)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(269, 12)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "最上位の階層名は、件名（工事名）を入力してください。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 290)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(250, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "マウス右クリックでポップアップメニューが表示されます。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 355)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(199, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "明細の入力は、この画面ではできません。"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 311)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(395, 12)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "マウスドラッグで移動できます。Ctrlを押しながらドラッグすると、子階層に移動します。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 333)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(290, 12)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Ctrlを押していないと、指定した階層名の位置に移動します。"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnInitNode物品販売)
        Me.GroupBox1.Controls.Add(Me.btnInitNode電気工事)
        Me.GroupBox1.Controls.Add(Me.btnInitNode建設工事)
        Me.GroupBox1.Location = New System.Drawing.Point(321, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(97, 101)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "種別選択"
        '
        'btnInitNode物品販売
        '
        Me.btnInitNode物品販売.Location = New System.Drawing.Point(6, 74)
        Me.btnInitNode物品販売.Name = "btnInitNode物品販売"
        Me.btnInitNode物品販売.Size = New System.Drawing.Size(79, 22)
        Me.btnInitNode物品販売.TabIndex = 2
        Me.btnInitNode物品販売.Text = "物品販売"
        Me.btnInitNode物品販売.UseVisualStyleBackColor = True
        '
        'btnInitNode電気工事
        '
        Me.btnInitNode電気工事.Location = New System.Drawing.Point(6, 46)
        Me.btnInitNode電気工事.Name = "btnInitNode電気工事"
        Me.btnInitNode電気工事.Size = New System.Drawing.Size(79, 22)
        Me.btnInitNode電気工事.TabIndex = 1
        Me.btnInitNode電気工事.Text = "電気工事"
        Me.btnInitNode電気工事.UseVisualStyleBackColor = True
        '
        'btnInitNode建設工事
        '
        Me.btnInitNode建設工事.Location = New System.Drawing.Point(6, 18)
        Me.btnInitNode建設工事.Name = "btnInitNode建設工事"
        Me.btnInitNode建設工事.Size = New System.Drawing.Size(79, 22)
        Me.btnInitNode建設工事.TabIndex = 0
        Me.btnInitNode建設工事.Text = "建設工事"
        Me.btnInitNode建設工事.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(327, 209)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(85, 24)
        Me.btnSave.TabIndex = 20
        Me.btnSave.Text = "保存"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(327, 233)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(85, 24)
        Me.btnLoad.TabIndex = 21
        Me.btnLoad.Text = "読み込み"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'dv1
        '
        Me.dv1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dv1.Location = New System.Drawing.Point(112, 383)
        Me.dv1.Name = "dv1"
        Me.dv1.RowTemplate.Height = 21
        Me.dv1.Size = New System.Drawing.Size(33, 24)
        Me.dv1.TabIndex = 22
        Me.dv1.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmLayer1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(427, 419)
        Me.Controls.Add(Me.dv1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.tv1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnAddNode)
        Me.Controls.Add(Me.btnDelNode)
        Me.Controls.Add(Me.btnExpand)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLayer1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "見積書階層作成－ステップ１/2"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tv1 As System.Windows.Forms.TreeView
    Friend WithEvents btnAddNode As System.Windows.Forms.Button
    Friend WithEvents btnDelNode As System.Windows.Forms.Button
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 編集EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 追加AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnInitNode物品販売 As System.Windows.Forms.Button
    Friend WithEvents btnInitNode電気工事 As System.Windows.Forms.Button
    Friend WithEvents btnInitNode建設工事 As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents dv1 As System.Windows.Forms.DataGridView
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents 全展開XToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 保存SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 読み込みRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
End Class
