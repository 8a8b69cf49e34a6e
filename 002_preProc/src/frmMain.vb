''' <summary>
''' Runs hidden: on load it sets bgAllUser to True when ExistRegistryEntry or
''' ExistRegistryEntryWow6432Node returns True, calls SaveAllUserFile, then closes itself.
''' </summary>
Public Class frmMain
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Hide()

        '会員登録完管理テーブルの会員情報(keiinkanri)テーブルの「keiinkb」フィールドの値
        '→Windows全ユーザー用のデータの場合は「1」が設定されている。
        If ExistRegistryEntry() = True Then
            bgAllUser = True
        ElseIf ExistRegistryEntryWow6432Node() = True Then
            bgAllUser = True
        Else
            bgAllUser = False
        End If

        Call SaveAllUserFile()

        Me.Close()
    End Sub

End Class
