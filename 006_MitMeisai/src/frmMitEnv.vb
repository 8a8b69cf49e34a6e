' Declares the designer half of the frmMitEnv Windows Forms dialog: its control fields, a few
' state flags, a frmMitMeisai reference and the disposal logic. The constructor builds the
' controls through InitializeComponent, and Dispose later releases the components container before
' the base form. Most controls come in parallel sets whose names end in 1 and 2, each with its own
' GroupBox, PictureBox, DomainUpDown boxes and reset button.
Option Explicit On
Option Strict On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMitEnv
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the components container throws,
        ' so the form's own handles are still released.
        Try
            ' When disposing is False the call comes from finalization, so other managed objects
            ' are left alone; components can also be Nothing when no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers declared with Handles clauses attach to these controls
    ''' automatically, and rebind if a field is reassigned.
    ''' </summary>
    Friend WithEvents cmbUser1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkBiko1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkKoji As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents dudTM1 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnMarginReset1 As System.Windows.Forms.Button
    Friend WithEvents dudBM1 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents dudRM1 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents dudLM1 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btnMarginReset2 As System.Windows.Forms.Button
    Friend WithEvents dudBM2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents dudRM2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents dudLM2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents dudTM2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents lstColor2 As System.Windows.Forms.ListBox
    Friend WithEvents lstHoko2 As System.Windows.Forms.ListBox
    Friend WithEvents lstSize2 As System.Windows.Forms.ListBox
    Friend WithEvents lstHM2 As System.Windows.Forms.ListBox
    Friend WithEvents cmbUser2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkBiko2 As System.Windows.Forms.CheckBox
    Friend WithEvents rbUser2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbYosi2 As System.Windows.Forms.RadioButton
    Friend WithEvents cmbPageNo2 As System.Windows.Forms.ComboBox
    Friend WithEvents dudRow2 As System.Windows.Forms.DomainUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cmbUserInd1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUserInd2 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLayNo As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFntAlign As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFntStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFntSize As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFntName As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' These Boolean flags start False, False and True when the form is constructed.
    ''' </summary>
    Dim bgmInitEnd As Boolean = False
    Dim bgmChgFlag As Boolean = False

    Dim bgmFntHyoSel As Boolean = True

    ''' <summary>
    ''' Starts as Nothing until something assigns a frmMitMeisai instance to it.
    ''' </summary>
    Private frmgMitMeisai As frmMitMeisai

    ''' <summary>
    ''' InitializeComponent must run first so every control field above is created before any other
    ''' code uses it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
