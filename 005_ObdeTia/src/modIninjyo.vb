' Fills Sheet1 of a workbook with office, address, phone, fax, name, number, date and delegator
' fields read from FenvovexExOut2007.ini in the temporary folder. IninjyoExOutMain copies the
' source workbook to the destination path, opens the copy in Excel and calls IninjyoExOut.
' IninjyoExOut can also work on any workbook the caller has already opened. When bVisible is True,
' it shows Excel even if the ini file is missing or writing fails, so the user always gets the
' workbook.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports Ionic.Zip

Module ModIninjyo

    ''' <summary>
    ''' This is the name of the sheet that receives the values. A workbook without it sends
    ''' IninjyoExOut into its error branch.
    ''' </summary>
    Private szgSheetNameOrg As String = "Sheet1"


    Public Sub IninjyoExOutMain()
        Dim objExcel As Object

        If System.IO.File.Exists(ModMain.szgSrcFullPath) = False Then
            MsgBox("元になるエクセルファイルがありませんでした", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' Cancel leaves the existing output file untouched and ends the run.
        If System.IO.File.Exists(ModMain.szgDstFullPath) = True Then
            If MsgBox("すでにファイルがあります。上書きしていいですか？", MsgBoxStyle.OkCancel, "エクセル出力") = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            System.IO.File.Delete(ModMain.szgDstFullPath)
        End If

        ' The values are written into a copy, so the source workbook is never modified.
        System.IO.File.Copy(ModMain.szgSrcFullPath, ModMain.szgDstFullPath)

        Try
            objExcel = CreateObject("Excel.Application")

            objExcel.workbooks.open(ModMain.szgDstFullPath)

            IninjyoExOut(objExcel, True)
        Catch ex As System.Exception
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
        End Try

    End Sub

    Public Sub IninjyoExOut(ByRef objExcel As Object, ByVal bVisible As Boolean)
        Dim objCurSheet As Object = Nothing
        Dim szJimusho As String = ""
        Dim szAdr As String = ""
        Dim szTel As String = ""
        Dim szFax As String = ""
        Dim szName As String = ""
        Dim szNo As String = ""
        Dim szDate As String = ""
        Dim szIninAdr As String = ""
        Dim szIninName As String = ""
        Dim szIninDaiName As String = ""
        Dim szIniFnameSjis As String

        szIniFnameSjis = ModFolder.GetTmpFolder()
        ModFolder.AppendBackslash(szIniFnameSjis)
        szIniFnameSjis = szIniFnameSjis & "FenvovexExOut2007.ini"
        ' Without the ini file nothing is written, but Excel is still shown when bVisible is True,
        ' so the unchanged copy is displayed.
        If System.IO.File.Exists(szIniFnameSjis) = False Then
            If bVisible = True Then
                objExcel.visible = True
            End If
            Exit Sub
        End If

        '■代理人関連取出し
        ModIniFile.GetPrivateProfileString("Env", "Jimusho", szJimusho, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "Adr", szAdr, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "Tel", szTel, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "Fax", szFax, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "Name", szName, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "No", szNo, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "Date", szDate, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "IninAdr", szIninAdr, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "IninName", szIninName, szIniFnameSjis)
        ModIniFile.GetPrivateProfileString("Env", "IninDaiName", szIninDaiName, szIniFnameSjis)

        Try
            objCurSheet = objExcel.sheets(szgSheetNameOrg)

            With objCurSheet

                Dim ci As New System.Globalization.CultureInfo("ja-JP", True)
                ci.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar()
                Dim nowDate As Date = Now

                .Cells(6, "B") = szJimusho
                .Cells(8, "B") = szAdr
                .Cells(10, "B") = szTel
                .Cells(12, "B") = szFax
                .Cells(14, "C") = szName
                .Cells(16, "F") = szNo

                ' The date is written only when ModExcel.isYukoDate accepts it. Otherwise A35
                ' keeps the content from the template.
                If ModExcel.isYukoDate(szDate) = True Then
                    .Cells(35, "A") = szDate
                End If

                .Cells(39, "B") = szIninAdr
                .Cells(41, "B") = szIninName
                .Cells(43, "B") = szIninDaiName

            End With

            If bVisible = True Then
                objCurSheet.activate()
                objExcel.visible = True
            End If

        Catch ex As System.Exception
            ' After the error message Excel is still shown when bVisible is True, so the partly
            ' filled workbook stays reachable.
            MsgBox("エクセルがインストールされていないか、エラーが発生しました。")
            If bVisible = True Then
                objExcel.visible = True
            End If
        End Try

    End Sub

End Module
