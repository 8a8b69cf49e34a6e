' Sets the bgSuper flag once at application startup from the command-line arguments.
Namespace My
Partial Class MyApplication

    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        ' Each argument overwrites bgSuper, so only the last one decides; with no arguments the
        ' flag is left unchanged.
        For Each Val As String In CommandLineArgs
            If Val = "Super" Then '高速処理モード
                bgSuper = True
            Else
                bgSuper = False
            End If
        Next
    End Sub
End Class

End Namespace
