''' <summary>
''' Delegates the export entry point to ModEngMeiboH27 and defines a sheet-name constant.
''' </summary>
Module ModEngMeibo

    Private Const szgSheetNameOrg As String = "技術職員名簿"

    Public Sub FenvovexEngMeiboExOutMain()
        Call ModEngMeiboH27.FenvovexEngMeiboExOutMainH27()
    End Sub

End Module
