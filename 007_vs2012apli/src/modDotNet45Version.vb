' Reads the .NET Framework 4 Full version string from the registry and decides from its major and
' minor parts whether 4.6 or later is installed.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32

Module ModDotNet45Version
    ' 引 数：なし
    ' 戻り値：True: 4.6以降が導入されている
    ' 　　　　False: 4.6以降は導入されていない
    Public Function chekcInstallDotNet46() As Boolean
        Dim szVersion As String
        Dim dblVersion As Double

        'Version文字列の取り出し
        szVersion = getDotNet45Version()
        ' Both failure values from getDotNet45Version are caught here: "" when the key is missing
        ' and "00" when the Version value is absent.
        If szVersion.Length < 3 Then
            'Versionが取り出せない場合、なにもしない
            Return False
        End If
        'あらぬところへ鉄砲を撃つわけにはいかないで、Version文字列の2桁までを取り出す
        Dim splitVersion() As String

        splitVersion = szVersion.Split(".")
        ' Only major and minor are compared, e.g. "4.6.01055" becomes "4.6" and then 4.6.
        '文字列から、4.6以降か未満かを判断可能な数に変換する
        szVersion = splitVersion(0) & "." & splitVersion(1)
        dblVersion = 0.0#
        If IsNumeric(szVersion) = True Then
            dblVersion = CType(szVersion, Double)
        End If
        ' For "4.5.51209" the number is 4.5, so this returns False; "4.6.01055" gives 4.6 and
        ' returns True.
        If dblVersion >= 4.6 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' 引 数：なし
    ' 戻り値：文字列、.Net　Framework 4.5のVersionが取り出せる
    Public Function getDotNet45Version() As String
        Dim version As String
        Dim exceptionMessage As String

        Dim version45 As String = ""
        Dim exceptionMessage45 As String = ""
        '-Ver4.5、4,5の検出条件が判明している場合
        Try
            Dim subkey As String = _
                "SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full"
            Dim ndp As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subkey)
            Dim ver As String = DirectCast(ndp.GetValue("Version", "00"), String)
            ndp.Close()
            version = ver
        Catch ex As NullReferenceException
            version = ""
        End Try
        Return version
    End Function
End Module
