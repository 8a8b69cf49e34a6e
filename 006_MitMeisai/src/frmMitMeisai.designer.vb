Partial Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMitMeisai))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.階層挿入LToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.小計挿入SToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.小計雑費挿入AToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.労務費行挿入RToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.値引挿入NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.十円未満1ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.百円未満JToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.千円未満SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.壱万円未満IToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.十万円未満YToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.百万円未満HToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.壱千万円未満CToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.壱億円未満8ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.金額入力VToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItemDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmbUnit = New System.Windows.Forms.ComboBox()
        Me.dvTanka = New System.Windows.Forms.DataGridView()
        Me.dvTeikei = New System.Windows.Forms.DataGridView()
        Me.cmbBunrui = New System.Windows.Forms.ComboBox()
        Me.tv1 = New System.Windows.Forms.TreeView()
        Me.cmbTanka = New System.Windows.Forms.ComboBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ﾌｧｲﾙFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.新規保存NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.最終更新日時を更新しないで上書き保存UToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.プレビューPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.見積書MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.粗利粗利率AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.納品書NToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.請求書SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.売上伝票UToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.受領書JToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.印刷PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.見積書MToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.粗利粗利率AToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.納品書NToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.請求書SToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.売上伝票UToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.受領書JToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.設定EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.閉じるCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.編集EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.コピーCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.貼り付けPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.行挿入IToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.階層挿入LToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.小計挿入SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.小計雑費挿入AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.労務費行挿入RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.値引挿入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.十円未満1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.百円未満JToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.千円未満ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.万円未満ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.十万円未満ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.百万円未満ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.壱千万円未満ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.壱億円未満8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.金額入力VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.削除DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表示VToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.表紙部ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.単価ﾘｽﾄTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ﾂﾘｰ表示RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.定型句EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ﾍﾙﾌﾟHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnTanpyo = New System.Windows.Forms.Button()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsTanka = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsTeikei = New System.Windows.Forms.BindingSource(Me.components)
        Me.cmbBunruiSub = New System.Windows.Forms.ComboBox()
        Me.Process1 = New System.Diagnostics.Process()
        Me.dv1 = New MitMeisai.clsDataGridViewEx()
        Me.cmPopup.SuspendLayout()
        CType(Me.dvTanka, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTeikei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsTanka, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsTeikei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmPopup
        '
        Me.cmPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCopy, Me.ToolStripMenuItemPaste, Me.ToolStripMenuItem11, Me.ToolStripMenuItemInsert, Me.階層挿入LToolStripMenuItem1, Me.ToolStripMenuItem6, Me.小計挿入SToolStripMenuItem1, Me.小計雑費挿入AToolStripMenuItem1, Me.労務費行挿入RToolStripMenuItem1, Me.値引挿入NToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripMenuItemDelete})
        Me.cmPopup.Name = "ContextMenuStrip1"
        Me.cmPopup.Size = New System.Drawing.Size(185, 220)
        '
        'ToolStripMenuItemCopy
        '
        Me.ToolStripMenuItemCopy.Name = "ToolStripMenuItemCopy"
        Me.ToolStripMenuItemCopy.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItemCopy.Text = "行コピー(&C)"
        '
        'ToolStripMenuItemPaste
        '
        Me.ToolStripMenuItemPaste.Name = "ToolStripMenuItemPaste"
        Me.ToolStripMenuItemPaste.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItemPaste.Text = "行貼り付け(&P)"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(181, 6)
        '
        'ToolStripMenuItemInsert
        '
        Me.ToolStripMenuItemInsert.Name = "ToolStripMenuItemInsert"
        Me.ToolStripMenuItemInsert.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItemInsert.Text = "行挿入(&I)"
        '
        '階層挿入LToolStripMenuItem1
        '
        Me.階層挿入LToolStripMenuItem1.Name = "階層挿入LToolStripMenuItem1"
        Me.階層挿入LToolStripMenuItem1.Size = New System.Drawing.Size(184, 22)
        Me.階層挿入LToolStripMenuItem1.Text = "階層挿入(&L)"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(181, 6)
        '
        '小計挿入SToolStripMenuItem1
        '
        Me.小計挿入SToolStripMenuItem1.Name = "小計挿入SToolStripMenuItem1"
        Me.小計挿入SToolStripMenuItem1.Size = New System.Drawing.Size(184, 22)
        Me.小計挿入SToolStripMenuItem1.Text = "小計行　挿入(&S)"
        '
        '小計雑費挿入AToolStripMenuItem1
        '
        Me.小計雑費挿入AToolStripMenuItem1.Name = "小計雑費挿入AToolStripMenuItem1"
        Me.小計雑費挿入AToolStripMenuItem1.Size = New System.Drawing.Size(184, 22)
        Me.小計雑費挿入AToolStripMenuItem1.Text = "小計・雑費行　挿入(&A)"
        '
        '労務費行挿入RToolStripMenuItem1
        '
        Me.労務費行挿入RToolStripMenuItem1.Name = "労務費行挿入RToolStripMenuItem1"
        Me.労務費行挿入RToolStripMenuItem1.Size = New System.Drawing.Size(184, 22)
        Me.労務費行挿入RToolStripMenuItem1.Text = "労務費行　挿入(&R)"
        '
        '値引挿入NToolStripMenuItem
        '
        Me.値引挿入NToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.十円未満1ToolStripMenuItem1, Me.百円未満JToolStripMenuItem1, Me.千円未満SToolStripMenuItem, Me.壱万円未満IToolStripMenuItem, Me.十万円未満YToolStripMenuItem, Me.百万円未満HToolStripMenuItem, Me.壱千万円未満CToolStripMenuItem, Me.壱億円未満8ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.金額入力VToolStripMenuItem1})
        Me.値引挿入NToolStripMenuItem.Name = "値引挿入NToolStripMenuItem"
        Me.値引挿入NToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.値引挿入NToolStripMenuItem.Text = "値引行　挿入(&N)"
        '
        '十円未満1ToolStripMenuItem1
        '
        Me.十円未満1ToolStripMenuItem1.Name = "十円未満1ToolStripMenuItem1"
        Me.十円未満1ToolStripMenuItem1.Size = New System.Drawing.Size(156, 22)
        Me.十円未満1ToolStripMenuItem1.Text = "十円未満(&1)"
        '
        '百円未満JToolStripMenuItem1
        '
        Me.百円未満JToolStripMenuItem1.Name = "百円未満JToolStripMenuItem1"
        Me.百円未満JToolStripMenuItem1.Size = New System.Drawing.Size(156, 22)
        Me.百円未満JToolStripMenuItem1.Text = "百円未満(&2)"
        '
        '千円未満SToolStripMenuItem
        '
        Me.千円未満SToolStripMenuItem.Name = "千円未満SToolStripMenuItem"
        Me.千円未満SToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.千円未満SToolStripMenuItem.Text = "千円未満(&3)"
        '
        '壱万円未満IToolStripMenuItem
        '
        Me.壱万円未満IToolStripMenuItem.Name = "壱万円未満IToolStripMenuItem"
        Me.壱万円未満IToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.壱万円未満IToolStripMenuItem.Text = "壱万円未満(&4)"
        '
        '十万円未満YToolStripMenuItem
        '
        Me.十万円未満YToolStripMenuItem.Name = "十万円未満YToolStripMenuItem"
        Me.十万円未満YToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.十万円未満YToolStripMenuItem.Text = "十万円未満(&5)"
        '
        '百万円未満HToolStripMenuItem
        '
        Me.百万円未満HToolStripMenuItem.Name = "百万円未満HToolStripMenuItem"
        Me.百万円未満HToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.百万円未満HToolStripMenuItem.Text = "百万円未満(&6)"
        '
        '壱千万円未満CToolStripMenuItem
        '
        Me.壱千万円未満CToolStripMenuItem.Name = "壱千万円未満CToolStripMenuItem"
        Me.壱千万円未満CToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.壱千万円未満CToolStripMenuItem.Text = "壱千万円未満(&7)"
        '
        '壱億円未満8ToolStripMenuItem1
        '
        Me.壱億円未満8ToolStripMenuItem1.Name = "壱億円未満8ToolStripMenuItem1"
        Me.壱億円未満8ToolStripMenuItem1.Size = New System.Drawing.Size(156, 22)
        Me.壱億円未満8ToolStripMenuItem1.Text = "壱億円未満(&8)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 6)
        '
        '金額入力VToolStripMenuItem1
        '
        Me.金額入力VToolStripMenuItem1.Name = "金額入力VToolStripMenuItem1"
        Me.金額入力VToolStripMenuItem1.Size = New System.Drawing.Size(156, 22)
        Me.金額入力VToolStripMenuItem1.Text = "金額入力(&V)"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(181, 6)
        '
        'ToolStripMenuItemDelete
        '
        Me.ToolStripMenuItemDelete.Name = "ToolStripMenuItemDelete"
        Me.ToolStripMenuItemDelete.Size = New System.Drawing.Size(184, 22)
        Me.ToolStripMenuItemDelete.Text = "行・階層　削除(&D)"
        '
        'cmbUnit
        '
        Me.cmbUnit.FormattingEnabled = True
        Me.cmbUnit.Location = New System.Drawing.Point(499, 31)
        Me.cmbUnit.Name = "cmbUnit"
        Me.cmbUnit.Size = New System.Drawing.Size(53, 20)
        Me.cmbUnit.TabIndex = 5
        Me.cmbUnit.TabStop = False
        Me.cmbUnit.Visible = False
        '
        'dvTanka
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dvTanka.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.dvTanka.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvTanka.DefaultCellStyle = DataGridViewCellStyle17
        Me.dvTanka.Location = New System.Drawing.Point(3, 66)
        Me.dvTanka.Name = "dvTanka"
        Me.dvTanka.RowTemplate.Height = 21
        Me.dvTanka.Size = New System.Drawing.Size(266, 210)
        Me.dvTanka.TabIndex = 6
        '
        'dvTeikei
        '
        Me.dvTeikei.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvTeikei.Location = New System.Drawing.Point(3, 477)
        Me.dvTeikei.MultiSelect = False
        Me.dvTeikei.Name = "dvTeikei"
        Me.dvTeikei.RowTemplate.Height = 21
        Me.dvTeikei.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dvTeikei.Size = New System.Drawing.Size(266, 139)
        Me.dvTeikei.TabIndex = 7
        '
        'cmbBunrui
        '
        Me.cmbBunrui.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBunrui.FormattingEnabled = True
        Me.cmbBunrui.Location = New System.Drawing.Point(3, 26)
        Me.cmbBunrui.Name = "cmbBunrui"
        Me.cmbBunrui.Size = New System.Drawing.Size(205, 20)
        Me.cmbBunrui.TabIndex = 8
        '
        'tv1
        '
        Me.tv1.Location = New System.Drawing.Point(3, 282)
        Me.tv1.Name = "tv1"
        Me.tv1.Size = New System.Drawing.Size(266, 189)
        Me.tv1.TabIndex = 12
        '
        'cmbTanka
        '
        Me.cmbTanka.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTanka.FormattingEnabled = True
        Me.cmbTanka.Location = New System.Drawing.Point(214, 26)
        Me.cmbTanka.Name = "cmbTanka"
        Me.cmbTanka.Size = New System.Drawing.Size(55, 20)
        Me.cmbTanka.TabIndex = 13
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ﾌｧｲﾙFToolStripMenuItem, Me.編集EToolStripMenuItem, Me.表示VToolStripMenuItem, Me.ﾍﾙﾌﾟHToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(849, 24)
        Me.MenuStrip1.TabIndex = 14
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ﾌｧｲﾙFToolStripMenuItem
        '
        Me.ﾌｧｲﾙFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.保存SToolStripMenuItem, Me.新規保存NToolStripMenuItem, Me.ToolStripMenuItem12, Me.最終更新日時を更新しないで上書き保存UToolStripMenuItem, Me.ToolStripMenuItem7, Me.プレビューPToolStripMenuItem, Me.印刷PToolStripMenuItem, Me.ToolStripMenuItem8, Me.設定EToolStripMenuItem, Me.ToolStripMenuItem9, Me.閉じるCToolStripMenuItem})
        Me.ﾌｧｲﾙFToolStripMenuItem.Name = "ﾌｧｲﾙFToolStripMenuItem"
        Me.ﾌｧｲﾙFToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.ﾌｧｲﾙFToolStripMenuItem.Text = "ﾌｧｲﾙ(&F)"
        '
        '保存SToolStripMenuItem
        '
        Me.保存SToolStripMenuItem.Name = "保存SToolStripMenuItem"
        Me.保存SToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.保存SToolStripMenuItem.Text = "上書き保存(&S)"
        '
        '新規保存NToolStripMenuItem
        '
        Me.新規保存NToolStripMenuItem.Name = "新規保存NToolStripMenuItem"
        Me.新規保存NToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.新規保存NToolStripMenuItem.Text = "新規保存(&N)"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(284, 6)
        '
        '最終更新日時を更新しないで上書き保存UToolStripMenuItem
        '
        Me.最終更新日時を更新しないで上書き保存UToolStripMenuItem.Name = "最終更新日時を更新しないで上書き保存UToolStripMenuItem"
        Me.最終更新日時を更新しないで上書き保存UToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.最終更新日時を更新しないで上書き保存UToolStripMenuItem.Text = "最終更新日時を更新しないで上書き保存(&U)"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(284, 6)
        '
        'プレビューPToolStripMenuItem
        '
        Me.プレビューPToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.見積書MToolStripMenuItem, Me.粗利粗利率AToolStripMenuItem, Me.納品書NToolStripMenuItem, Me.請求書SToolStripMenuItem, Me.売上伝票UToolStripMenuItem, Me.受領書JToolStripMenuItem})
        Me.プレビューPToolStripMenuItem.Name = "プレビューPToolStripMenuItem"
        Me.プレビューPToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.プレビューPToolStripMenuItem.Text = "プレビュー(&V)"
        '
        '見積書MToolStripMenuItem
        '
        Me.見積書MToolStripMenuItem.Name = "見積書MToolStripMenuItem"
        Me.見積書MToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.見積書MToolStripMenuItem.Text = "見積書(&M)"
        '
        '粗利粗利率AToolStripMenuItem
        '
        Me.粗利粗利率AToolStripMenuItem.Name = "粗利粗利率AToolStripMenuItem"
        Me.粗利粗利率AToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.粗利粗利率AToolStripMenuItem.Text = "粗利/粗利率(&A)"
        '
        '納品書NToolStripMenuItem
        '
        Me.納品書NToolStripMenuItem.Name = "納品書NToolStripMenuItem"
        Me.納品書NToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.納品書NToolStripMenuItem.Text = "納品書(&N)"
        '
        '請求書SToolStripMenuItem
        '
        Me.請求書SToolStripMenuItem.Name = "請求書SToolStripMenuItem"
        Me.請求書SToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.請求書SToolStripMenuItem.Text = "請求書(&S)"
        '
        '売上伝票UToolStripMenuItem
        '
        Me.売上伝票UToolStripMenuItem.Name = "売上伝票UToolStripMenuItem"
        Me.売上伝票UToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.売上伝票UToolStripMenuItem.Text = "売上伝票(&U)"
        '
        '受領書JToolStripMenuItem
        '
        Me.受領書JToolStripMenuItem.Name = "受領書JToolStripMenuItem"
        Me.受領書JToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.受領書JToolStripMenuItem.Text = "受領書(&J)"
        '
        '印刷PToolStripMenuItem
        '
        Me.印刷PToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.見積書MToolStripMenuItem1, Me.粗利粗利率AToolStripMenuItem1, Me.納品書NToolStripMenuItem1, Me.請求書SToolStripMenuItem1, Me.売上伝票UToolStripMenuItem1, Me.受領書JToolStripMenuItem1})
        Me.印刷PToolStripMenuItem.Name = "印刷PToolStripMenuItem"
        Me.印刷PToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.印刷PToolStripMenuItem.Text = "印刷(&P)"
        '
        '見積書MToolStripMenuItem1
        '
        Me.見積書MToolStripMenuItem1.Name = "見積書MToolStripMenuItem1"
        Me.見積書MToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.見積書MToolStripMenuItem1.Text = "見積書(&M)"
        '
        '粗利粗利率AToolStripMenuItem1
        '
        Me.粗利粗利率AToolStripMenuItem1.Name = "粗利粗利率AToolStripMenuItem1"
        Me.粗利粗利率AToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.粗利粗利率AToolStripMenuItem1.Text = "粗利/粗利率(&A)"
        '
        '納品書NToolStripMenuItem1
        '
        Me.納品書NToolStripMenuItem1.Name = "納品書NToolStripMenuItem1"
        Me.納品書NToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.納品書NToolStripMenuItem1.Text = "納品書(&N)"
        '
        '請求書SToolStripMenuItem1
        '
        Me.請求書SToolStripMenuItem1.Name = "請求書SToolStripMenuItem1"
        Me.請求書SToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.請求書SToolStripMenuItem1.Text = "請求書(&S)"
        '
        '売上伝票UToolStripMenuItem1
        '
        Me.売上伝票UToolStripMenuItem1.Name = "売上伝票UToolStripMenuItem1"
        Me.売上伝票UToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.売上伝票UToolStripMenuItem1.Text = "売上伝票(&U)"
        '
        '受領書JToolStripMenuItem1
        '
        Me.受領書JToolStripMenuItem1.Name = "受領書JToolStripMenuItem1"
        Me.受領書JToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.受領書JToolStripMenuItem1.Text = "受領書(&J)"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(284, 6)
        '
        '設定EToolStripMenuItem
        '
        Me.設定EToolStripMenuItem.Name = "設定EToolStripMenuItem"
        Me.設定EToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.設定EToolStripMenuItem.Text = "設定(&E)"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(284, 6)
        '
        '閉じるCToolStripMenuItem
        '
        Me.閉じるCToolStripMenuItem.Name = "閉じるCToolStripMenuItem"
        Me.閉じるCToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
        Me.閉じるCToolStripMenuItem.Text = "閉じる(&C)"
        '
        '編集EToolStripMenuItem
        '
        Me.編集EToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.コピーCToolStripMenuItem, Me.貼り付けPToolStripMenuItem, Me.ToolStripMenuItem10, Me.行挿入IToolStripMenuItem, Me.階層挿入LToolStripMenuItem, Me.ToolStripMenuItem5, Me.小計挿入SToolStripMenuItem, Me.小計雑費挿入AToolStripMenuItem, Me.労務費行挿入RToolStripMenuItem, Me.値引挿入ToolStripMenuItem, Me.ToolStripMenuItem3, Me.削除DToolStripMenuItem})
        Me.編集EToolStripMenuItem.Name = "編集EToolStripMenuItem"
        Me.編集EToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.編集EToolStripMenuItem.Text = "編集(&E)"
        '
        'コピーCToolStripMenuItem
        '
        Me.コピーCToolStripMenuItem.Name = "コピーCToolStripMenuItem"
        Me.コピーCToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.コピーCToolStripMenuItem.Text = "行コピー(&C)"
        '
        '貼り付けPToolStripMenuItem
        '
        Me.貼り付けPToolStripMenuItem.Name = "貼り付けPToolStripMenuItem"
        Me.貼り付けPToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.貼り付けPToolStripMenuItem.Text = "行貼り付け(&P)"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(181, 6)
        '
        '行挿入IToolStripMenuItem
        '
        Me.行挿入IToolStripMenuItem.Name = "行挿入IToolStripMenuItem"
        Me.行挿入IToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.行挿入IToolStripMenuItem.Text = "行挿入(&I)"
        '
        '階層挿入LToolStripMenuItem
        '
        Me.階層挿入LToolStripMenuItem.Name = "階層挿入LToolStripMenuItem"
        Me.階層挿入LToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.階層挿入LToolStripMenuItem.Text = "階層挿入(&L)"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(181, 6)
        '
        '小計挿入SToolStripMenuItem
        '
        Me.小計挿入SToolStripMenuItem.Name = "小計挿入SToolStripMenuItem"
        Me.小計挿入SToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.小計挿入SToolStripMenuItem.Text = "小計行　挿入(&S)"
        '
        '小計雑費挿入AToolStripMenuItem
        '
        Me.小計雑費挿入AToolStripMenuItem.Name = "小計雑費挿入AToolStripMenuItem"
        Me.小計雑費挿入AToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.小計雑費挿入AToolStripMenuItem.Text = "小計・雑費行　挿入(&A)"
        '
        '労務費行挿入RToolStripMenuItem
        '
        Me.労務費行挿入RToolStripMenuItem.Name = "労務費行挿入RToolStripMenuItem"
        Me.労務費行挿入RToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.労務費行挿入RToolStripMenuItem.Text = "労務費行　挿入(&R)"
        '
        '値引挿入ToolStripMenuItem
        '
        Me.値引挿入ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.十円未満1ToolStripMenuItem, Me.百円未満JToolStripMenuItem, Me.千円未満ToolStripMenuItem, Me.万円未満ToolStripMenuItem, Me.十万円未満ToolStripMenuItem, Me.百万円未満ToolStripMenuItem, Me.壱千万円未満ToolStripMenuItem, Me.壱億円未満8ToolStripMenuItem, Me.ToolStripMenuItem1, Me.金額入力VToolStripMenuItem})
        Me.値引挿入ToolStripMenuItem.Name = "値引挿入ToolStripMenuItem"
        Me.値引挿入ToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.値引挿入ToolStripMenuItem.Text = "値引行　挿入(&N)"
        '
        '十円未満1ToolStripMenuItem
        '
        Me.十円未満1ToolStripMenuItem.Name = "十円未満1ToolStripMenuItem"
        Me.十円未満1ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.十円未満1ToolStripMenuItem.Text = "十円未満(&1)"
        '
        '百円未満JToolStripMenuItem
        '
        Me.百円未満JToolStripMenuItem.Name = "百円未満JToolStripMenuItem"
        Me.百円未満JToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.百円未満JToolStripMenuItem.Text = "百円未満(&2)"
        '
        '千円未満ToolStripMenuItem
        '
        Me.千円未満ToolStripMenuItem.Name = "千円未満ToolStripMenuItem"
        Me.千円未満ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.千円未満ToolStripMenuItem.Text = "千円未満(&3)"
        '
        '万円未満ToolStripMenuItem
        '
        Me.万円未満ToolStripMenuItem.Name = "万円未満ToolStripMenuItem"
        Me.万円未満ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.万円未満ToolStripMenuItem.Text = "壱万円未満(&4)"
        '
        '十万円未満ToolStripMenuItem
        '
        Me.十万円未満ToolStripMenuItem.Name = "十万円未満ToolStripMenuItem"
        Me.十万円未満ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.十万円未満ToolStripMenuItem.Text = "十万円未満(&5)"
        '
        '百万円未満ToolStripMenuItem
        '
        Me.百万円未満ToolStripMenuItem.Name = "百万円未満ToolStripMenuItem"
        Me.百万円未満ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.百万円未満ToolStripMenuItem.Text = "百万円未満(&6)"
        '
        '壱千万円未満ToolStripMenuItem
        '
        Me.壱千万円未満ToolStripMenuItem.Name = "壱千万円未満ToolStripMenuItem"
        Me.壱千万円未満ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.壱千万円未満ToolStripMenuItem.Text = "壱千万円未満(&7)"
        '
        '壱億円未満8ToolStripMenuItem
        '
        Me.壱億円未満8ToolStripMenuItem.Name = "壱億円未満8ToolStripMenuItem"
        Me.壱億円未満8ToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.壱億円未満8ToolStripMenuItem.Text = "壱億円未満(&8)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(153, 6)
        '
        '金額入力VToolStripMenuItem
        '
        Me.金額入力VToolStripMenuItem.Name = "金額入力VToolStripMenuItem"
        Me.金額入力VToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.金額入力VToolStripMenuItem.Text = "金額入力(&V)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(181, 6)
        '
        '削除DToolStripMenuItem
        '
        Me.削除DToolStripMenuItem.Name = "削除DToolStripMenuItem"
        Me.削除DToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.削除DToolStripMenuItem.Text = "行・階層　削除(&D)"
        '
        '表示VToolStripMenuItem
        '
        Me.表示VToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.表紙部ToolStripMenuItem, Me.単価ﾘｽﾄTToolStripMenuItem, Me.ﾂﾘｰ表示RToolStripMenuItem, Me.定型句EToolStripMenuItem})
        Me.表示VToolStripMenuItem.Name = "表示VToolStripMenuItem"
        Me.表示VToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.表示VToolStripMenuItem.Text = "表示(&V)"
        '
        '表紙部ToolStripMenuItem
        '
        Me.表紙部ToolStripMenuItem.Checked = True
        Me.表紙部ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.表紙部ToolStripMenuItem.Name = "表紙部ToolStripMenuItem"
        Me.表紙部ToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.表紙部ToolStripMenuItem.Text = "表紙部"
        '
        '単価ﾘｽﾄTToolStripMenuItem
        '
        Me.単価ﾘｽﾄTToolStripMenuItem.Checked = True
        Me.単価ﾘｽﾄTToolStripMenuItem.CheckOnClick = True
        Me.単価ﾘｽﾄTToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.単価ﾘｽﾄTToolStripMenuItem.Name = "単価ﾘｽﾄTToolStripMenuItem"
        Me.単価ﾘｽﾄTToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.単価ﾘｽﾄTToolStripMenuItem.Text = "単価ﾘｽﾄ(&T)"
        '
        'ﾂﾘｰ表示RToolStripMenuItem
        '
        Me.ﾂﾘｰ表示RToolStripMenuItem.Checked = True
        Me.ﾂﾘｰ表示RToolStripMenuItem.CheckOnClick = True
        Me.ﾂﾘｰ表示RToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ﾂﾘｰ表示RToolStripMenuItem.Name = "ﾂﾘｰ表示RToolStripMenuItem"
        Me.ﾂﾘｰ表示RToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.ﾂﾘｰ表示RToolStripMenuItem.Text = "ﾂﾘｰ表示(&R)"
        '
        '定型句EToolStripMenuItem
        '
        Me.定型句EToolStripMenuItem.Checked = True
        Me.定型句EToolStripMenuItem.CheckOnClick = True
        Me.定型句EToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.定型句EToolStripMenuItem.Name = "定型句EToolStripMenuItem"
        Me.定型句EToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.定型句EToolStripMenuItem.Text = "定型句(&E)"
        '
        'ﾍﾙﾌﾟHToolStripMenuItem
        '
        Me.ﾍﾙﾌﾟHToolStripMenuItem.Name = "ﾍﾙﾌﾟHToolStripMenuItem"
        Me.ﾍﾙﾌﾟHToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.ﾍﾙﾌﾟHToolStripMenuItem.Text = "ﾍﾙﾌﾟ(&H)"
        '
        'btnTanpyo
        '
        Me.btnTanpyo.Location = New System.Drawing.Point(614, DV1DEFTOP)
        Me.btnTanpyo.Name = "btnTanpyo"
        Me.btnTanpyo.Size = New System.Drawing.Size(62, 24)
        Me.btnTanpyo.TabIndex = 15
        Me.btnTanpyo.TabStop = False
        Me.btnTanpyo.Text = "単票"
        Me.btnTanpyo.UseVisualStyleBackColor = True
        Me.btnTanpyo.Visible = False
        '
        'cmbBunruiSub
        '
        Me.cmbBunruiSub.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBunruiSub.FormattingEnabled = True
        Me.cmbBunruiSub.Location = New System.Drawing.Point(3, 46)
        Me.cmbBunruiSub.Name = "cmbBunruiSub"
        Me.cmbBunruiSub.Size = New System.Drawing.Size(205, 20)
        Me.cmbBunruiSub.TabIndex = 16
        '
        'Process1
        '
        Me.Process1.StartInfo.Domain = ""
        Me.Process1.StartInfo.LoadUserProfile = False
        Me.Process1.StartInfo.Password = Nothing
        Me.Process1.StartInfo.StandardErrorEncoding = Nothing
        Me.Process1.StartInfo.StandardOutputEncoding = Nothing
        Me.Process1.StartInfo.UserName = ""
        Me.Process1.SynchronizingObject = Me
        '
        'dv1
        '
        Me.dv1.bChgFlag = False
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle22.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dv1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle22
        Me.dv1.ColumnHeadersHeight = 30
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dv1.DefaultCellStyle = DataGridViewCellStyle21
        Me.dv1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.dv1.Location = New System.Drawing.Point(DV1DEFLEFT, DV1DEFTOP)
        Me.dv1.Name = "dv1"
        Me.dv1.RowTemplate.Height = 21
        Me.dv1.Size = New System.Drawing.Size(562, 589)
        Me.dv1.TabIndex = 0
        '
        'frmMitMeisai
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(849, 621)
        Me.Controls.Add(Me.cmbBunruiSub)
        Me.Controls.Add(Me.btnTanpyo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.cmbUnit)
        Me.Controls.Add(Me.tv1)
        Me.Controls.Add(Me.cmbTanka)
        Me.Controls.Add(Me.cmbBunrui)
        Me.Controls.Add(Me.dv1)
        Me.Controls.Add(Me.dvTanka)
        Me.Controls.Add(Me.dvTeikei)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimizeBox = False
        Me.Name = "frmMitMeisai"
        Me.Text = "見積書　独立編集"
        Me.cmPopup.ResumeLayout(False)
        CType(Me.dvTanka, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTeikei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsTanka, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsTeikei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
