Imports System.Reflection

Module ModFolder

    ''' <summary>
    ''' Maps a product code to its folder name; the free codes of three products share their paid
    ''' product's folder, and an unlisted code returns an empty string.
    ''' </summary>
    Public Function GetFolderNameFromProductType(ByVal szProductType As String) As String

        Dim szRet As String = ""

        Select Case szProductType
            Case "Fenvovex"
                szRet = "Fenvovex"
            Case "FenvovexFree"
                szRet = "FenvovexFree"
            Case "FenvovexS"
                szRet = "FenvovexSuper"
            Case "FenvovexSP"
                szRet = "FenvovexSuperPluse"
            Case "FenvovexPM"
                szRet = "FenvovexPremium"
            Case "Nyusatu", "NyusatuFree"
                szRet = "Nyusatu"
            Case "Kousin", "KousinFree"
                szRet = "Kousin"
            Case "Mitumori", "MitumoriFree"
                szRet = "Mitumori"
            Case "MitumoriS"
                szRet = "MitumoriSuper"
        End Select

        Return szRet
    End Function

    ''' <summary>
    ''' Appends a backslash in place, through ByRef, only when the text does not already end in one,
    ''' so "C:\Data" becomes "C:\Data\" and a second call adds nothing; an empty string becomes "\".
    ''' </summary>
    Public Sub AppendBackslash(ByRef szName As String)

        If StrComp(Right(szName, 1), "\") <> 0 Then
            szName = szName & "\"
        End If

    End Sub

    ''' <summary>
    ''' Returns the running assembly's folder without a trailing backslash, e.g. "C:\App\Update.exe"
    ''' gives "C:\App"; a path with no backslash yields an empty string.
    ''' </summary>
    Public Function GetDocAppCorpPath() As String

        Dim szAppPath As String
        Dim szRet As String
        Dim i As Integer

        szAppPath = Assembly.GetExecutingAssembly().Location

        i = InStrRev(szAppPath, "\")

        If i > 0 Then
            szRet = Left(szAppPath, i - 1)
        Else
            szRet = ""
        End If

        Return szRet

    End Function

    Public Function GetAppPath() As String

        Dim szAppPath As String
        Dim szRet As String
        Dim i As Integer

        szAppPath = Assembly.GetExecutingAssembly().Location

        ' Cuts at the last platform separator, which on Windows is the backslash, giving the same
        ' result as GetDocAppCorpPath there.
        i = InStrRev(szAppPath, IO.Path.DirectorySeparatorChar)

        If i > 0 Then
            szRet = Left(szAppPath, i - 1)
        Else
            szRet = ""
        End If

        Return szRet

    End Function

    ''' <summary>
    ''' Always the per-user roaming AppData folder plus a fixed subfolder, whatever bgAllUser says;
    ''' Patch.ini and UpdateCheck.ini are looked up here.
    ''' </summary>
    Public Function GetPrivateAppDataCorpFolder() As String

        Dim szRet As String

        szRet = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szRet)
        szRet = szRet & "AlmeVel"

        Return szRet
    End Function

    Public Function GetAppDataCorpFolder() As String

        Dim szRet As String

        ' bgAllUser is set by Main from ExistRegistryEntry, so this gives the all-users folder
        ' correctly only after that check has run.
        If bgAllUser Then
            szRet = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Else
            szRet = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End If
        AppendBackslash(szRet)
        szRet = szRet & "AlmeVel"

        Return szRet
    End Function


End Module
