' Reads the settings dialog's controls into shared print, font and numbering values and pushes
' them to the estimate detail form held in frmgMitMeisai. Most change handlers do nothing until
' bgmInitEnd is True and otherwise call 変更あり(True). OK applies only when bgmChgFlag is True, while
' Apply always applies. UpdateSetting reads general, print, font, page-one and then page-two
' settings, so page two can copy page one's results, and only then asks the detail form to
' refresh. Each page picks its layout either from standard list selections or from a user-defined
' entry chosen by combo index, and SetLayoutEnabled keeps only the matching controls enabled.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMitEnv
	Inherits System.Windows.Forms.Form

#Region "印刷レイアウト設定"
	''' <summary>
	''' Works out the page-one layout number. With rbYosi1 checked, GetStdLayoutNo builds it from
	''' chkKoji, the row count, the page-number index, chkBiko1 and the four list selections.
	''' Otherwise it is the cmbUserInd1 entry at cmbUser1's selected position, so the two combos
	''' must hold parallel lists. Paper size and orientation are then taken from that number, so
	''' they follow the layout rather than any separate control. Margins are copied from the up-down
	''' boxes.
	''' </summary>
	Private Sub 一ページ目設定取得()
		Dim bKoji As Boolean
		Dim bBiko As Boolean
		Dim iNumRow As Integer
		Dim iPageNoIndex As Integer
		
		'工事名
		If rbYosi1.Checked = True Then
			If chkKoji.Checked = True Then
				bKoji = True
			Else
                bKoji = False
			End If
			' With Option Strict Off the up-down text converts implicitly to Integer, and text
			' that is not numeric throws here.
			iNumRow = dudRow1.Text
			'備考
			If chkBiko1.Checked = True Then
				bBiko = True
			Else
                bBiko = False
			End If
			'ページNo
			Select Case cmbPageNo1.SelectedIndex
				Case 0
                    iPageNoIndex = 0
				Case 1
                    iPageNoIndex = 1
				Case 2
                    iPageNoIndex = 2
			End Select
			' Index 0 of lstHM1 is the blank entry and forces a row count of 0. For any other
			' entry, a row count of 0 is replaced by the standard count. For example, entry 2 with
			' the row box at 0 becomes GetStdNumRowOldData(2, lstSize1 index, lstHoko1 index).
			Select Case lstHM1.SelectedIndex
				Case 0 '空白の場合
					iNumRow = 0
				Case Else
					If iNumRow = 0 Then
                        iNumRow = GetStdNumRowOldData(lstHM1.SelectedIndex, lstSize1.SelectedIndex, lstHoko1.SelectedIndex)
                    End If
			End Select
			' Stored in the shared igPrnLayoutNo1, which 二ページ目設定取得 copies when the pages are not
			' separated.
			igPrnLayoutNo1 = GetStdLayoutNo(bKoji, iNumRow, iPageNoIndex, bBiko, lstHM1.SelectedIndex, lstSize1.SelectedIndex, lstHoko1.SelectedIndex, lstColor1.SelectedIndex)
        Else
            ' rbUser1_CheckedChanged refuses user mode when cmbUser1 is empty. The text of the
            ' parallel cmbUserInd1 item is parsed as the layout number, and text that is not
            ' numeric throws.
            igPrnLayoutNo1 = CInt(cmbUserInd1.Items(cmbUser1.SelectedIndex).ToString)
        End If
		'ページ設定
		igPrnSize1 = GetPrnSize(igPrnLayoutNo1)
		' Size and orientation come from the layout number in both branches, so a user layout
		' carries its own paper settings.
		igPrnOrientation1 = GetPrnOrientation(igPrnLayoutNo1)
		'マージン
		igPrnLM1 = dudLM1.Text
		igPrnTM1 = dudTM1.Text
		igPrnRM1 = dudRM1.Text
        igPrnBM1 = dudBM1.Text

	End Sub
	
	''' <summary>
	''' Shows the stored page-two layout in the page-two controls. Each standard attribute is
	''' decoded from igPrnLayoutNo2 and written to its control, whatever kind of layout it is. The
	''' radio buttons and cmbUser2 are then set depending on whether the number is standard,
	''' registered or user-defined, and iIndex2 picks the cmbUser2 entry for a user layout. An empty
	''' cmbUser2 forces rbYosi2 on in every case. Enabling is applied last, followed by the stored
	''' margins.
	''' </summary>
	Private Sub 二ページ目設定表示(ByVal iIndex2 As Integer)
		'備考
		If GetStdBiko(igPrnLayoutNo2) = True Then
			chkBiko2.Checked = True
		Else
			chkBiko2.Checked = False
		End If
        SetDudRowNum(dudRow2, GetStdNumRow(igPrnLayoutNo2))
        SetLstHm(lstHM2, GetStdHMIndex(igPrnLayoutNo2))
        SetLstSize(lstSize2, GetStdSizeIndex(igPrnLayoutNo2))
        SetLstHoko(lstHoko2, GetStdHokoIndex(igPrnLayoutNo2))
        SetLstColor(lstColor2, GetStdColorIndex(igPrnLayoutNo2))
        SetCmbPageNo(cmbPageNo2, GetStdPageNoIndex(igPrnLayoutNo2))
        ' The list controls were filled above for every layout kind, so they still hold values
        ' while a user layout keeps them disabled.
        If IsStdFormat(igPrnLayoutNo2) = True Then
            rbYosi2.Checked = True
            If cmbUser2.Items.Count > 0 Then
                cmbUser2.SelectedIndex = 0
            End If
            cmbUser2.Enabled = False

        ElseIf IsRegistFormat(igPrnLayoutNo2) = True Then
            ' A registered layout selects the first user entry and disables cmbUser2, but leaves
            ' the radio buttons unchanged.
            If cmbUser2.Items.Count > 0 Then
                cmbUser2.SelectedIndex = 0
            End If
            cmbUser2.Enabled = False


        Else
            rbUser2.Checked = True '2005/11/8

            If cmbUser2.Items.Count > 0 Then
                ' iIndex2 must be below the item count, because an out-of-range SelectedIndex
                ' throws.
                cmbUser2.SelectedIndex = iIndex2
            End If
        End If
        '2005/11/8
        If cmbUser2.Items.Count = 0 Then
            rbYosi2.Checked = True

        End If

        ' Runs after the radio state is settled, so the enabled group matches the final choice.
        SetLayoutEnabled(1)
        Call SetDudMargin(dudLM2, igPrnLM2)
        Call SetDudMargin(dudTM2, igPrnTM2)
        Call SetDudMargin(dudRM2, igPrnRM2)
        Call SetDudMargin(dudBM2, igPrnBM2)

	End Sub
	
	''' <summary>
	''' When bgPrnSep12 is True, page two is read from its own controls in the same way as page one.
	''' The difference is that GetStdLayoutNo always gets False as its first argument, since chkKoji
	''' belongs only to page one. When bgPrnSep12 is False, page two copies page one's layout
	''' number, size and orientation, so 一ページ目設定取得 must have run first.
	''' </summary>
	Private Sub 二ページ目設定取得()
		Dim bBiko As Boolean
		Dim iNumRow As Integer
		Dim iPageNoIndex As Integer
		
		'工事名
		If bgPrnSep12 = True Then
			If rbYosi2.Checked = True Then
				
				'備考
				If chkBiko2.Checked = True Then
					bBiko = True
				Else
					bBiko = False
				End If
				iNumRow = dudRow2.Text
				'ページNo
				Select Case cmbPageNo2.SelectedIndex
					Case 0
						iPageNoIndex = 0
					Case 1
						iPageNoIndex = 1
					Case 2
						iPageNoIndex = 2
				End Select
				Select Case lstHM2.SelectedIndex
					Case 0 '空白の場合
						iNumRow = 0
					Case Else
                        If iNumRow = 0 Then iNumRow = GetStdNumRowOldData(lstHM2.SelectedIndex, lstSize2.SelectedIndex, lstHoko2.SelectedIndex)
				End Select
				igPrnLayoutNo2 = GetStdLayoutNo(False, iNumRow, iPageNoIndex, bBiko, lstHM2.SelectedIndex, lstSize2.SelectedIndex, lstHoko2.SelectedIndex, lstColor2.SelectedIndex)
			Else
				igPrnLayoutNo2 = CInt(cmbUserInd2.Items(cmbUser2.SelectedIndex).ToString)
			End If
			'ページ設定
			igPrnSize2 = GetPrnSize(igPrnLayoutNo2)
			igPrnOrientation2 = GetPrnOrientation(igPrnLayoutNo2)
			'マージン
			igPrnLM2 = dudLM2.Text
			igPrnTM2 = dudTM2.Text
			igPrnRM2 = dudRM2.Text
			igPrnBM2 = dudBM2.Text
		Else
			' These page-one globals must already be current. The margins are re-read from the
			' page-one boxes rather than from igPrnLM1 and the others, which gives the same values
			' here.
			igPrnLayoutNo2 = igPrnLayoutNo1
			igPrnSize2 = igPrnSize1
			igPrnOrientation2 = igPrnOrientation1
			igPrnLM2 = dudLM1.Text
			igPrnTM2 = dudTM1.Text
			igPrnRM2 = dudRM1.Text
			igPrnBM2 = dudBM1.Text
		End If
	End Sub
	
	''' <summary>
	''' Index 0 selects the page-one control set, and any other value selects page two's.
	''' </summary>
	Private Sub SetLayoutEnabled(ByVal iIndex As Integer)
		If iIndex = 0 Then
			Call SetLayoutEnabledBdody(iIndex, rbYosi1, lstHM1, lstSize1, lstHoko1, lstColor1, chkBiko1, cmbPageNo1, dudRow1, cmbUser1)
		Else
			Call SetLayoutEnabledBdody(iIndex, rbYosi2, lstHM2, lstSize2, lstHoko2, lstColor2, chkBiko2, cmbPageNo2, dudRow2, cmbUser2)
		End If
	End Sub
	
	''' <summary>
	''' When rbYosi is checked, the standard-layout controls are enabled and the user combo is
	''' disabled; otherwise the reverse applies, so only one way of choosing a layout is usable at a
	''' time. chkKoji is toggled only for index 0.
	''' </summary>
	Private Sub SetLayoutEnabledBdody(ByVal iIndex As Integer, ByRef rbYosi As RadioButton, ByRef lstHM As ListBox, ByRef lstSize As ListBox, ByRef lstHoko As ListBox, ByRef lstColor As ListBox, ByRef chkBiko As CheckBox, ByRef cmbPageNo As ComboBox, ByRef dudRow As DomainUpDown, ByRef cmbUser As ComboBox)
		If rbYosi.Checked = True Then
			lstHM.Enabled = True
			lstSize.Enabled = True
			lstHoko.Enabled = True
			lstColor.Enabled = True
			chkBiko.Enabled = True
			cmbPageNo.Enabled = True
			dudRow.Enabled = True
			If iIndex = 0 Then chkKoji.Enabled = True
			cmbUser.Enabled = False
		Else
			lstHM.Enabled = False
			lstSize.Enabled = False
			lstHoko.Enabled = False
			lstColor.Enabled = False
			chkBiko.Enabled = False
			cmbPageNo.Enabled = False
			dudRow.Enabled = False
			If iIndex = 0 Then chkKoji.Enabled = False
			cmbUser.Enabled = True
		End If
	End Sub
