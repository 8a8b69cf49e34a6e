' Shared globals: the output path both exporters write to, plus flags and igMitID.
Option Strict Off
Option Explicit On

Module ModVariable
    '全てのユーザー共通変数を定義します
    Public szgCsvFname As String = ""
    Public bgSuper As Boolean = False '管理員フラグ
    Public bgAllUser As Boolean = True
    '更新した見積明細を上書き出力する場合はセット
    Public igMitID As Integer = 0


End Module
