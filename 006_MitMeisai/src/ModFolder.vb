' Builds folder paths from the executable's location and the Windows application data folders;
' nothing here creates folders. AppendBackslash is the shared step that makes each base end in one
' backslash before a name is added. GetTmpFolder's result ends in a backslash, while the other
' builders return paths without one, which matters when callers append file names.
Option Explicit On

Imports System.Reflection

Module ModFolder

    ''' <summary>
    ''' Appends the layer subfolder to szgMitumoriFolder; the result has no trailing backslash.
    ''' </summary>
    Public Function GetMitumoriLayerFolder() As String
        Dim szName As String

        szName = szgMitumoriFolder
        AppendBackslash(szName)
        szName = szName & "階層構造"
        GetMitumoriLayerFolder = szName
    End Function

    ''' <summary>
    ''' Edits the caller's string in place. An empty string becomes a lone backslash because Right$
    ''' of an empty string is empty.
    ''' </summary>
    Public Sub AppendBackslash(ByRef szName As String)
        If StrComp(Right$(szName, 1), "\") <> 0 Then
            szName = szName & "\"
        End If
    End Sub

    ''' <summary>
    ''' Cuts off the executable's file name, e.g. C:\App\x.exe gives C:\App. A path with no
    ''' backslash is returned whole.
    ''' </summary>
    Public Function GetAppPath() As String
        Dim Assem As Assembly, strPath As String
        Dim lPos As Integer

        Assem = Assembly.GetExecutingAssembly
        strPath = Assem.Location
        lPos = InStrRev(strPath, "\")
        If lPos > 0 Then
            GetAppPath = Left$(strPath, lPos - 1)
        Else
            GetAppPath = strPath
        End If
    End Function

    Public Function GetTmpFolder() As String
        Dim szName As String

        szName = ""
        szName = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        AppendBackslash(szName)
        szName = szName & "AlmeVel"
        AppendBackslash(szName)
        ' bgSuper picks a different subfolder, so the two variants keep separate temp folders.
        If bgSuper Then
            szName = szName & "MitumoriSuper"
        Else
            szName = szName & "Mitumori"
        End If
        AppendBackslash(szName)
        szName = szName & "temp"
        AppendBackslash(szName)
        GetTmpFolder = szName

    End Function

    Public Function GetTmpMitMeisaiFolder() As String
        Dim szName As String

        szName = GetTmpFolder()
        szName = szName & "MitMeisai"
        GetTmpMitMeisaiFolder = szName
    End Function

    ''' <summary>
    ''' bgAllUser switches from the per-user roaming folder to the all-users folder; the result has
    ''' no trailing backslash.
    ''' </summary>
    Public Function GetAppDataCorpFolder() As String
        Dim szFolder As String

        If Not bgAllUser Then
            szFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)     'last yen isnot exists
        Else
            szFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End If
        AppendBackslash(szFolder)
        szFolder = szFolder & "AlmeVel"

        GetAppDataCorpFolder = szFolder

    End Function
    Public Function GetLocalApplicationFolder() As String
        Dim szFolder As String
        szFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)     'last yen isnot exists
        GetLocalApplicationFolder = szFolder
    End Function

    Public Function GetCommonApplicationFolder() As String
        Dim szFolder As String
        szFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)     'last yen isnot exists
        GetCommonApplicationFolder = szFolder
    End Function
End Module
