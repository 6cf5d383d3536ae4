''' <summary>
''' BriviLia.Common の使用例
''' </summary>
Module Program

    Sub Main()
        ' The encrypted text is kept so that the same key can decrypt it further down, showing the
        ' round trip back to the original text.
        Dim strWk As String = EncryptDecrypt.EncryptString("共通部品", "key")

        Console.WriteLine("Cast.ToInt(""123""): " & Cast.ToInt("123", 0))
        ' The integer 20241231 is read as an eight-digit yyyyMMdd date, not as a number of days or
        ' ticks.
        Console.WriteLine("Cast.ToDate(20241231): " & Cast.ToDate(20241231, Date.MinValue).ToString("yyyy/MM/dd"))
        Console.WriteLine("四捨五入 1234.567 小数2桁: " & MathFunctions.Round(MathFunctions.MarumeKbn.Shisyagonyu, 1234.567D, MathFunctions.HasuchiKbn.Syosu, 2))
        Console.WriteLine("暗号化 → 復号化: " & strWk & " → " & EncryptDecrypt.DecryptString(strWk, "key"))
        Console.WriteLine("祝日(0): " & Holidays.Item(0).Month & "/" & Holidays.Item(0).Day & " " & Holidays.Item(0).HolidayName)

        ' InfoInit runs before CreateSubKey, ProductCode and License are read, because these
        ' values are set up by this initialisation.
        SetupInfo.InfoInit("pass", "Example", 30)
        Console.WriteLine("レジストリキー: " & SetupInfo.CreateSubKey)
        Console.WriteLine("プロダクトコード: " & SetupInfo.ProductCode)
        Console.WriteLine("試用期間の残日数: " & SetupInfo.License)
    End Sub

End Module
