Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' Tests of the CSV export, each run against rows written straight into the SQLite file that the
''' SqlClient layer opens for the database kc_Mitumori. A test makes a fresh temp folder through
''' IniFileTests and fills the store with Exec. It then writes CsvOut.ini and runs the exporter,
''' either in this process through Export or as a separate mono process, and compares the CSV's
''' lines.
''' </summary>
Public Class ExportTests

    ' Puts rows into the user's estimate store (made from the shipped schema when it is new), as the
    ' suite's other programs would have.
    Private Shared Sub Exec(szSql As String, ParamArray values() As Object)
        ' The same file the SqlClient layer opens for "database=kc_Mitumori": the store folder
        ' SqlClient under application data, which Mono places under XDG_CONFIG_HOME.
        Dim szDb As String = Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "SqlClient", "kc_Mitumori.db")
        ' Checked before the connection opens, because opening creates an empty file, and the
        ' schema would then never be loaded.
        Dim bNew As Boolean = Not File.Exists(szDb)
        Directory.CreateDirectory(Path.GetDirectoryName(szDb))
        Using cn As New SqliteConnection("Data Source=" & szDb)
            cn.Open()
            Using cm As SqliteCommand = cn.CreateCommand()
                If bNew Then
                    ' Same schema file the SqlClient layer runs for a new store, so the tables
                    ' match what the exporter queries.
                    cm.CommandText = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "kc_Mitumori.sql"))
                    cm.ExecuteNonQuery()
                End If
                cm.CommandText = szSql
                ' Placeholders are named @p0, @p1, … in the order of the values passed.
                For i As Integer = 0 To values.Length - 1
                    cm.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Writes the caller's CsvOut.ini with these [Env] keys, runs main and returns the CSV's lines.
    Private Shared Function Export(szTemp As String, ParamArray keys() As String) As String()
        Dim szCsv As String = Path.Combine(szTemp, "out.csv")
        ' CsvFname sends the export to out.csv in the test's folder; the caller's keys follow in
        ' the same [Env] section.
        Dim lines As New List(Of String) From {"[Env]", "CsvFname=" & szCsv}
        lines.AddRange(keys)
        IniFileTests.WriteIni(Path.Combine(szTemp, "CsvOut.ini"), lines.ToArray())
        CsvOut.ModMain.main()
        ' An empty array when no file was written, so a run that writes nothing and a file with no
        ' lines look alike.
        Return If(File.Exists(szCsv), File.ReadAllLines(szCsv), New String() {})
    End Function

    <Fact>
    Public Sub MitExportsTheCoverThenNumberedRowsWhenCategoryIsMissing()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        ' Values follow the placeholders in order: the cover's date, a name with CRLF that the CSV
        ' must join, a flag and an area.
        Exec("INSERT INTO t_Mitumori (FileInfo, No, Date, Atena, bSeikyu, Menseki, RowNoAuto, RowNo1) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
             "info", "A-1", New Date(2024, 5, 6), "宛" & vbCrLf & "名", True, 12.5, -1, 3)
        ' Item No 20 of estimate 1 with a null category and null labour figures; the next item, No
        ' 10, must come first in the CSV.
        Exec("INSERT INTO t_MitMeisai (MitID, No, Meisho, Unit, MitNum, MitTanka, Align, Format, Category, RomuMitTanka, RomuAddGenBugake) " &
             "VALUES (1, @p0, @p1, @p2, @p3, @p4, 1, @p5, NULL, NULL, NULL)",
             20, "上" & vbCrLf & "下", "式", 2, 1000, "F")
        Exec("INSERT INTO t_MitMeisai (MitID, No, Meisho, Align, Format, Category, RomuMitTanka) VALUES (1, 10, @p0, 0, '', 2, 5)", "一")
        ' Belongs to estimate 2, so it must not be exported for MitID=1.
        Exec("INSERT INTO t_MitMeisai (MitID, No, Meisho, Align, Format) VALUES (2, 1, @p0, 0, '')", "other")

        Dim csv() As String = Export(szTemp, "MitID=1")

        Assert.Equal(49, csv.Length)
        Assert.Equal("""バージョン情報"",""2.0""", csv(0))
        Assert.Equal("""見積日"",""2024/05/06 0:00:00""", csv(2))
        ' A date that was never set is exported as an empty quoted value.
        Assert.Equal("""請求日"",""""", csv(3))
        Assert.Equal("""宛名"",""宛名""", csv(5))
        ' The flag stored as True comes out as "1", while RowNoAuto, stored as -1, comes out as
        ' "True" further down.
        Assert.Equal("""請求済"",""1""", csv(32))
        Assert.Equal("""面積"",""12.50""", csv(39))
        Assert.Equal("""行番号自動設定"",""True""", csv(40))
        Assert.Equal("""行番号設定0"",""3""", csv(41))
        ' Rows in No order, numbered from 0001; null labour figures "0", null category "1".
        Assert.Equal("""0001"",""一"","""","""","""","""","""","""","""",""0"","""",""2"",""5.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000""", csv(47))
        Assert.Equal("""0002"",""上<br>下"","""",""式"",""2.0000"",""1000.0000"","""","""","""",""1"",""F"",""1"",""0"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0.0000"",""0""", csv(48))
    End Sub

    ' A double quote in an item's text (an inch mark) is doubled, so the row keeps its columns.
    <Fact>
    Public Sub MitDoublesAQuoteInAnItemsText()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        Exec("INSERT INTO t_Mitumori (FileInfo) VALUES ('info')")
        ' The VB literal "1/2""" is the text 1/2" with a single inch mark; the expected CSV field
        ' holds it doubled.
        Exec("INSERT INTO t_MitMeisai (MitID, No, Meisho, Kikaku, Align, Format) VALUES (1, 1, @p0, @p1, 0, '')", "塩ビ管", "1/2""")

        Assert.StartsWith("""0001"",""塩ビ管"",""1/2"""""","""",", Export(szTemp, "MitID=1")(47))
    End Sub

    <Fact>
    Public Sub EmpExportsTheStaffInNoOrder()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        ' No 2 is inserted before No 1, so the order checked is by No and not by insertion; the
        ' CRLF in the name and the lone LF in Biko are both dropped.
        Exec("INSERT INTO t_MasEmploy (No, Name, Tel, Fax, Email, Biko) VALUES (2, @p0, @p1, NULL, NULL, @p2)", "山田" & vbCrLf & "太郎", "03-1", "a" & vbLf & "b")
        Exec("INSERT INTO t_MasEmploy (No, Name) VALUES (1, @p0)", "佐藤")

        Assert.Equal({"""1"",""佐藤"","""","""","""",""""", """2"",""山田太郎"",""03-1"","""","""",""ab"""},
                     Export(szTemp, "Category=EMP"))
    End Sub

    <Fact>
    Public Sub OrdExportsEveryOrderer()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        Exec("INSERT INTO t_MasOrder (No, szOrderNo, Kensaku, Name, Adr1, Tel2) VALUES (1, @p0, @p1, @p2, @p3, @p4)", "O-1", "k", "発注" & vbLf & "先", "住所", "03")

        Assert.Equal({"""1"",""O-1"",""k"","""",""発注先"","""","""","""","""","""","""","""","""","""","""","""","""",""住所"","""","""","""","""",""03"","""""},
                     Export(szTemp, "Category=ORD"))
    End Sub

    <Fact>
    Public Sub TankaExportsTheChosenCategoryOrSubCategory()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        ' Category 1 holds B2 (sub 1) and B1 (sub 2), and category 2 holds C, which no export
        ' below may include.
        Exec("INSERT INTO t_Meisai (ID1, BunruiSubID, Code, Name, Tanka1, Bukake1, Tekiyo) VALUES (1, 1, 'B2', 'b2', 100, 0.5, @p0)", "x" & vbCrLf & "y")
        Exec("INSERT INTO t_Meisai (ID1, BunruiSubID, Code, Name) VALUES (1, 2, 'B1', 'b1'), (2, 1, 'C', 'c')")
        Dim szB2 As String = """B2"",""b2"","""","""","""","""",""100.0000"","""","""",""0.5000"","""","""","""","""","""","""","""",""xy"""

        ' With bunrui2id=0, both category-1 items come out, each led by a running number. B1 comes
        ' before B2 even though its sub-category is the higher one.
        Assert.Equal({"""1"",""B1"",""b1"",""""" & String.Concat(Enumerable.Repeat(",""""", 15)), """2""," & szB2},
                     Export(szTemp, "Category=TANKA", "bunrui1id=1", "bunrui2id=0"))
        ' Removed so the second Export cannot return the first run's file if the exporter writes
        ' nothing.
        File.Delete(Path.Combine(szTemp, "out.csv"))
        Assert.Equal({"""1""," & szB2}, Export(szTemp, "Category=TANKA", "bunrui1id=1", "bunrui2id=1"))
    End Sub

    <Fact>
    Public Sub AnUnknownCategoryExportsNothing()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        Exec("INSERT INTO t_MasEmploy (No, Name) VALUES (1, 'a')")
        ' The category is matched with case, so "emp" gives no lines even though a staff row
        ' exists.
        Assert.Empty(Export(szTemp, "Category=emp"))
    End Sub

    ' Starts CsvOut.exe from its folder as README's start line does, for the current application data.
    Private Shared Function StartCsvOut(szArgs As String) As Process
        ' The path is quoted so that a base folder with spaces stays one argument.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CsvOut.exe") & """ " & szArgs)
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        ' MONO_IOMAP=all makes Mono resolve file names without regard to case and accept backslash
        ' separators.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(psi)
    End Function

    ' The start line: CsvOut.exe Super reads the MitumoriSuper folder's CsvOut.ini, exports and ends.
    <Fact>
    Public Sub TheExeWithSuperExportsFromTheSuperFolder()
        IniFileTests.NewTempFolder()
        Dim szTemp As String = Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "AlmeVel", "MitumoriSuper", "temp")
        Directory.CreateDirectory(szTemp)
        Dim szCsv As String = Path.Combine(szTemp, "emp.csv")
        IniFileTests.WriteIni(Path.Combine(szTemp, "CsvOut.ini"), "[Env]", "Category=EMP", "CsvFname=" & szCsv)
        Exec("INSERT INTO t_MasEmploy (No, Name) VALUES (1, 'a')")

        Using p As Process = StartCsvOut("Super")
            ' Reading standard error to its end before waiting keeps the child from blocking on a
            ' full pipe.
            p.StandardError.ReadToEnd()
            Assert.True(p.WaitForExit(60000), "CsvOut.exe did not end")
        End Using
        Assert.Equal({"""1"",""a"","""","""","""","""""}, File.ReadAllLines(szCsv))
    End Sub

    ' A database error (here a missing table) shows the code's message box, titled as the program,
    ' which the test closes as the user would; nothing is exported: the closed file holds only
    ' UTF-8's byte order mark.
    <Fact>
    Public Sub ADatabaseErrorShowsTheMessageAndExportsNothing()
        Dim szTemp As String = IniFileTests.NewTempFolder()
        Dim szCsv As String = Path.Combine(szTemp, "emp.csv")
        IniFileTests.WriteIni(Path.Combine(szTemp, "CsvOut.ini"), "[Env]", "Category=EMP", "CsvFname=" & szCsv)
        ' Without the table, the exporter's query fails inside the SqlClient layer.
        Exec("DROP TABLE t_MasEmploy")

        Using p As Process = StartCsvOut("")
            Dim bClosed As Boolean = False
            For i As Integer = 1 To 120
                ' xdotool exits with 0 only when it finds a window titled exactly CsvOut and sends
                ' it Return. There are 120 tries 500 ms apart, about a minute, ending early once
                ' the box is closed or the program has exited.
                Using x As Process = Process.Start(New ProcessStartInfo("xdotool", "search --name ^CsvOut$ key Return") With {.UseShellExecute = False})
                    x.WaitForExit()
                    bClosed = x.ExitCode = 0
                End Using
                If bClosed OrElse p.HasExited Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.True(bClosed, "no message box")
            Assert.True(p.WaitForExit(60000), "CsvOut.exe did not end")
        End Using
        ' Only the encoder's byte order mark reached the file before the error.
        Assert.Equal(System.Text.Encoding.UTF8.GetPreamble(), File.ReadAllBytes(szCsv))
    End Sub

End Class
