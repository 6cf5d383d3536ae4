Public Class MathFunctionsTests

    <Fact>
    Public Sub Round_EachKbnOnBothSignsToDecimalsAndTens()
        Dim enumSyosu As MathFunctions.HasuchiKbn = MathFunctions.HasuchiKbn.Syosu
        Dim enumSeisu As MathFunctions.HasuchiKbn = MathFunctions.HasuchiKbn.Seisu

        Assert.Equal(1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, 1.25D, enumSyosu, 1))
        Assert.Equal(-1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, -1.25D, enumSyosu, 1))
        Assert.Equal(1240D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, 1235D, enumSeisu, 1))
        Assert.Equal(-1230D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, -1234D, enumSeisu, 1))

        Assert.Equal(1.2D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, 1.29D, enumSyosu, 1))
        Assert.Equal(-1.2D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, -1.29D, enumSyosu, 1))
        Assert.Equal(1230D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, 1239D, enumSeisu, 1))
        Assert.Equal(-1230D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, -1239D, enumSeisu, 1))

        Assert.Equal(1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, 1.21D, enumSyosu, 1))
        Assert.Equal(-1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, -1.21D, enumSyosu, 1))
        Assert.Equal(1240D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, 1231D, enumSeisu, 1))
        Assert.Equal(-1240D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, -1231D, enumSeisu, 1))
    End Sub

End Class
