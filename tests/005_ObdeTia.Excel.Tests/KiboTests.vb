Imports Xunit

' Sheet = 経営規模: the application form of the business-scale review.
Public Class KiboTests

    ' The items every 経営規模 routine reads as the host writes them.
    Private Shared Sub KiboItems(w As Workbench)
        w.Items("date", "2023/04/01", "sinseiKubun", "1", "sinKubun", "知事", "sinTiji", "青森県",
                "KNOcode0", "2", "KNOkubun0", "知事", "KNOtiji0", "青森県", "KNOtoku0", "般", "KNOsen0", "5",
                "KNOno0", "1234", "KNOdate0", "2020/05/01", "sinDate", "2023/03/31",
                "shoriKubun1", "10", "shoriKubun2", "00", "hojin", "1", "sihonkin", "5,000",
                "corpName", "青森建設株式会社", "yubin", "030-0801", "tel", "017-123-4567",
                "r0c0", "2", "r0c2", "1", "r0c28", "2")
    End Sub

    <Fact>
    Public Sub NationalFormGetsPermitAndCompany()
        Dim w As New Workbench("経営規模", "国交省", "様式第二十五号の十一")
        w.Shapes("様式第二十五号の十一", "Rectangle 1", "Rectangle 2", "Rectangle 3", "Rectangle 4")
        KiboItems(w)
        w.Run(AddressOf ObdeTia.ModKiboR0105Kks.FenvovexKeieiKiboR0105KksExOutMain)
        Assert.Equal("青森県知事", w.Cell("様式第二十五号の十一", "BR33"))
        Assert.Equal("1", w.Cell("様式第二十五号の十一", "AU42"))
        ' The kinds of construction business, every fourth column from AU: r0c2 at BC, r0c28 at FC
        Assert.Equal("2", w.Cell("様式第二十五号の十一", "AU84"))
        Assert.Equal("1", w.Cell("様式第二十五号の十一", "BC84"))
        Assert.Equal("2", w.Cell("様式第二十五号の十一", "FC84"))
        ' KNOsen0 "5" as "0" and "5" in the form's two text boxes
        Assert.Equal("0", w.ShapeText("様式第二十五号の十一", "Rectangle 1"))
        Assert.Equal("5", w.ShapeText("様式第二十五号の十一", "Rectangle 2"))
        Assert.Equal("", String.Join("|", w.Errors))
    End Sub

    ' 北海道: a permit of the minister strikes the governor's row 33 from BR; an empty 申請区分
    ' leaves its cell blank and the rest of the form is still filled.
    <Fact>
    Public Sub HokkaidoFormStrikesForMinisterAndFillsPastEmptyKind()
        Const S As String = "経審申請書"
        Dim w As New Workbench("経営規模", "北海道", S)
        w.Shapes(S, "Rectangle 1", "Rectangle 2", "Rectangle 3", "Rectangle 4")
        w.Items("date", "2023/04/01", "sinseiKubun", "", "KNOcode0", "2", "KNOkubun0", "国土交通大臣", "KNOtiji0", "",
                "KNOtoku0", "般", "KNOsen0", "5", "KNOno0", "1234", "KNOdate0", "2020/05/01", "sinDate", "2023/03/31",
                "hojin", "1", "sihonkin", "5,000", "yubin", "060-0001", "tel", "017-123-4567")
        w.Run(AddressOf ObdeTia.ModKiboH2811Hokkaido.FenvovexKeieiKiboH2811HokkaidoExOutMain)
        Assert.Equal("", String.Join("|", w.Errors))
        Assert.Equal("0", w.Cell(S, "DE78"))
        Dim d = CType(w.Result().GetSheet(S).DrawingPatriarch, NPOI.XSSF.UserModel.XSSFDrawing)
        Assert.Contains(d.GetShapes(), Function(l) CType(l.GetAnchor(), NPOI.XSSF.UserModel.XSSFClientAnchor).Row1 = 32 AndAlso
                                                   CType(l.GetAnchor(), NPOI.XSSF.UserModel.XSSFClientAnchor).Col1 = 69)
    End Sub

End Class
