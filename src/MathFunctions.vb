''' <summary>
''' Rounds a Decimal half away from zero, toward zero or away from zero, either to intDecPoint
''' decimal places or, with HasuchiKbn.Seisu, to a multiple of 10 ^ intDecPoint on the integer side.
''' </summary>
Public Class MathFunctions

    Enum MarumeKbn
        Shisyagonyu = 0
        Kirisute = 1
        Kriage = 2
    End Enum

    Enum HasuchiKbn
        Seisu = 0
        Syosu = 1
    End Enum

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 四捨五入
    ''' </summary>
    ''' <param name="enumRoundFlg">丸め処理区分</param>
    ''' <param name="decValue">端数処理対象の数値</param>
    ''' <param name="enumHasuichi">小数点区分</param>
    ''' <param name="intDecPoint">小数点以下の桁数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function Round(ByVal enumRoundFlg As MarumeKbn, _
                                 ByVal decValue As Decimal, _
                                 ByVal enumHasuichi As HasuchiKbn, _
                                 ByVal intDecPoint As Integer) As Decimal

        '小数点の設定
        If enumHasuichi = HasuchiKbn.Seisu Then
            ' Negating the count moves rounding to the left of the point: Seisu with 2 gives a
            ' factor of 0.01, so 1234 rounds to a multiple of 100.
            intDecPoint = intDecPoint * -1
        End If

        Dim decReturn As Decimal
        Dim decDev As Decimal = CDec(10 ^ intDecPoint)

        Select Case enumRoundFlg

            ' Positive values go up and others go down, away from zero: 1.21 with one place gives
            ' 1.3, and -1.21 gives -1.3.
            Case MarumeKbn.Kriage

                If decValue > 0 Then
                    '小数点以下が0より大きい場合、切り上げを行う
                    decReturn = Math.Ceiling(decValue * decDev) / decDev
                Else
                    '切り捨てを行う
                    decReturn = Math.Floor(decValue * decDev) / decDev

                End If

            Case MarumeKbn.Kirisute
                If decValue > 0 Then
                    '小数点以下を切り捨てる
                    Return Math.Floor(decValue * decDev) / decDev
                Else
                    Return Math.Ceiling(decValue * decDev) / decDev
                End If

            ' Adding or subtracting 0.5 before Floor or Ceiling rounds halves away from zero: 1.25
            ' with one place gives Floor(13) / 10 = 1.3, and -1.25 gives -1.3.
            Case MarumeKbn.Shisyagonyu
                '小数点以下を四捨五入する
                If decValue > 0 Then
                    Return Math.Floor(decValue * decDev + 0.5) / decDev
                Else
                    Return Math.Ceiling(decValue * decDev - 0.5) / decDev
                End If

        End Select

        ' Only the Kriage branch reaches here; an enum value outside the three cases also returns
        ' 0.
        Return decReturn
    End Function
End Class
