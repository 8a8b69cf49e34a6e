' Joins the product, the version range and the user number into one comma-separated string,
' without escaping commas inside the fields.
Option Explicit On

Module ModString

    Public Function GetSendString(szProductName As String, szMajorVersion As String, szVersionFrom As String, szVersionTo As String, szUserNo As String)
        GetSendString = szProductName & "," & szMajorVersion & "," & szVersionFrom & "," & szVersionTo & "," & szUserNo

    End Function

End Module
