''' <summary>
''' A dialog for editing one font setting (typeface, weight, size and alignment) of a detail line
''' and writing it back. ResetAll must run before the form is used: it fills the four lists, loads
''' the packed setting string and unpacks it into the lists. The change handlers mark the form
''' dirty, but only after ResetAll has finished, as guarded by bgInitEnd. OK packs the chosen values
''' and writes either this line's setting or, when the checkbox is on, the setting for igMitID, then
''' notifies frmMitMeisai; with no changes it only closes.
''' </summary>
Public Class frmFontMeisai
    ''' <summary>
    ''' ID of the detail line being edited. ResetAll sets it, and OK's single-line update uses it.
    ''' </summary>
    Private igMeisaiID As Integer = 0
    Private igFontID As Integer = 0
    ''' <summary>
    ''' Dirty flag. Any list or checkbox change after initialization sets it, and OK reads it to
    ''' decide whether to write anything.
    ''' </summary>
    Private bgChgFlag As Boolean = False
    ''' <summary>
    ''' False while ResetAll fills the controls, so the change events raised by Clear, Add and Text
    ''' assignments are not counted as user edits.
    ''' </summary>
    Private bgInitEnd As Boolean = False

    ''' <summary>
    ''' キャンセルボタンを押した時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' ヘルプボタンを押した時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Call System.Windows.Forms.Help.ShowHelp(Me, szgHelpFile, HelpNavigator.Topic, szgHelpFolder & "File/MeisaiSenyo/fontmeisai.html")
    End Sub

    ''' <summary>
    ''' 初期表示を行います
    ''' </summary>
    ''' <param name="iMeisaiID"></param>
    ''' <param name="iFontID"></param>
    ''' <remarks></remarks>
    Public Sub ResetAll(ByVal iMeisaiID As Integer, ByVal iFontID As Integer)
        ' Cleared first so that filling the lists below cannot set bgChgFlag through the
        ' SelectedIndexChanged handlers.
        bgInitEnd = False
        igMeisaiID = iMeisaiID
        igFontID = iFontID
        bgChgFlag = False

        Dim bSameFontSetting As Boolean
        Dim iSize As Integer = 0
        Dim sAlign As String
        Dim sFul As String = ""
        Dim sName As String = ""
        Dim sSize As String
        Dim sStyle As String = ""

        sSize = ""
        sAlign = ""

        bSameFontSetting = False

        lstName.Items.Clear()
        lstName.Items.Add("明朝")
        lstName.Items.Add("ゴシック")

        lstStyle.Items.Clear()
        lstStyle.Items.Add("標準")
        lstStyle.Items.Add("太字")

        lstSize.Items.Clear()
        ' Adds every integer size from FONTSIZEMIN to FONTSIZEMAX inclusive, as Integer items.
        For iSize = FONTSIZEMIN To FONTSIZEMAX
            lstSize.Items.Add(iSize)
        Next

        lstAlign.Items.Clear()
        lstAlign.Items.Add("左寄せ")
        lstAlign.Items.Add("中央")
        lstAlign.Items.Add("右寄せ")

        sFul = GetFontInfoMeisaiFromSqlData(iMeisaiID, iFontID)
        ' If the stored string cannot be unpacked, the lists fall back to 明朝, 標準, 11 and 左寄せ.
        If Not (UnpackFontInf(sFul, sName, sStyle, sSize, sAlign, bSameFontSetting)) Then
            lstName.Text = "明朝"
            lstStyle.Text = "標準"
            lstSize.Text = "11"
            lstAlign.Text = "左寄せ"
        Else
            ' Stored names may be full face names. ＭＳ Ｐ明朝 and ＭＳ Ｐゴシック map to the two list
            ' entries, and any other name becomes 明朝.
            Select Case sName
                Case "明朝", "ゴシック"
                    lstName.Text = sName
                Case "ＭＳ Ｐ明朝"
                    lstName.Text = "明朝"
                Case "ＭＳ Ｐゴシック"
                    lstName.Text = "ゴシック"
                Case Else
                    lstName.Text = "明朝"
            End Select
            ' Style, size and alignment are assigned as stored, with no mapping like the one used
            ' for the name.
            lstStyle.Text = sStyle
            lstSize.Text = sSize
            lstAlign.Text = sAlign
        End If

        ' Reset while bgInitEnd is still False, so this assignment does not mark the form as
        ' changed.
        chkAll.Checked = False

        ' From here on, user selections set bgChgFlag.
        bgInitEnd = True

    End Sub

    ''' <summary>
    ''' ＯＫボタンを押した時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        '変更がない場合、画面を閉じる
        If Not (bgChgFlag) Then
            ' Nothing is saved and frmMitMeisai is not notified on this path.
            Me.Close()
            Exit Sub
        End If

        Dim bSameFontSetting As Boolean
        Dim sAlign As String
        Dim sFul As String = ""
        Dim sName As String = lstName.Text
        Dim sSize As String
        Dim sStyle As String = lstStyle.Text

        sSize = lstSize.Text
        sAlign = lstAlign.Text
        bSameFontSetting = False

        ' The all-lines checkbox decides which update runs below.
        If chkAll.Checked Then
            bSameFontSetting = True
        End If

        ' Fills sFul with the packed form of the four values and the flag, which both update calls
        ' store.
        Call PackFontInf(sName, sStyle, sSize, sAlign, bSameFontSetting, sFul)
        ' When checked, the update is keyed by igMitID and bgLayerMitumori instead of igMeisaiID.
        If bSameFontSetting Then
            '内訳明細を更新する
            Call UpdatFontSettingMeisaiAll(igMitID, igFontID, sFul, bgLayerMitumori)
        Else
            '内訳明細を更新する
            Call UpdatFontSettingMeisai(igMeisaiID, igFontID, sFul)
        End If

        ' Reached only after one of the updates has run, so frmMitMeisai is told of a change only
        ' when something was written.
        My.Forms.frmMitMeisai.変更あり(True)
        Me.Close()
    End Sub

    ''' <summary>
    ''' チェックが変わった時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        '初期表示中は処理しない
        If Not (bgInitEnd) Then Exit Sub
        ' Toggling the checkbox alone counts as a change, so OK will write even if no font value
        ' differs.
        bgChgFlag = True
    End Sub

    ''' <summary>
    ''' フォントが変わった時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstName.SelectedIndexChanged
        '初期表示中は処理しない
        If Not (bgInitEnd) Then Exit Sub
        ' Any selection event after initialization counts, even if the user reselects the same
        ' entry.
        bgChgFlag = True
    End Sub

    ''' <summary>
    ''' スタイルが変わった時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstStyle.SelectedIndexChanged
        '初期表示中は処理しない
        If Not (bgInitEnd) Then Exit Sub
        bgChgFlag = True
    End Sub

    ''' <summary>
    ''' サイズが変わった時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSize.SelectedIndexChanged
        '初期表示中は処理しない
        If Not (bgInitEnd) Then Exit Sub
        bgChgFlag = True
    End Sub

    ''' <summary>
    ''' 位置が変わった時の処理を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lstAlign_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAlign.SelectedIndexChanged
        '初期表示中は処理しない
        If Not (bgInitEnd) Then Exit Sub
        bgChgFlag = True
    End Sub
End Class
