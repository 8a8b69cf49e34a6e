Module ModProfile
Public Function GetPrivateProfileBool( _
        ByVal szSection As String, _
        ByVal szKey As String, _
        ByVal bDef As Boolean, _
        ByVal szIniFname As String) As Boolean

        Dim sz As String = ""

        GetPrivateProfileString(szSection, szKey, sz, szIniFname)

        If sz = "True" Then
            GetPrivateProfileBool = True
        ElseIf sz = "False" Then
            GetPrivateProfileBool = False
        Else
            GetPrivateProfileBool = bDef
        End If

    End Function

    Private Function GetPrivateProfileInt( _
        ByVal szSection As String, _
        ByVal szKey As String, _
        ByVal iDef As Integer, _
        ByVal szIniFname As String) As Integer

        Dim sz As String = ""

        GetPrivateProfileString(szSection, szKey, sz, szIniFname)

        If IsNumeric(sz) Then
            GetPrivateProfileInt = CInt(sz)
        Else
            GetPrivateProfileInt = iDef
        End If

    End Function

    Public Sub GetPrivateProfileString(ByVal szSection As String, ByVal szKey As String, ByRef szRet As String, ByVal szIniFname As String)

        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(szIniFname)
        Dim sLine As String = sr.ReadLine
        Dim i As Long, sKey As String

        Do Until sLine Is Nothing
            i = InStr(sLine, szSection)
            If i > 0 Then
                sKey = "[" + szSection + "]"
                If StrComp(sLine, sKey) = 0 Then
                    sLine = sr.ReadLine
                    If sLine Is Nothing Then Exit Do
                    Do
                        i = InStr(sLine, szKey)
                        If i = 1 Then
                            i = InStr(sLine, "=")
                            If i > 0 Then
                                szRet = Right(sLine, Len(sLine) - i)
                                Exit Sub
                            End If
                            GoTo NextLine
                        End If
                        sLine = sr.ReadLine
                        If sLine Is Nothing Then Exit Do
                    Loop Until InStr(sLine, "[") > 0
                    Exit Do
                End If
            End If
NextLine:
            sLine = sr.ReadLine
        Loop

        sr.Close()

    End Sub

    Public Sub WritePrivateProfileString(ByVal szSection As String, _
                                                      ByVal szKey As String, _
                                                      ByVal szVal As String, _
                                                      ByVal szIniFname As String)


        Dim sw As New System.IO.StreamWriter(szIniFname)
        Try

            sw.WriteLine("[" + szSection + "]")
            sw.WriteLine(szKey + "=" + szVal)
        Finally

            sw.Close()
        End Try
    End Sub

End Module
