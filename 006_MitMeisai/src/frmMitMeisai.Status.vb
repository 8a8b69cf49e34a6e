' Tracks the form's unsaved-change flag, renumbers items and then flags a change, and passes
' bgKoji to frmgMitHyo's caption only once that form exists.
Imports MitMeisai.ModMain
Imports MitMeisai.ModMitumori
Imports MitMeisai.ModKaisou

Partial Public Class frmMitMeisai
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

    Public Sub SetMitHyoCaptionKoji()
        If frmgMitHyo.Created = True Then
            frmgMitHyo.SetCaptionKoji(bgKoji)
        End If
    End Sub

    Sub 変更あり(ByVal bChgFlag As Boolean)
        bgmChgFlag = bChgFlag
        ' Only a reset reaches dv1.bChgFlag; passing True leaves it unchanged.
        If bChgFlag = False Then
            dv1.bChgFlag = False
        End If
    End Sub

    Sub 項目番号再設定()
        ' Row item numbers are updated before SetItemNo runs.
        UpdateAllRowItemNo()
        SetItemNo()
        変更あり(True)
    End Sub

End Class