#End Region
	
#Region "ボタン類"
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		Call Me.Close()
	End Sub
	
	''' <summary>
	''' Apply always runs UpdateSetting, whether or not bgmChgFlag is set, and keeps the dialog
	''' open.
	''' </summary>
	Private Sub btnApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnApply.Click
		Call UpdateSetting()
	End Sub
	
	Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
		' The update is skipped when bgmChgFlag is not True, and the dialog closes in both cases.
		If bgmChgFlag = True Then
			Call UpdateSetting()
		End If
		Call Me.Close()
	End Sub
	
	Private Sub btnHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHelp.Click
		System.Windows.Forms.Help.ShowHelp(CType(Me, System.Windows.Forms.Control), szgHelpFile, System.Windows.Forms.HelpNavigator.Topic, szgHelpFolder & "File/Dokuritu/mitenv.html")
	End Sub
	
	
	''' <summary>
	''' The order matters here. The global settings are read first, then page one before page two,
	''' because page two may copy page one's results. The detail form is refreshed only after every
	''' global has been set. The detail form is marked changed, and this dialog's 変更あり is then
	''' called with False.
	''' </summary>
	Private Sub UpdateSetting()
		Dim pMeisai As frmMitMeisai

		Call 全般設定取得()

		Call 印刷設定取得()

		Call フォント設定取得()

		Call 一ページ目設定取得()

        Call 二ページ目設定取得()

        ' The calls on the detail form run in this order: caption, the temp detail table for
        ' igMitID, SetDv1MeishoKikaku, the post-amount routine, and finally its own change mark.
        pMeisai = frmgMitMeisai

        Call pMeisai.SetMitHyoCaptionKoji()

        Call pMeisai.UpdateTblMeisaiTmp(igMitID)

		Call pMeisai.SetDv1MeishoKikaku()

		Call pMeisai.金額更新後処理()

        Call pMeisai.変更あり(True)

        pMeisai = Nothing

        Call 変更あり(False)

    End Sub

