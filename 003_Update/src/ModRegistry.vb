Imports Microsoft.Win32

Module ModRegistry

    ''' <summary>
    ''' Returns True when the HKLM Settings key for the product in szgProductType exists; Main
    ''' stores the result in bgAllUser. The free codes of three products map to their paid product's
    ''' key.
    ''' </summary>
    Public Function ExistRegistryEntry() As Boolean

        Dim szRegSubKey As String = ""

        Select Case szgProductType
            Case "Fenvovex"
                szRegSubKey = "SOFTWARE\evbenex\Fenvovex\Settings"
            Case "FenvovexFree"
                szRegSubKey = "SOFTWARE\evbenex\FenvovexFree\Settings"
            Case "FenvovexS"
                szRegSubKey = "SOFTWARE\evbenex\FenvovexSuper\Settings"
            Case "FenvovexSP"
                szRegSubKey = "SOFTWARE\evbenex\FenvovexSuperP\Settings"
            Case "FenvovexPM"
                szRegSubKey = "SOFTWARE\evbenex\FenvovexPremium\Settings"
            Case "Nyusatu", "NyusatuFree"
                szRegSubKey = "SOFTWARE\evbenex\Nyusatu\Settings"
            Case "Kousin", "KousinFree"
                szRegSubKey = "SOFTWARE\evbenex\Kousin\Settings"
            Case "Mitumori", "MitumoriFree"
                szRegSubKey = "SOFTWARE\evbenex\Mitumori\Settings"
            Case "MitumoriS"
                szRegSubKey = "SOFTWARE\evbenex\MitumoriSuper\Settings"
            ' An unrecognised code, including an empty szgProductType, shows a message and counts
            ' as absent.
            Case Else
                MsgBox("ExistRegistryEntry() parameter error", MsgBoxStyle.Exclamation)
                Return False
        End Select

        Try
            ' OpenSubKey returns Nothing for a missing key, so Close raises
            ' NullReferenceException, which becomes False; an opened key is closed at once.
            Registry.LocalMachine.OpenSubKey(szRegSubKey).Close()
        Catch ex As NullReferenceException
            Return False
        End Try
        Return True
    End Function

End Module
