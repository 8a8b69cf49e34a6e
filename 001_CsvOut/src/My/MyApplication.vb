' Sets bgSuper from the command line in the Startup event, before the main form loads. This makes
' GetTmpFolder use the MitumoriSuper folder.
Namespace My

    Partial Friend Class MyApplication

        '-------------------------------------------------------------------------------
        '　処理概要：アプリケーション起動
        '　機能説明：コマンドライン引数が Super の場合、Super 用のフォルダを使用する
        '-------------------------------------------------------------------------------
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Every argument overwrites the flag, so only the last argument counts: "Super X"
            ' leaves bgSuper False.
            For Each szArg As String In My.Application.CommandLineArgs
                If szArg = "Super" Then
                    CsvOut.ModVariable.bgSuper = True
                Else
                    CsvOut.ModVariable.bgSuper = False
                End If
            Next
        End Sub

    End Class

End Namespace
