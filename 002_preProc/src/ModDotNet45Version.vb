' Reports whether .NET Framework 4.6 or later is installed: getDotNet45Version reads the registry
' Version string, and chekcInstallDotNet46 compares its major.minor part as a number.
Imports Microsoft.Win32
Module ModDotNet45Version
    Public Function chekcInstallDotNet46() As Boolean

        Dim strVersion As String = getDotNet45Version()

        ' A missing key makes getDotNet45Version return an empty string, and a missing value gives
        ' "00"; both are under three characters, so both mean not installed.
        If strVersion.Length < 3 Then
            Return False
        Else
            Dim dotStr As String() = strVersion.Split(CChar("."))

            ' For "4.8.04084" this keeps "4.8", which passes the 4.6 test.
            strVersion = dotStr(0) & "." & dotStr(1)

            Dim dVersion As Double = 0.0

            If IsNumeric(strVersion) = True Then
                dVersion = CDbl(strVersion)
            End If

            If (dVersion >= 4.6) Then
                Return True

            Else
                Return False
            End If
        End If

    End Function

    Public Function getDotNet45Version() As String
        Try
            Dim strSubkey As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
            Dim strTmp As String
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(strSubkey)
            strTmp = CStr(key.GetValue("Version", "00"))
            key.Close()
            Return strTmp
        Catch nullEx As NullReferenceException

            Return ""
        End Try
    End Function

End Module