#End Region

#Region "フォント設定"
    Private Sub フォント設定取得()
        Call CreateFontIniFileFromDv()
	End Sub
	
	''' <summary>
	''' Rebuilds two font ini files from the dvFntHyo and dvFntMei grids. Each file is deleted
	''' first, so sections for rows no longer in a grid do not carry over. Each grid row then
	''' becomes a section named by its Element cell, with one key per font cell. dvFntHyo rows write
	''' four keys including FntAlign, and dvFntMei rows write three, with no alignment. A cell whose
	''' Value is Nothing throws on ToString.
	''' </summary>
	Private Sub CreateFontIniFileFromDv()
		
		Dim pKoumokuName As String
		Dim szFntFName As String
		Dim szFntName As String
		Dim szFntStyle As String
		Dim szFntSize As String
		Dim szFntAlign As String
		Dim i As Integer
		
		'見出し
		szFntFName = ""
        szFntFName = GetFntHyoIniFname(igMitID)
        ' Because the file is deleted before writing, an empty grid leaves no file at all.
        If System.IO.File.Exists(szFntFName) = True Then
			Call Kill(szFntFName)
		End If
		
		pKoumokuName = ""
		szFntName = ""
		szFntStyle = ""
		szFntSize = ""
		szFntAlign = ""
		
		i = 0
		With Me.dvFntHyo
			For i = 0 To .Rows.Count - 1
				pKoumokuName = .Rows(i).Cells("Element").Value.ToString
				szFntName = .Rows(i).Cells("FntName").Value.ToString
				szFntStyle = .Rows(i).Cells("FntStyle").Value.ToString
				szFntSize = .Rows(i).Cells("FntSize").Value.ToString
				szFntAlign = .Rows(i).Cells("FntAlign").Value.ToString
				Call WritePrivateProfileString(pKoumokuName, "FntName", szFntName, szFntFName)
				Call WritePrivateProfileString(pKoumokuName, "FntStyle", szFntStyle, szFntFName)
				Call WritePrivateProfileString(pKoumokuName, "FntSize", szFntSize, szFntFName)
				Call WritePrivateProfileString(pKoumokuName, "FntAlign", szFntAlign, szFntFName)
			Next 
		End With
		
		'明細
        szFntFName = GetFntMeiIniFname(igMitID)
        If System.IO.File.Exists(szFntFName) = True Then
			Call Kill(szFntFName)
		End If
		
		' Detail rows have no FntAlign key written, unlike the dvFntHyo rows above.
		With Me.dvFntMei
			For i = 0 To .Rows.Count - 1
				pKoumokuName = .Rows(i).Cells("Element").Value.ToString
				szFntName = .Rows(i).Cells("FntName").Value.ToString
				szFntStyle = .Rows(i).Cells("FntStyle").Value.ToString
				szFntSize = .Rows(i).Cells("FntSize").Value.ToString
				Call WritePrivateProfileString(pKoumokuName, "FntName", szFntName, szFntFName)
				Call WritePrivateProfileString(pKoumokuName, "FntStyle", szFntStyle, szFntFName)
				Call WritePrivateProfileString(pKoumokuName, "FntSize", szFntSize, szFntFName)
			Next 
		End With
	End Sub
#End Region
	
#Region "全般設定"
	
	
	''' <summary>
	''' Like the other change handlers here, this ignores events until bgmInitEnd is True, so values
	''' set into controls before then do not call 変更あり.
	''' </summary>
	Private Sub cmbMeisho_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMeisho.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
		
	End Sub
	
	Private Sub chkAutoNo_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutoNo.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub

	
	''' <summary>
	''' Renumbering acts on the detail form immediately and does not wait for Apply or OK.
	''' </summary>
	Private Sub btnRenum_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnRenum.Click
		Call 項目番号再設定()
    End Sub
	
	'項目番号再設定
	Private Sub 項目番号再設定()
		
		' Rows 0 to 5 of dvNo each hold one level's format text, so the grid needs at least six
		' rows. Any text not in the known list maps to 0; for example, a cell holding "(1)" gives
		' 6.
		igRowNoFmt0 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(0).Cells("Format").Value))
		igRowNoFmt1 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(1).Cells("Format").Value))
		igRowNoFmt2 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(2).Cells("Format").Value))
		igRowNoFmt3 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(3).Cells("Format").Value))
		igRowNoFmt4 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(4).Cells("Format").Value))
		igRowNoFmt5 = GetLayNoFormatIndexFromStr(CStr(Me.dvNo.Rows(5).Cells("Format").Value))
		
		' The detail form's routine of the same name runs only after all six igRowNoFmt globals
		' are set.
		Call frmgMitMeisai.項目番号再設定()
	End Sub
	
	Private Sub chkKojiYosiki_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkKojiYosiki.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub rbTaxIn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbTaxIn.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub rbTaxOut_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbTaxOut.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudTaxRate_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudTaxRate.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbTaxDecimal_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTaxDecimal.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub chkSetShiftAuto_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSetShiftAuto.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' Copies the three up-down values into globals, converting the text implicitly, and rebuilds
	''' depth and spacing on the detail form at once. This handler has no bgmInitEnd check, and it
	''' marks the detail form changed rather than this dialog.
	''' </summary>
	Private Sub btnResetSpace_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnResetSpace.Click
		igMinLayer = dudTopLayer.Text
		igShiftCount = dudShiftCount.Text
		igKikakuShiftCount = dudKikakuShiftCount.Text
		
		With frmgMitMeisai
			'明細欄、行深度、小計フラグを再設定
			Call .ResetLayDepthAbsolute()
			
			'数量欄のスペースを再設定
			Call .ResetSpaceStringAll()
			
			Call .変更あり(True)
		End With
	End Sub
	
    Private Sub dudTopLayer_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudTopLayer.SelectedItemChanged
        If Not bgmInitEnd Then Exit Sub
        Call 変更あり(True)
    End Sub

    Private Sub dudShiftCount_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudShiftCount.SelectedItemChanged
        If Not bgmInitEnd Then Exit Sub
        Call 変更あり(True)
    End Sub

    Private Sub dudKikakuShiftCount_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudKikakuShiftCount.SelectedItemChanged
        If Not bgmInitEnd Then Exit Sub
        Call 変更あり(True)
    End Sub
	
	Private Sub cmbTanka_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTanka.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbHasuDecimal_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbHasuDecimal.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
#End Region
	
#Region "印刷レイアウト"

	
	''' <summary>
	''' SetPrnSep receives the new checkbox state on every user toggle.
	''' </summary>
	Private Sub chkSep_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSep.CheckedChanged
        Dim bSep As Boolean

		If Not bgmInitEnd Then Exit Sub

        bSep = chkSep.Checked

        SetPrnSep(bSep)

        Call 変更あり(True)

    End Sub
	
	Private Sub chkFontSetInd_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkFontSetInd.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
		
	End Sub
	
	Private Sub chkSameYosiki_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSameYosiki.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub chkMinusKingaku_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkMinusKingaku.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbMinus_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMinus.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbTaxFmt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTaxFmt.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbGoukeiNoTaxFmt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbGoukeiNoTaxFmt.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbGoukeiTaxFmt_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbGoukeiTaxFmt.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
