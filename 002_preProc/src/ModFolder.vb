Module ModFolder

    'ッスラッシュがないときは追加する
    Public Sub AppendBackslash(ByRef szName As String)
        ' Appends only when the last character is not "\"; an empty name becomes "\".
        If StrComp(Microsoft.VisualBasic.Right(szName, 1), "\") <> 0 Then
            '「\」がなかったら追加
            szName = szName & "\"
        End If
    End Sub

    'テンポラリーフォルダの作成
    '        2014/10/08 話にならないので、フォルダー名を変えてデータが混在しないようにした。
    Public Function GetTmpFolder() As String
        Dim szTempFolder As String = ""

        '変更後 v01.00 '2011/04/07 
        szTempFolder = Environment.GetFolderPath _
                  (Environment.SpecialFolder.ApplicationData)

        AppendBackslash(szTempFolder)
        szTempFolder = szTempFolder & "AlmeVel"
        AppendBackslash(szTempFolder)

        ' Some editions get longer folder names, e.g. "FenvovexS" becomes "FenvovexSuper". An unknown
        ' or empty edition adds nothing, so the result is ...\AlmeVel\temp\.
        Select Case szgProductType
            Case "Fenvovex"
                szTempFolder = szTempFolder & "Fenvovex"
            Case "FenvovexFree"
                szTempFolder = szTempFolder & "FenvovexFree"
            Case "FenvovexS"
                szTempFolder = szTempFolder & "FenvovexSuper"
            Case "FenvovexSP"
                szTempFolder = szTempFolder & "FenvovexSuperPluse"
            Case "FenvovexPM"
                szTempFolder = szTempFolder & "FenvovexPremium"
            Case "Nyusatu"
                szTempFolder = szTempFolder & "Nyusatu"
            Case "Kousin"
                szTempFolder = szTempFolder & "Kousin"
            Case "Mitumori"
                szTempFolder = szTempFolder & "Mitumori"
            Case "MitumoriS"
                szTempFolder = szTempFolder & "MitumoriSuper"
        End Select

        AppendBackslash(szTempFolder)
        szTempFolder = szTempFolder & "temp"
        AppendBackslash(szTempFolder)

        ' For "FenvovexPM" this is %APPDATA%\AlmeVel\FenvovexPremium\temp\, always ending in a
        ' backslash.
        Return szTempFolder
    End Function

End Module
