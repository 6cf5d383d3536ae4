''' <summary>
''' Round takes a rounding mode, a value, whether the count refers to decimal or integer places, and
''' that count. Each mode is tested on both signs and works on the absolute value: 1.25 and -1.25
''' become 1.3 and -1.3, Kirisute moves toward zero, and Kriage moves away from zero.
''' </summary>
Public Class MathFunctionsTests

    <Fact>
    Public Sub Round_EachKbnOnBothSignsToDecimalsAndTens()
        Dim enumSyosu As MathFunctions.HasuchiKbn = MathFunctions.HasuchiKbn.Syosu

        Assert.Equal(1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, 1.25D, enumSyosu, 1))
        Assert.Equal(-1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, -1.25D, enumSyosu, 1))
        Assert.Equal(1.2D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, 1.29D, enumSyosu, 1))
        Assert.Equal(-1.2D, MathFunctions.Round(MathFunctions.MarumeKbn.Kirisute, -1.29D, enumSyosu, 1))
        Assert.Equal(1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, 1.21D, enumSyosu, 1))
        Assert.Equal(-1.3D, MathFunctions.Round(MathFunctions.MarumeKbn.Kriage, -1.21D, enumSyosu, 1))

        ' Seisu は整数部の桁：1 なら十の位に丸める
        Assert.Equal(1240D, MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, 1235D, MathFunctions.HasuchiKbn.Seisu, 1))
    End Sub

End Class
