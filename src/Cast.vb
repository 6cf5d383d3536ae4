''' <summary>
''' Converts loosely typed values, typically database fields, into Integer, Decimal, String,
''' Boolean, Date or Object, returning a caller-supplied default instead of failing. Each method
''' starts from the default, filters out Nothing and DBNull (most also filter empty strings), then
''' converts. Except ToObject, each wraps its work in Try, so a conversion error also yields the
''' default. The date methods use IsDate and CDate, which follow the current culture, so
''' Functions.setCulture affects how date text is read.
''' </summary>
Public Class Cast
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Object変数を整数型に変換する。
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="intDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ToInt(ByVal objValue As Object, ByVal intDefaultValue As Integer) As Integer
        ' The default is assigned first, so every branch that does not convert leaves this value
        ' in place.
        Dim intReturn As Integer = intDefaultValue

        Try
            If objValue Is Nothing Then
                intReturn = intDefaultValue
            ElseIf objValue Is DBNull.Value Then
                intReturn = intDefaultValue
            ElseIf objValue.ToString = String.Empty Then
                intReturn = intDefaultValue
            ElseIf IsNumeric(objValue) = False Then
                intReturn = intDefaultValue
            Else
                ' CInt parses the text and rounds halves to even: "12.5" gives 12 and "13.5" gives
                ' 14.
                intReturn = CInt(objValue.ToString)

            End If
        Catch objError As Exception
            ' Reached when CInt overflows; for example, "3000000000" passes IsNumeric but exceeds
            ' Integer.MaxValue.
            intReturn = intDefaultValue
        End Try
        Return intReturn
    End Function


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Object変数の値をDecimalに変換する
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="decDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ToDecimal(ByVal objValue As Object, ByVal decDefaultValue As Decimal) As Decimal
        Dim decReturn As Decimal = decDefaultValue

        Try
            If objValue Is Nothing Then
                decReturn = decDefaultValue
            ElseIf objValue Is DBNull.Value Then
                decReturn = decDefaultValue
            ElseIf objValue.ToString = String.Empty Then
                decReturn = decDefaultValue
            ElseIf IsNumeric(objValue) = False Then
                decReturn = decDefaultValue
            Else
                ' Unlike ToInt, fractions are kept, so "1.25" gives 1.25; a value beyond the
                ' Decimal range throws and falls to the default below.
                decReturn = CDec(objValue.ToString)
            End If
        Catch objError As Exception
            decReturn = decDefaultValue
        End Try

        Return decReturn
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Object変数の値をDecimalに変換する（既定値はDouble）
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="decDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ToDouble(ByVal objValue As Object, ByVal decDefaultValue As Double) As Decimal
        ' The Double default is converted before the Try, so it must lie within the Decimal range;
        ' the method returns Decimal even though its default is a Double.
        Dim decReturn As Decimal = CDec(decDefaultValue)

        Try
            If objValue Is Nothing Then
                decReturn = CDec(decDefaultValue)
            ElseIf objValue Is DBNull.Value Then
                decReturn = CDec(decDefaultValue)
            ElseIf objValue.ToString = String.Empty Then
                decReturn = CDec(decDefaultValue)
            ElseIf IsNumeric(objValue) = False Then
                decReturn = CDec(decDefaultValue)
            Else
                ' The value itself is read as Decimal text, not as Double, so "0.1" becomes
                ' exactly 0.1.
                decReturn = CDec(objValue.ToString)
            End If
        Catch objError As Exception
            decReturn = CDec(decDefaultValue)
        End Try

        Return decReturn
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Object変数を文字列に変換する。
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="strDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Function ToString(ByVal objValue As Object, ByVal strDefaultValue As String) As String
        Dim strReturn As String = strDefaultValue

        Try
            If objValue Is Nothing Then
                strReturn = strDefaultValue
            ElseIf objValue Is DBNull.Value Then
                strReturn = strDefaultValue
            ElseIf objValue.ToString = String.Empty Then
                strReturn = strDefaultValue
            Else
                ' The empty test above is made before trimming, so whitespace-only input such as "
                ' " returns an empty string, not the default.
                strReturn = objValue.ToString.Trim
            End If

        Catch objError As Exception
            strReturn = strDefaultValue
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Differs from ToString in two ways: empty strings are not replaced by the default, and each
    ''' single quote is doubled as in SQL string literals, so it's becomes it''s before trimming.
    ''' </summary>
    Public Shared Function ToStringDb(ByVal objValue As Object, ByVal strDefaultValue As String) As String
        Dim strReturn As String = strDefaultValue

        Try
            If objValue Is Nothing Then
                strReturn = strDefaultValue
            ElseIf objValue Is DBNull.Value Then
                strReturn = strDefaultValue
            Else
                strReturn = objValue.ToString.Replace("'", "''").Trim
            End If

        Catch objError As Exception
            strReturn = strDefaultValue
        End Try

        Return strReturn
    End Function
    ''' <summary>
    ''' Unlike the numeric methods, no empty-string or IsNumeric check comes first;
    ''' Convert.ToBoolean decides, and any rejection lands in the Catch.
    ''' </summary>
    Public Shared Function ToBoolean(ByVal objValue As Object, ByVal bolDefaultValue As Boolean) As Boolean
        Dim bolReturn As Boolean = bolDefaultValue

        Try
            If objValue Is Nothing Then
                bolReturn = bolDefaultValue
            ElseIf objValue Is DBNull.Value Then
                bolReturn = bolDefaultValue
            Else
                ' Accepts Boolean values, numbers (non-zero is True) and the text "True" or
                ' "False" in any case; text such as "1" or an empty string throws FormatException
                ' and yields the default.
                bolReturn = Convert.ToBoolean(objValue)
            End If

        Catch objError As Exception
            bolReturn = bolDefaultValue
        End Try

        Return bolReturn
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' DBから取り出されたデータ＝Object変数を日付型に変換する。
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="datDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ToDate(ByVal objValue As Object, ByVal datDefaultValue As DateTime) As Date
        Dim datReturn As Date = datDefaultValue

        Try
            If objValue Is Nothing Then
                datReturn = datDefaultValue
            ElseIf objValue Is DBNull.Value Then
                datReturn = datDefaultValue
            ElseIf objValue.ToString = String.Empty Then
                datReturn = datDefaultValue
            ElseIf IsNumeric(objValue) = True Then
                '数字８桁の場合日付と解釈する
                If objValue.ToString.Length = 8 Then
                    ' An eight-character numeric value is taken as yyyyMMdd digits: 12345678 is
                    ' formatted to "1234/56/78", which IsDate then rejects, giving the default.
                    ' Text with a decimal point, such as "1234.567", makes Convert.ToInt32 throw,
                    ' and the Catch also turns that into the default.
                    objValue = Convert.ToInt32(objValue).ToString("0000/00/00")
                End If

                If IsDate(objValue) = False Then
                    datReturn = datDefaultValue
                Else
                    datReturn = CDate(objValue.ToString)
                End If
            ElseIf IsDate(objValue) = False Then
                datReturn = datDefaultValue
            Else
                datReturn = CDate(objValue.ToString)
            End If

        Catch ex As Exception
            datReturn = datDefaultValue
        End Try

        Return datReturn
    End Function

    ''' <summary>
    ''' Follows the same steps as ToDate, but the default is an Object, so a caller can pass
    ''' DBNull.Value or Nothing and get it back unchanged when no date is found.
    ''' </summary>
    Public Shared Function ToObjectDate(ByVal objValue As Object, ByVal objDefaultValue As Object) As Object 'Date
        Dim objReturn As Object = objDefaultValue

        Try
            If objValue Is Nothing Then
                objReturn = objDefaultValue
            ElseIf objValue Is DBNull.Value Then
                objReturn = objDefaultValue
            ElseIf objValue.ToString = String.Empty Then
                objReturn = objDefaultValue
            ElseIf IsNumeric(objValue) = True Then
                '数字８桁の場合日付と解釈する
                If objValue.ToString.Length = 8 Then
                    objValue = Convert.ToInt32(objValue).ToString("0000/00/00")
                End If

                If IsDate(objValue) = False Then
                    objReturn = objDefaultValue
                Else
                    objReturn = CDate(objValue.ToString)
                End If
            ElseIf IsDate(objValue) = False Then
                objReturn = objDefaultValue
            Else
                objReturn = CDate(objValue.ToString)
            End If

        Catch ex As Exception
            objReturn = objDefaultValue
        End Try

        Return objReturn
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Object変数をObject型に変換する。
    ''' </summary>
    ''' <param name="objValue"></param>
    ''' <param name="objDefaultValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ToObject(ByVal objValue As Object, ByVal objDefaultValue As Object) As Object
        ' There is no Try here. Trim converts the value to a string, so whitespace-only text
        ' returns the default, while any other value is returned as the original object,
        ' untrimmed.
        If IsNothing(objValue) Then Return objDefaultValue
        If IsDBNull(objValue) Then Return objDefaultValue
        If Trim(objValue) = String.Empty Then Return objDefaultValue

        Return objValue
    End Function

End Class
