''' <summary>
''' Reads and writes key=value lines in INI-style text files. The string reader assigns its ByRef
''' result only when the key is found, so the caller's starting value serves as the default; the
''' Bool and Int readers start from an empty string and fall back to their default parameter. The
''' writer loads the whole file as Shift_JIS, edits or inserts one line and rewrites it.
''' </summary>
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
            ' CInt rounds fractional text such as "3.6" to 4, and a number beyond Integer range
            ' throws.
            GetPrivateProfileInt = CInt(sz)
        Else
            GetPrivateProfileInt = iDef
        End If

    End Function

    Public Sub GetPrivateProfileString(ByVal szSection As String, ByVal szKey As String, ByRef szRet As String, ByVal szIniFname As String)

        ' OpenText throws when the file is missing, so callers must handle that; the Finally
        ' closes the reader on every exit, including the early Exit Sub.
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(szIniFname)
        Try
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
                        ' The key must begin the line and equal the trimmed text before the first
                        ' "=", so "UserNoX=1" does not match "UserNo".
                        If i = 1 AndAlso Trim(Split(sLine, "=")(0)) = szKey Then
                            i = InStr(sLine, "=")
                            If i > 0 Then
                                ' The value is everything after the first "=", untrimmed, e.g.
                                ' "UserNo = 12" yields " 12".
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

        Finally
            sr.Close()
        End Try

    End Sub

    Public Sub WritePrivateProfileString(ByVal szSection As String, _
                                                      ByVal szKey As String, _
                                                      ByVal szVal As String, _
                                                      ByVal szIniFname As String)


        Dim lines As New System.Collections.Generic.List(Of String)
        If System.IO.File.Exists(szIniFname) Then lines.AddRange(System.IO.File.ReadAllLines(szIniFname, System.Text.Encoding.GetEncoding("Shift_JIS")))
        Dim iLine As Integer = lines.IndexOf("[" + szSection + "]")
        If iLine < 0 Then
            lines.Add("[" + szSection + "]")
            iLine = lines.Count - 1
        End If
        iLine += 1
        Do While iLine < lines.Count AndAlso InStr(lines(iLine), "[") = 0
            If InStr(lines(iLine), szKey) = 1 AndAlso Trim(Split(lines(iLine), "=")(0)) = szKey Then Exit Do
            iLine += 1
        Loop
        ' A matched key line is overwritten; otherwise the pair is inserted where the scan
        ' stopped, before the next header, e.g. writing B=2 into "[Env]","A=1","[X]" gives
        ' "[Env]","A=1","B=2","[X]".
        If iLine < lines.Count AndAlso InStr(lines(iLine), "[") = 0 Then
            lines(iLine) = szKey + "=" + szVal
        Else
            lines.Insert(iLine, szKey + "=" + szVal)
        End If

        Dim sw As New System.IO.StreamWriter(szIniFname, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Try

            For Each sOut As String In lines
                sw.WriteLine(sOut)
            Next
        Finally

            sw.Close()
        End Try
    End Sub

End Module
