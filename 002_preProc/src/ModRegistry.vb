' Reads values from HKEY_LOCAL_MACHINE. getSID scans the profile list for the first subkey
' containing "S-1-5-21-" and trims it. The two existence checks map szgProductType to a Settings
' key, one under the native path and one under Wow6432Node, and test whether that key opens. A
' missing key is detected by catching the NullReferenceException that follows when OpenSubKey
' returns Nothing. szgProductType must be set before either check is called.
Imports Microsoft.Win32
Module ModRegistry
    '==========================================================================
    ' userSIDを取得する
    '==========================================================================
    Public Function getSID() As String
        Dim userSid As String
        Dim userSid1 As String = ""

        Try
            'ユーザ情報を記録しているレジストリキーのパス
            Dim ProfileKey As String =
                          "SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList"

            'プロファイル一覧を開く
            Dim pk As Microsoft.Win32.RegistryKey =
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ProfileKey)

            'プロファイル一覧を取得
            Dim ProfileList() As String =
                pk.GetSubKeyNames()
            ' Closing here is harmless because the loop only reads the name array already
            ' returned.
            pk.Close()

            ' The first matching name in the order GetSubKeyNames returns wins; later matches are
            ' ignored.
            For Each userKey As String In ProfileList
                If InStr(userKey, "S-1-5-21-") > 0 Then
                    ' Drops the last five characters; for example, a 19-character name
                    ' "S-1-5-21-1-2-3-1001" becomes the 14-character "S-1-5-21-1-2-3". Because the
                    ' match holds at least nine characters, the length never goes negative.
                    userSid1 = Left(userKey, userKey.Length - 5)
                    Exit For
                End If
            Next

            userSid = userSid1

        Catch nullex As NullReferenceException
            userSid = userSid1
        End Try

        Return userSid
    End Function


    '==========================================================================
    ' レジストリの存在チェック
    '==========================================================================
    Public Function ExistRegistryEntry() As Boolean
        Dim szRegEntry As String = ""

        ' Product codes differ from key names, e.g. FenvovexS maps to FenvovexSuper. Keep this list in
        ' step with the Wow6432Node version.
        Select Case szgProductType
            Case "Fenvovex"
                szRegEntry = "SOFTWARE\evbenex\Fenvovex\Settings"

            Case "FenvovexFree"
                szRegEntry = "SOFTWARE\evbenex\FenvovexFree\Settings"

            Case "FenvovexS"
                szRegEntry = "SOFTWARE\evbenex\FenvovexSuper\Settings"
            Case "FenvovexSP"
                szRegEntry = "SOFTWARE\evbenex\FenvovexSuperP\Settings"

            Case "FenvovexPM"
                szRegEntry = "SOFTWARE\evbenex\FenvovexPremium\Settings"

            Case "Nyusatu"
                szRegEntry = "SOFTWARE\evbenex\Nyusatu\Settings"

            Case "Kousin"
                szRegEntry = "SOFTWARE\evbenex\Kousin\Settings"

            Case "Mitumori"
                szRegEntry = "SOFTWARE\evbenex\Mitumori\Settings"

            Case "MitumoriS"
                szRegEntry = "SOFTWARE\evbenex\MitumoriSuper\Settings"

            ' An unrecognised product type shows a message and returns False, which callers cannot
            ' tell apart from a missing key.
            Case Else
                MsgBox("ExistRegistryEntry() Error", vbExclamation)
                Return False
        End Select

        Try
            ' OpenSubKey returns Nothing for a missing key, so Close throws and the catch reports
            ' False. Only NullReferenceException is caught, so other registry errors reach the
            ' caller.
            Registry.LocalMachine.OpenSubKey(szRegEntry).Close()
            ExistRegistryEntry = True
        Catch nullex As NullReferenceException
            ExistRegistryEntry = False
        End Try

    End Function

    Public Function ExistRegistryEntryWow6432Node() As Boolean
        ' Each case appends only the product folder and "\Settings" to this 32-bit-view prefix.
        Dim szRegEntry As String = "SOFTWARE\Wow6432Node\evbenex\"

        Select Case szgProductType
            Case "Fenvovex"
                szRegEntry += "Fenvovex\Settings"

            Case "FenvovexFree"
                szRegEntry += "FenvovexFree\Settings"

            Case "FenvovexS"
                szRegEntry += "FenvovexSuper\Settings"
            Case "FenvovexSP"
                szRegEntry += "FenvovexSuperP\Settings"

            Case "FenvovexPM"
                szRegEntry += "FenvovexPremium\Settings"

            Case "Nyusatu"
                szRegEntry += "Nyusatu\Settings"

            Case "Kousin"
                szRegEntry += "Kousin\Settings"

            Case "Mitumori"
                szRegEntry += "Mitumori\Settings"

            Case "MitumoriS"
                szRegEntry += "MitumoriSuper\Settings"

            Case Else
                MsgBox("ExistRegistryEntryWow6432Node() Error", vbExclamation)
                Return False
        End Select

        Try
            ' Existence is detected the same way as in ExistRegistryEntry: a Nothing key makes
            ' Close throw, which yields False.
            Registry.LocalMachine.OpenSubKey(szRegEntry).Close()
            ExistRegistryEntryWow6432Node = True
        Catch nullex As NullReferenceException
            ExistRegistryEntryWow6432Node = False
        End Try

    End Function

End Module
