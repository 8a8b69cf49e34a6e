' Declares the fields and setup code of a Windows Forms window: the WithEvents menu items,
' separators, button, combo box and Process component, plus class-scope state that persists
' between events. The constructor builds the controls through InitializeComponent before anything
' else can touch them. Dispose frees the components container and then always hands off to the
' base form. A DataSet with two DataTable slots holds layout data, and a public field can
' reference a frmMitHyosi instance.
Imports MySub

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these as WithEvents lets any method with a Handles clause receive the item's
    ''' events; assigning a new instance to a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents 百万円未満HToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壱千万円未満CToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 小計挿入SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 小計挿入SToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnTanpyo As System.Windows.Forms.Button
    Friend WithEvents 小計雑費挿入AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 小計雑費挿入AToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 金額入力VToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 十円未満1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壱億円未満8ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 十円未満1ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 壱億円未満8ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 金額入力VToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmbBunruiSub As System.Windows.Forms.ComboBox
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 労務費行挿入RToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 労務費行挿入RToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 表紙部ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新規保存NToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents プレビューPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 見積書MToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 印刷PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 見積書MToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents 設定EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 粗利粗利率AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 納品書NToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 請求書SToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 売上伝票UToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 受領書JToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 粗利粗利率AToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 納品書NToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 請求書SToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 売上伝票UToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 受領書JToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 階層挿入LToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 階層挿入LToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 最終更新日時を更新しないで上書き保存UToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Both flags are Public, so code outside this class can read or set them; bgmChgFlag starts
    ''' False, so a freshly opened form counts as unchanged.
    ''' </summary>
    Public bgmFontSetInd As Boolean = False
    Public bgmChgFlag As Boolean = False                                        'データが変わったら

    ''' <summary>
    ''' With no initializer this is False until set, unlike bgBindEnd below, which starts True.
    ''' </summary>
    Private bgmInitEnd As Boolean                                               '初期処理終了
    Private bgBindEnd As Boolean = True

    ''' <summary>
    ''' -1 means no row is selected, because valid row indices start at 0.
    ''' </summary>
    Private igSelRowIndex As Integer = -1                                       '選択行
    Private bgInsertRow As Boolean = False                                      '行挿入中
    ''' <summary>
    ''' Both start at 0, the first row index.
    ''' </summary>
    Private igRowDownBtnTanpyo As Integer = 0                                   '単票印刷ボタン
    Private igTopRowIndexShow As Integer = 0                                    '表示開始行

    Private bgFormClosing As Boolean = False
    ''' <summary>
    ''' The DataSet is created with the form and named "Lay"; the two DataTable fields stay Nothing
    ''' until tables are assigned, so code using them must run after that.
    ''' </summary>
    Private dsgDset As New DataSet("Lay")                                       'レイアウト用
    Private dtgmLay As DataTable                                                '帳票レイアウト用テーブル（明細）
    Private dtgmLaySub As DataTable                                             '帳票レイアウト用テーブル（項目）

    ''' <summary>
    ''' Public and Nothing until assigned, so callers must check it before use.
    ''' </summary>
    Public frmgMitHyo As frmMitHyosi                                            '見積表紙

    ''' <summary>
    ''' InitializeComponent must run first; until it does, every WithEvents control field is Nothing
    ''' and any access would throw.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components container
        ' throws.
        Try
            ' Managed components are freed only on an explicit Dispose call (disposing True), not
            ' during finalization; the Nothing check covers a form whose container was never
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same flag keeps the base form's cleanup consistent with this override's
            ' choice.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