#Region "１ページ目"
	
	''' <summary>
	''' CheckedChanged also fires when the radio is cleared, so switching page one to a user layout
	''' passes through here too. SetImnNumMeisai then resets the row box from the current lists.
	''' </summary>
	Private Sub rbYosi1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbYosi1.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetLayoutEnabled(0)
		Call SetImnNumMeisai(0)
		Call 変更あり(True)
	End Sub

    ''' <summary>
    ''' Overwrites the row box with the standard count for the current list, size and lstHoko
    ''' selections, discarding any value typed in. Index 0 is page one, and any other value is page
    ''' two. Lists with no selection pass -1.
    ''' </summary>
    Private Sub SetImnNumMeisai(ByVal iIndex As Integer)
        If iIndex = 0 Then
            dudRow1.Text = GetStdNumRowOldData(lstHM1.SelectedIndex, lstSize1.SelectedIndex, lstHoko1.SelectedIndex).ToString
        Else
            dudRow2.Text = GetStdNumRowOldData(lstHM2.SelectedIndex, lstSize2.SelectedIndex, lstHoko2.SelectedIndex).ToString
        End If
    End Sub
	
	Private Sub chkKoji_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkKoji.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' Only the three lists that feed GetStdNumRowOldData reset the row count; lstColor1 leaves it
	''' alone.
	''' </summary>
	Private Sub lstHM1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHM1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(0)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstSize1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSize1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(0)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstHoko1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHoko1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(0)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstColor1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstColor1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudRow1_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudRow1.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub chkBiko1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBiko1.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbPageNo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPageNo1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbUserInd1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUserInd1.SelectedIndexChanged
		
	End Sub
	
	Private Sub cmbUser1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUser1.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' If user mode is picked while cmbUser1 is empty, a warning is shown and rbYosi1 is rechecked.
	''' Rechecking raises rbYosi1_CheckedChanged, which re-applies the enabling and the row count.
	''' </summary>
	Private Sub rbUser1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbUser1.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		If rbUser1.Checked = True And cmbUser1.Items.Count = 0 Then
			Call MsgBox("ユーザ定義の様式がありません", MsgBoxStyle.Exclamation, "ユーザ定義様式")
			rbYosi1.Checked = True
		Else
			Call SetLayoutEnabled(0)
			Call 変更あり(True)
		End If
		
	End Sub
	
	Private Sub dudTM1_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudTM1.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudLM1_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudLM1.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudBM1_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudBM1.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudRM1_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudRM1.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' Writes fixed margin texts that take effect on the next apply. Unlike the change handlers,
	''' this does not check bgmInitEnd before calling 変更あり.
	''' </summary>
	Private Sub btnMarginReset1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnMarginReset1.Click
		Me.dudTM1.Text = "10"
		Me.dudLM1.Text = "10"
		Me.dudRM1.Text = "2"
		Me.dudBM1.Text = "2"
		Call 変更あり(True)
	End Sub
	
#End Region
	
#Region "２ページ目"
	
	''' <summary>
	''' Page-two counterpart of rbYosi1_CheckedChanged, and it also fires when the radio is cleared.
	''' </summary>
	Private Sub rbYosi2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbYosi2.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetLayoutEnabled(1)
		Call SetImnNumMeisai(1)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstHM2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHM2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(1)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstSize2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSize2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(1)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstHoko2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstHoko2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call SetImnNumMeisai(1)
		Call 変更あり(True)
	End Sub
	
	Private Sub lstColor2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstColor2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudRow2_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudRow2.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub chkBiko2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBiko2.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbPageNo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPageNo2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub cmbUserInd2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUserInd2.SelectedIndexChanged
		
	End Sub
	
	Private Sub cmbUser2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbUser2.SelectedIndexChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' If cmbUser2 is empty, the choice is refused and rbYosi2 is rechecked, which raises
	''' rbYosi2_CheckedChanged.
	''' </summary>
	Private Sub rbUser2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbUser2.CheckedChanged
		If Not bgmInitEnd Then Exit Sub
		If rbUser2.Checked = True And cmbUser2.Items.Count = 0 Then
			Call MsgBox("ユーザ定義の様式がありません", MsgBoxStyle.Exclamation, "ユーザ定義様式")
			rbYosi2.Checked = True
		Else
			Call SetLayoutEnabled(1)
			Call 変更あり(True)
		End If
		
	End Sub
	
	Private Sub dudTM2_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudTM2.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudLM2_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudLM2.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudRM2_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudRM2.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	Private Sub dudBM2_SelectedItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles dudBM2.SelectedItemChanged
		If Not bgmInitEnd Then Exit Sub
		Call 変更あり(True)
	End Sub
	
	''' <summary>
	''' Same fixed values as the page-one reset, applied to the page-two boxes.
	''' </summary>
	Private Sub btnMarginReset2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnMarginReset2.Click
		Me.dudTM2.Text = "10"
		Me.dudLM2.Text = "10"
		Me.dudRM2.Text = "2"
		Me.dudBM2.Text = "2"
		Call 変更あり(True)
	End Sub
#End Region
	
#End Region
	
	''' <summary>
	''' Blocks entry to TabPage3 unless chkFontSetInd is checked, and to TabPage5 unless chkSep is
	''' checked, switching back to TabPage2 or TabPage4 and explaining why. Setting SelectedTab
	''' raises this event again, but the new tab matches neither test, so it stops there.
	''' </summary>
	Private Sub tabCtl_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tabCtl.SelectedIndexChanged
		If tabCtl.SelectedTab Is TabPage3 Then
			If chkFontSetInd.Checked = False Then
				tabCtl.SelectedTab = TabPage2
				Call MsgBox("「□見積書毎に専用のﾌｫﾝﾄ設定を有効にする」がチェックされていません。", MsgBoxStyle.Information, "フォント設定")
			End If
		ElseIf tabCtl.SelectedTab Is TabPage5 Then 
			If chkSep.Checked = False Then
				tabCtl.SelectedTab = TabPage4
                Call MsgBox("「印刷」タブで「□1ﾍﾟｰｼﾞ目と2ﾍﾟｰｼﾞ目以降で別の印刷ﾚｲｱｳﾄを使用」がチェックされていません。" & ControlChars.CrLf & _
                "2ﾍﾟｰｼﾞ目以降も「印刷レイアウト」タブで設定します。", MsgBoxStyle.Information, "印刷レイアウト")
			End If
		End If
	End Sub

