' Checks whether the settings key for the current product type exists under HKEY_LOCAL_MACHINE,
' mapping each known value of szgProductType to its own subkey path.
Option Explicit On
Imports Microsoft.Win32

Module ModRegistry

    Public Function ExistRegistryEntry() As Boolean
        Dim szRegistry As String = ""

        Select Case ModVariable.szgProductType
            Case "Fenvovex"
                szRegistry = "SOFTWARE\evbenex\Fenvovex\Settings"
            Case "FenvovexS"
                szRegistry = "SOFTWARE\evbenex\FenvovexSuper\Settings"
            Case "FenvovexSP"
                szRegistry = "SOFTWARE\evbenex\FenvovexSuperP\Settings"
            Case "FenvovexPM"
                szRegistry = "SOFTWARE\evbenex\FenvovexPremium\Settings"
            Case "Nyusatu"
                szRegistry = "SOFTWARE\evbenex\Nyusatu\Settings"
            Case "Kousin"
                szRegistry = "SOFTWARE\evbenex\Kousin\Settings"
            Case "Mitumori"
                szRegistry = "SOFTWARE\evbenex\Motumori\Settings"
            Case "MitumoriS"
                szRegistry = "SOFTWARE\evbenex\MotumoriSuper\Settings"

            ' An unknown product type shows a message and returns False without touching the
            ' registry.
            Case Else
                MsgBox("ExistRegistryEntry() parameter error", MsgBoxStyle.Exclamation)
                Return False
        End Select

        Try
            ' OpenSubKey returns Nothing for a missing key, so Close throws
            ' NullReferenceException, which is turned into False. Other exceptions propagate to
            ' the caller.
            Registry.LocalMachine.OpenSubKey(szRegistry).Close()
            Return True
        Catch ex As NullReferenceException
            Return False
        End Try


    End Function
End Module
