' Fills combo boxes with fixed Japanese choice lists for alignment, row category and discount
' rounding level. Each list is cleared before filling, so repeated calls do not duplicate items.
' The order of the Add calls fixes each choice's index, which is noted beside it, and DropDownList
' style limits the user to these items.
Option Explicit On

Module ModCmbBox

    ''' <summary>
    ''' Provides three alignment choices at indexes 0 to 2; the list height is capped at 200 pixels.
    ''' </summary>
    Public Sub SetCmbAlign(ByRef cmbAlign As ComboBox)
        With cmbAlign
            .Items.Clear()
            .Items.Add("左揃え")             '0
            .Items.Add("中央揃え")           '1
            .Items.Add("右揃え")             '2
            .DropDownStyle = ComboBoxStyle.DropDownList
            .DropDownHeight = 200
        End With
    End Sub

    ''' <summary>
    ''' Provides sixteen categories at indexes 0 to 15; inserting or reordering an item shifts every
    ''' later index.
    ''' </summary>
    Public Sub SetCmbCategory(ByRef cmbCat As ComboBox)
        With cmbCat
            .Items.Clear()
            .Items.Add("通常")                '0
            .Items.Add("親")                  '1
            .Items.Add("小計")                '2
            .Items.Add("合計")                '3
            .Items.Add("税抜合計金額")        '4
            .Items.Add("消費税")              '5
            .Items.Add("税込合計金額")        '6
            .Items.Add("欄外")                     '7
            .Items.Add("補助行")                   '8
            .Items.Add("代価親行")                 '9
            .Items.Add("別紙親行")                 '10
            .Items.Add("ｴﾚﾒﾝﾄ親行")               '11
            .Items.Add("QBE計行")                  '12
            .Items.Add("値引")                     '13
            .Items.Add("雑費")                     '14
            .Items.Add("労務費")                   '15

            .DropDownStyle = ComboBoxStyle.DropDownList
        End With
    End Sub

    ''' <summary>
    ''' Indexes 0 to 7 raise the threshold by powers of ten, from under ten yen to under a hundred
    ''' million yen; index 8 selects entering an amount instead.
    ''' </summary>
    Public Sub SetCmbNebiki(ByRef cmbNebiki As ComboBox)
        With cmbNebiki
            .Items.Clear()
            .Items.Add("十円未満")            '0
            .Items.Add("百円未満")            '1
            .Items.Add("千円未満")            '2
            .Items.Add("壱万円未満")          '3
            .Items.Add("十万円未満")          '4
            .Items.Add("百万円未満")          '5
            .Items.Add("壱千万円未満")        '6
            .Items.Add("壱億円未満")          '7
            .Items.Add("金額入力")            '8
            .DropDownStyle = ComboBoxStyle.DropDownList
        End With
    End Sub


End Module
