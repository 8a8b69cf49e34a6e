' Turns a date value into a quoted SQL literal in yyyy/MM/dd HH:mm:ss form. It returns the bare
' word NULL instead when the value is DBNull, empty or not a date.
Option Explicit On

Module ModDate

    Public Function GetDateNull(ByVal vDate As Object) As String
        If TypeOf vDate Is System.DBNull Then
            GetDateNull = "NULL"
        ElseIf Len(vDate) = 0 Then
            GetDateNull = "NULL"
        ElseIf IsDate(vDate) = False Then
            GetDateNull = "NULL"
        Else
            GetDateNull = "'" & Format(CDate(vDate), "yyyy/MM/dd HH:mm:ss") & "'"
        End If
    End Function

    ''' <summary>
    ''' Applies the same checks and output pattern as GetDateNull, but passes vDate to Format
    ''' without converting it through CDate first.
    ''' </summary>
    Public Function GetDateTimeNull(ByVal vDate As Object) As String
        If TypeOf vDate Is System.DBNull Then
            GetDateTimeNull = "NULL"
        ElseIf Len(vDate) = 0 Then
            GetDateTimeNull = "NULL"
        ElseIf IsDate(vDate) = False Then
            GetDateTimeNull = "NULL"
        Else
            GetDateTimeNull = "'" & Format(vDate, "yyyy/MM/dd HH:mm:ss") & "'"
        End If
    End Function

End Module
