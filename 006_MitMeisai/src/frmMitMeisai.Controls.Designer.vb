Partial Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents dv1 As clsDataGridViewEx
    Friend WithEvents cmPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents dvTanka As System.Windows.Forms.DataGridView
    Friend WithEvents dvTeikei As System.Windows.Forms.DataGridView
    Friend WithEvents cmbBunrui As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripMenuItemInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tv1 As System.Windows.Forms.TreeView
    Friend WithEvents cmbTanka As System.Windows.Forms.ComboBox
    Friend WithEvents bsTanka As System.Windows.Forms.BindingSource
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ﾌｧｲﾙFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 閉じるCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 編集EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピーCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 貼り付けPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ﾍﾙﾌﾟHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bsTeikei As System.Windows.Forms.BindingSource
    Friend WithEvents 表示VToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 行挿入IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 単価ﾘｽﾄTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ﾂﾘｰ表示RToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 定型句EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 値引挿入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 百円未満JToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 千円未満ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 万円未満ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 十万円未満ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 百万円未満ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壱千万円未満ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 値引挿入NToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 百円未満JToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 千円未満SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壱万円未満IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 十万円未満YToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