#Region "項目番号"
	''' <summary>
	''' Items are added in the same order as the indexes used by GetLayNoFormatFromIndex and
	''' GetLayNoFormatIndexFromStr. That keeps a combo index, a format text and an igRowNoFmt value
	''' interchangeable, so reordering here means changing both functions.
	''' </summary>
	Private Sub SetCmbLayNo()
		With cmbLayNo
			.Items.Clear()
			.Items.Add("")
			.Items.Add("１．")
			.Items.Add("1.")
			.Items.Add("Ａ．")
			.Items.Add("A.")
			.Items.Add("（１）")
			.Items.Add("(1)")
			.Items.Add("（Ａ）")
			.Items.Add("(A)")
		End With
	End Sub
	
	''' <summary>
	''' Inverse of GetLayNoFormatIndexFromStr. Indexes outside 0 to 8, such as -1 or 9, give the
	''' same text as index 0.
	''' </summary>
	Private Function GetLayNoFormatFromIndex(ByVal iIndex As Integer) As String
		Dim szFmt As String
		Select Case iIndex
			Case 0
				szFmt = ""
			Case 1
				szFmt = "１．"
			Case 2
				szFmt = "1."
			Case 3
				szFmt = "Ａ．"
			Case 4
				szFmt = "A."
			Case 5
				szFmt = "（１）"
			Case 6
				szFmt = "(1)"
			Case 7
				szFmt = "（Ａ）"
			Case 8
				szFmt = "(A)"
			Case Else
				szFmt = ""
		End Select
		Return szFmt
	End Function
	
	''' <summary>
	''' Full-width and half-width forms are separate cases, so "（１）" gives 5 while "(1)" gives 6.
	''' Any text not listed gives 0.
	''' </summary>
	Private Function GetLayNoFormatIndexFromStr(ByVal szStr As String) As Integer
		Dim iIndex As Integer
		Select Case szStr
			Case ""
				iIndex = 0
			Case "１．"
				iIndex = 1
			Case "1."
				iIndex = 2
			Case "Ａ．"
				iIndex = 3
			Case "A."
				iIndex = 4
			Case "（１）"
				iIndex = 5
			Case "(1)"
				iIndex = 6
			Case "（Ａ）"
				iIndex = 7
			Case "(A)"
				iIndex = 8
			Case Else
				iIndex = 0
		End Select
		Return iIndex
	End Function
#End Region
End Class
