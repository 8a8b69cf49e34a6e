' Settings form for the meisai screen: ResetAll is the entry point, storing the calling
' frmMitMeisai in the shared frmgMitMeisai field, clearing the change flag and running the display
' routines for each settings section. DispLayoutParameter fills parallel title and id combos from
' t_Layout and returns the positions of the current page-1 and page-2 layouts, which drive the
' page display routines. ResetAll then moves focus on the meisai form and starts Timer1. The
' DispCmbFnt helpers place one editing combo over a cell of either font grid.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System


Partial Public Class frmMitEnv
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで生成されたコード "
#End Region 


#Region "フォーム初期表示処理"
	''' <summary>
	''' The Load handler does nothing; display state is built in ResetAll instead.
	''' </summary>
	Private Sub frmMitEnv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '処理しなし

    End Sub
#End Region


#Region "初期設定表示処理"
    Public Sub ResetAll(ByRef frm1 As frmMitMeisai)

        ' Filled by reference in DispLayoutParameter with the combo positions of igPrnLayoutNo1
        ' and igPrnLayoutNo2, or 0 when no row matches.
        Dim iIdx_1 As Integer
        Dim iIdx_2 As Integer

        ' Stored before the display steps, because the focus step below reads controls through
        ' frmgMitMeisai.
        frmgMitMeisai = frm1
        bgmInitEnd = False

        変更あり(False)

        '全般設定表示
        全般設定表示()

        '印刷設定表示
        印刷設定表示()

        'フォント設定表示
        フォント設定表示()

        'レイアウトパラメータをコンボボックスに表示(フォーム)

        'レイアウト識別コンボ作成
        DispLayoutParameter(1, iIdx_1, iIdx_2)

        '一ページ目設定表示
        一ページ目設定表示(iIdx_1)

        '二ページ目設定表示
        二ページ目設定表示(iIdx_2)

        'ページ１終了設定
        If frmgMitMeisai.cmbBunrui.Visible Then
            ' cmbBunrui takes priority over btnTanpyo; when neither is visible, focus is left
            ' unchanged.
            frmgMitMeisai.cmbBunrui.Focus()
        ElseIf frmgMitMeisai.btnTanpyo.Visible Then
            frmgMitMeisai.btnTanpyo.Focus()
        End If

        '印刷初期設定を表示
        With Me.Timer1
            ' Interval is in milliseconds, so the timer first fires about 300 ms after ResetAll
            ' enables it.
            .Interval = 300
            .Enabled = True
        End With

    End Sub
#End Region

#Region "変更フラグをSet、適用ボタンのセット"
    ''' <summary>
    ''' Keeps the Apply button and bgmChgFlag in step, so a freshly displayed form starts with Apply
    ''' disabled.
    ''' </summary>
    Private Sub 変更あり(ByVal bChgFlag As Boolean)
        If bChgFlag Then
            btnApply.Enabled = True
        Else
            btnApply.Enabled = False
        End If

        bgmChgFlag = bChgFlag
    End Sub
#End Region

#Region "フォント選択コントロール表示処理"
    ''' <summary>
    ''' rect is relative to the grid, dvFntHyo when bHyoFlag is True and dvFntMei otherwise, so the
    ''' grid's Left and Top are added; a grid at Left 20 with a cell at Left 50 puts the combo at
    ''' 70.
    ''' </summary>
    Private Sub DispCmbFntName(ByVal szText As String, ByRef rect As System.Drawing.Rectangle, ByVal bHyoFlag As Boolean)
        With Me.cmbFntName
            .Text = szText
            If bHyoFlag Then
                .Left = Me.dvFntHyo.Left + rect.Left
                .Top = Me.dvFntHyo.Top + rect.Top
            Else
                .Left = Me.dvFntMei.Left + rect.Left
                .Top = Me.dvFntMei.Top + rect.Top
            End If
            .Width = rect.Width
            .Height = rect.Height
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Same placement over the chosen grid as DispCmbFntName, for the style combo.
    ''' </summary>
    Private Sub DispCmbFntStyle(ByVal szText As String, ByRef rect As System.Drawing.Rectangle, ByVal bHyoFlag As Boolean)
        With Me.cmbFntStyle
            .Text = szText
            If bHyoFlag Then
                .Left = Me.dvFntHyo.Left + rect.Left
                .Top = Me.dvFntHyo.Top + rect.Top
            Else
                .Left = Me.dvFntMei.Left + rect.Left
                .Top = Me.dvFntMei.Top + rect.Top
            End If
            .Width = rect.Width
            .Height = rect.Height
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Same placement pattern, for the size combo.
    ''' </summary>
    Private Sub DispCmbFntSize(ByVal szText As String, ByRef rect As System.Drawing.Rectangle, ByVal bHyoFlag As Boolean)
        With Me.cmbFntSize
            .Text = szText
            If bHyoFlag Then
                .Left = Me.dvFntHyo.Left + rect.Left
                .Top = Me.dvFntHyo.Top + rect.Top
            Else
                .Left = Me.dvFntMei.Left + rect.Left
                .Top = Me.dvFntMei.Top + rect.Top
            End If
            .Width = rect.Width
            .Height = rect.Height
            .Visible = True
            .Focus()
        End With
    End Sub

    ''' <summary>
    ''' Same placement pattern, for the alignment combo.
    ''' </summary>
    Private Sub DispCmbFntAlign(ByVal szText As String, ByRef rect As System.Drawing.Rectangle, ByVal bHyoFlag As Boolean)
        With Me.cmbFntAlign
            .Text = szText
            If bHyoFlag Then
                .Left = Me.dvFntHyo.Left + rect.Left
                .Top = Me.dvFntHyo.Top + rect.Top
            Else
                .Left = Me.dvFntMei.Left + rect.Left
                .Top = Me.dvFntMei.Top + rect.Top
            End If
            .Width = rect.Width
            .Height = rect.Height
            .Visible = True
            .Focus()
        End With
    End Sub
#End Region


#Region "レイアウトテーブルの検索"
    '用途別リストから該当するレイアウト命令をデータベースより検索し、
    '用途別リストコンボボックスにセットする。
    Private Sub DispLayoutParameter(ByVal iCategory As Integer, ByRef iIndex1 As Integer, ByRef iIndex2 As Integer)
        '用途別リストコンボボックスをクリアする。

        Me.cmbUser1.Items.Clear()
        ' All four combos are cleared and refilled together, so item n in a title combo and item n
        ' in its id combo come from the same row.
        Me.cmbUser2.Items.Clear()

        Me.cmbUserInd1.Items.Clear()
        Me.cmbUserInd2.Items.Clear()

        ' Defaults used when no row id matches or the query fails.
        iIndex1 = 0 '一ページ目
        iIndex2 = 0 '二ページ目

        Dim mcn As SqlConnection = Nothing
        Dim mdr As SqlDataReader = Nothing

        Try

            ' Newest rows come first, so index 0, the default, is the most recently updated
            ' layout.
            Dim szSQL As String = "SELECT * FROM t_Layout " _
                                    & "WHERE Category = @Category " _
                                    & "ORDER BY UpdateDate DESC"

            Dim mcm As SqlCommand

            mcn = New SqlConnection(GetCnStringMitumori(bgServer))
            mcm = New SqlCommand(szSQL, mcn)
            mcm.Parameters.AddWithValue("@Category", iCategory)

            mcn.Open()

            mdr = mcm.ExecuteReader()

            While (mdr.Read())
                '一ページ目
                Me.cmbUser1.Items.Add(mdr("Title"))

                '二ページ目
                Me.cmbUser2.Items.Add(mdr("Title"))

                Me.cmbUserInd1.Items.Add(mdr("id")) '一ページ目
                Me.cmbUserInd2.Items.Add(mdr("id")) '二ページ目

                'インデックスを求める。
                If igPrnLayoutNo1 = mdr("id") Then
                    ' Count - 1 is the position of the item just added; a match on the third row
                    ' gives 2, and if an id repeats, the last match wins.
                    iIndex1 = Me.cmbUser1.Items.Count - 1
                End If
                If igPrnLayoutNo2 = mdr("id") Then
                    iIndex2 = Me.cmbUser2.Items.Count - 1
                End If

            End While

            mdr.Close()
            mcn.Close()

        Catch ex As Exception

            ' On any error the combos keep the rows read so far and both indexes keep their last
            ' values.
            MsgBox("DispLayoutParameter() error", MsgBoxStyle.Information)

        Finally
            ' Runs on success and on error, closing the reader before its connection.
            If mdr IsNot Nothing Then mdr.Close()
            If mcn IsNot Nothing Then mcn.Close()
        End Try
    End Sub
#End Region

End Class
