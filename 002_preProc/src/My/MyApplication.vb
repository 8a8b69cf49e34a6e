' At startup, scans the command-line arguments for a known edition name and stores it in
' szgProductType, which GetTmpFolder uses to pick the edition's temp subfolder.
Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            '自分自身(Process)のコマンドライン
            For Each s As String In My.Application.CommandLineArgs
                ' Arguments that match no case are ignored. If several edition names appear, the
                ' last one wins, and with none szgProductType keeps whatever value it already had.
                Select Case s
                    Case "Fenvovex"
                        szgProductType = s
                    Case "FenvovexFree"
                        szgProductType = s
                    Case "FenvovexS"
                        szgProductType = s
                    Case "FenvovexSP"
                        szgProductType = s
                    Case "FenvovexPM"
                        szgProductType = s
                    Case "Nyusatu"
                        szgProductType = s
                    Case "Kousin"
                        szgProductType = s
                    Case "Mitumori"
                        szgProductType = s
                    Case "MitumoriS"
                        szgProductType = s
                End Select
            Next

        End Sub

    End Class
End Namespace
