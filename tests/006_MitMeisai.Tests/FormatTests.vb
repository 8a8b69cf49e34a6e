Imports Xunit
Imports MitMeisai.ModMitMeisai

Public Class FormatTests

    <Fact>
    Public Sub FormatStringRoundTripsAndEmptyReadsAsDefaults()
        Dim bHidden As Boolean, iNum, iTanka, iAlign, iNebiki, iRate As Integer
        Assert.True(GetMitMeisaiEnv("", bHidden, iNum, iTanka, iAlign, iNebiki, iRate))
        Assert.Equal({0, 0, 0, 3, 0}, {iNum, iTanka, iAlign, iNebiki, iRate})
        Assert.False(bHidden)

        Dim szFormat As String = ""
        SetKetaFormatString(szFormat, 2, 1)
        SetNebikiFormatString(szFormat, 9)
        SetZappiFormatString(szFormat, 5)
        SetHiddenFormatString(szFormat, True)
        Assert.True(GetMitMeisaiEnv(szFormat, bHidden, iNum, iTanka, iAlign, iNebiki, iRate))
        Assert.True(bHidden)
        Assert.Equal({2, 1, 0, 9, 5}, {iNum, iTanka, iAlign, iNebiki, iRate})

        Assert.False(GetMitMeisaiEnv("x,1", bHidden, iNum, iTanka, iAlign, iNebiki, iRate))
        Assert.Equal(3, iNebiki)
    End Sub

End Class
