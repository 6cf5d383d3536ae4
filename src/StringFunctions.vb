''' <summary>
''' Helpers that measure, cut and pad strings by byte count rather than character count, plus a few
''' conversions. SubstringB, cutCharacter and getByteLength work on the bytes of one encoding
''' obtained through GetEncoding. PadLeftB and PadRightB first cut with SubstringB, then pad, using
''' getByteLength to make up for the extra bytes of multibyte characters. The two Ebcdic methods
''' move a number's sign and last digit into or out of a trailing zone byte under a second encoding.
''' StartSkyYmd picks a period start from three closing days and a yyyymmdd scan date.
''' </summary>
Public Class StringFunctions

#Region "バイトカウントを考慮した文字切り取り関数 SubstringB"

    '--------------------------------------------------------------------------------------------------------------------*
    '* メソッド名    :バイトカウントを考慮した文字切り取り関数 SubstringBメソッド　　　　　　　　　　　　　　　　　　　　　　*
    '* 機能          :バイトカウントを考慮した文字切り取り関数 変換処理                                                   *
    '--------------------------------------------------------------------------------------------------------------------*
    Public Shared Function SubstringB(ByVal strValue As String, ByVal intStartIndex As Integer, ByVal intLength As Integer) As String

        Const strRAPStringPad = "・"
        Dim intWork As Integer
        Dim strRetValue As String

        With System.Text.Encoding.GetEncoding(StringTable.z(-363916108))                                  'SJISのEncodingオブジェクト取得
            intWork = .GetByteCount(strValue)
            ' A negative length or an empty string returns the input unchanged. A null string
            ' already fails in GetByteCount.
            If intLength < 0 Or strValue.Length < 1 Then Return strValue

            ' Only a string longer than intLength bytes is cut, and a string that fits comes back
            ' whole with intStartIndex ignored. Otherwise intLength bytes starting at byte
            ' intStartIndex are decoded: a 10-byte string with start 2 and length 4 decodes bytes
            ' 2 to 5. Start plus length beyond the byte count throws.
            If intWork > intLength Then
                strRetValue = .GetString(.GetBytes(strValue), intStartIndex, intLength)         'バイトそのものでバイト数をカウントする
                ' Any "・" at either end of the decoded piece is removed, so the result can be
                ' shorter than intLength bytes.
                Return strRetValue.Trim(CChar(strRAPStringPad))                                 'trim
            Else
                Return strValue
            End If
        End With

    End Function

    Public Shared Function SubstringB(ByVal strValue As String, ByVal intStartIndex As Integer) As String
        ' Passing the string's own byte count makes the three-argument overload see it as fitting,
        ' so strValue comes back unchanged.
        Return SubstringB(strValue, intStartIndex, getByteLength(strValue))
    End Function
#End Region

#Region "バイトカウントを考慮した文字左詰め関数 PadLeftB"

    '--------------------------------------------------------------------------------------------------------------------*
    '* メソッド名    :バイトカウントを考慮した文字左詰め関数 PadLeftBメソッド　　　　　　　　　　　　　　　　　　　　　　　*
    '* 機能          :バイトカウントを考慮した文字左詰め関数 変換処理                                                     *
    '--------------------------------------------------------------------------------------------------------------------*
    Public Shared Function PadLeftB(ByVal strValue As String, ByVal intTotalWidth As Integer) As String
        Return PadLeftB(strValue, 0, intTotalWidth, " "c)
    End Function

    Public Shared Function PadLeftB(ByVal strValue As String, ByVal intTotalWidth As Integer, _
                                    ByVal chrPaddingChar As Char) As String
        Return PadLeftB(strValue, 0, intTotalWidth, chrPaddingChar)
    End Function

    Public Shared Function PadLeftB(ByVal strValue As String, ByVal intStartIndex As Integer, _
                                    ByVal intTotalWidth As Integer, ByVal chrPaddingChar As Char) As String

        Dim strWork As String

        Dim intByteCount As Integer

        strWork = SubstringB(strValue, intStartIndex, intTotalWidth)
        intByteCount = getByteLength(strWork)
        If intByteCount < intTotalWidth Then
            ' PadLeft counts characters, so the target is reduced by the extra bytes of multibyte
            ' characters (bytes minus characters). For example, 3 characters in 5 bytes with width
            ' 8 give PadLeft(6), which adds 3 pad characters and reaches 8 bytes when the pad
            ' character takes one byte.
            Return strWork.PadLeft((intTotalWidth - (intByteCount - strWork.Length)), chrPaddingChar)
        Else
            Return strWork
        End If

    End Function

#End Region

#Region "バイトカウントを考慮した文字左詰め関数 PadRightB"
    '--------------------------------------------------------------------------------------------------------------------*
    '* メソッド名    :バイトカウントを考慮した文字左詰め関数 PadRightBメソッド　　　　　　　　　　　　　　　　　　　　　　*
    '* 機能          :バイトカウントを考慮した文字左詰め関数 変換処理                                                     *
    '--------------------------------------------------------------------------------------------------------------------*
    Public Shared Function PadRightB(ByVal strValue As String, ByVal intTotalWidth As Integer) As String
        Return PadRightB(strValue, 0, intTotalWidth, " "c)
    End Function

    Public Shared Function PadRightB(ByVal strValue As String, ByVal intTotalWidth As Integer, _
                                     ByVal chrPaddingChar As Char) As String
        Return PadRightB(strValue, 0, intTotalWidth, chrPaddingChar)
    End Function

    Public Shared Function PadRightB(ByVal strValue As String, ByVal intStartIndex As Integer, _
                                     ByVal intTotalWidth As Integer, ByVal chrPaddingChar As Char) As String

        Dim strWork As String
        Dim intByteCount As Integer

        '指定長さに切り取り
        strWork = SubstringB(strValue, intStartIndex, intTotalWidth)
        intByteCount = getByteLength(strWork)
        If intByteCount < intTotalWidth Then
            ' Same byte correction as in PadLeftB, with the padding on the right.
            Return strWork.PadRight((intTotalWidth - (intByteCount - strWork.Length)), chrPaddingChar)
        Else
            Return strWork
        End If

    End Function

#End Region

    ''' <summary>
    ''' バイトカウントを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getByteLength(ByVal strString As String) As Integer
        With System.Text.Encoding.GetEncoding(StringTable.z(-363916108))                                  'SJISのEncodingオブジェクト取得
            Return .GetByteCount(strString)
        End With
    End Function

    ''' <summary>
    ''' 文字切り出し
    ''' </summary>
    ''' <param name="strMoji"></param>
    ''' <returns></returns>
    Public Shared Function cutCharacter(ByVal strMoji As String, ByVal intStart As Integer, ByVal intLength As Integer) As String

        Dim strRetValue As String                                                               '戻り値
        Dim intjisLength As Integer                                                             '文字列のバイト数
        Dim bytjis() As Byte                                                                    '文字のbyte配列

        'SJISのEncodingオブジェクト取得
        With System.Text.Encoding.GetEncoding(StringTable.z(-363916108))

            intjisLength = .GetByteCount(strMoji)                                               '全体
            ' intStart is 1-based here, unlike in SubstringB. A length below 1 or an empty string
            ' returns the input as it is.
            If intLength < 1 Or strMoji.Length < 1 Then
                'byte数が0なら貰ったParamをそのまま返す
                Return strMoji

            ElseIf intjisLength <= intLength Then
                '指定の長さと同じ または 全体が設定より短い場合は指定数の全体文字列を返す

                '全体数に満たない場合は右側を空白で埋める
                Return strMoji.PadRight(intLength - (intjisLength - strMoji.Length), " "c)

            Else

                '全体の長さが長い場合
                bytjis = .GetBytes(strMoji)                                                      'byte取得
                ' A string that fits was padded above with spaces to exactly intLength bytes, with
                ' intStart ignored. Otherwise intLength bytes are decoded from byte intStart - 1,
                ' so intStart 1 means the first byte.
                strRetValue = .GetString(bytjis, intStart - 1, intLength)                       '文字整形

                Return strRetValue

            End If
        End With

    End Function


    ''' <summary>
    ''' ebcdicパック形式10進数文字列をdecimal型にする
    ''' </summary>
    ''' <param name="strEbcdicCd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EbcdicUnpackToDecimal(ByVal strEbcdicCd As String) As Decimal

        Dim ug_bytBWork() As Byte
        ' Stays 0 when the rebuilt text is not numeric or when the sign digit matches neither
        ' table value.
        EbcdicUnpackToDecimal = 0

        With System.Text.Encoding.GetEncoding(StringTable.z(-363916092))
            'パック形式ならbyteコード変換
            If IsNumeric(strEbcdicCd) = False Then
                ug_bytBWork = .GetBytes(strEbcdicCd)
                strEbcdicCd = strEbcdicCd.Substring(0, strEbcdicCd.Length - 1)
                ' Convert.ToString(byte, 16) gives lowercase hex, hence the ToUpper below. The low
                ' digit replaces the last character and the high digit picks the sign: a last byte
                ' of 0x47 gives "47", so 7 becomes the final digit and "4" is compared with the
                ' two table values.
                Dim sign As String = System.Convert.ToString(ug_bytBWork(ug_bytBWork.Length - 1), 16)
                strEbcdicCd = strEbcdicCd + sign.Substring(1, 1)
                If IsNumeric(strEbcdicCd) Then
                    If sign.Substring(0, 1).ToUpper = StringTable.z(-363916077) Then
                        EbcdicUnpackToDecimal = System.Convert.ToDecimal(strEbcdicCd)
                    ElseIf sign.Substring(0, 1).ToUpper = StringTable.z(-363916053) Then
                        EbcdicUnpackToDecimal = System.Convert.ToDecimal(strEbcdicCd) * -1
                    Else
                        EbcdicUnpackToDecimal = 0
                    End If
                End If
            Else
                EbcdicUnpackToDecimal = System.Convert.ToDecimal(strEbcdicCd)
            End If
        End With
    End Function

    ''' <summary>
    ''' decimal型をebcdicパック形式10進数文字列にする
    ''' </summary>
    ''' <param name="decSu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DecimalToEbcdicUnpack(ByVal decSu As Decimal) As String
        Dim ug_bytBWork(0) As Byte
        With System.Text.Encoding.GetEncoding(StringTable.z(-363916092))
            Dim strSu As String = decSu.ToString()
            ' The last character becomes the low hex digit of one byte whose high digit is a table
            ' value chosen by sign. That byte is decoded and appended in place of the digit, so
            ' 123 gives "12" plus the character for that byte, and the minus sign of a negative
            ' number is dropped.
            Dim strSing As String = strSu.Substring(strSu.Length - 1, 1)
            strSu = strSu.Substring(0, strSu.Length - 1)
            If decSu >= 0 Then
                ug_bytBWork(0) = CType(System.Convert.ToInt32(StringTable.z(-363916077) + strSing, 16), Byte)
            Else
                ug_bytBWork(0) = CType(System.Convert.ToInt32(StringTable.z(-363916053) + strSing, 16), Byte)
                strSu = strSu.Replace("-", String.Empty)
            End If
            strSu = strSu + .GetString(ug_bytBWork)
            DecimalToEbcdicUnpack = strSu
        End With
    End Function

    ''' <summary>
    '''     四半期からの開始月の計算を行う
    ''' </summary>
    ''' <param name="intSime1">四半期①</param>
    ''' <param name="intSime2">四半期②</param>
    ''' <param name="intSime3">四半期③</param>
    ''' <param name="intSkyymd">スキャン年月日</param>
    ''' <returns>対象開始年月日</returns>
    Public Shared Function StartSkyYmd(ByVal intSime1 As Integer, _
                                       ByVal intSime2 As Integer, _
                                       ByVal intSime3 As Integer, _
                                       ByVal intSkyymd As Integer) As Integer

        Dim intMatuznnngt As Integer
        Dim intMatuzymd As Integer
        Dim intMatuzDay As Integer
        Dim intTaisyoStart As Integer
        Dim intBasestm As Integer
        ' The first six digits of intSkyymd are the year-month and the next two the day, stored
        ' back as Integer through implicit conversion.
        intMatuznnngt = intSkyymd.ToString().Substring(0, 6)
        intMatuzymd = intSkyymd.ToString().Substring(6, 2)
        ' Last day of the scan month: the first of the month plus one month minus one day. The
        ' "0000/00" format puts a slash between the year and month digits.
        intMatuzDay = Day(DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, CDate(intMatuznnngt.ToString("0000/00") & "/01"))))
        ' A closing day of 99 stands for the month's last day. The first slot that equals the scan
        ' day takes its base day from the other slots, and if no slot matches the base stays 0.
        If IIf(intSime1 = 99, intMatuzDay, intSime1) = intMatuzymd Then

            If intSime3 <> 0 Then
                intBasestm = intSime3
            ElseIf intSime2 <> 0 Then
                intBasestm = intSime2
            Else
                intBasestm = intSime1
            End If


        ElseIf IIf(intSime2 = 99, intMatuzDay, intSime2) = intMatuzymd Then
            If intSime1 <> CDbl(StringTable.z(-363916003)) Then
                intBasestm = intSime1
            ElseIf intSime3 <> 0 Then
                intBasestm = intSime3
            Else
                intBasestm = intSime2
            End If


        ElseIf IIf(intSime3 = 99, intMatuzDay, intSime3) = intMatuzymd Then
            If intSime2 <> 0 Then
                intBasestm = intSime2
            ElseIf intSime1 <> 0 Then
                intBasestm = intSime1
            Else
                intBasestm = intSime3
            End If


        End If
        '基礎期数が売上日付≦基礎期数の場合
        If intBasestm >= intMatuzymd Then
            '基礎期数が99の時は翌月（40期）
            If intBasestm = 99 Then
                ' A base of 99 gives the year-month followed by 9999 rather than a real date.
                intTaisyoStart = CInt(intMatuznnngt & "9999")
            Else
                '対象期間=基礎月-1＊年月日
                intTaisyoStart = _
                CInt(Format(DateAdd(DateInterval.Day, intBasestm, DateAdd(DateInterval.Month, -1, _
                CDate(intMatuznnngt.ToString("0000/00") & "/01"))), "yyyyMMdd"))

            End If


            '上記以外の場合
        Else
            '対象開始年月日=売上年月＊基礎月＋1
            intTaisyoStart = CInt(intMatuznnngt & Format(intBasestm + 1, "00"))
        End If

        ' Example: closing days 10, 20 and 0 with scan day 10 match slot 1 and take base 20. Since
        ' 20 >= 10, the start is the first of the previous month plus 20 days, its 21st. With days
        ' 10, 20 and 99 and scan day 30 in a 30-day month, slot 3 matches with base 20 and the
        ' start is the 21st of the scan month.
        Return intTaisyoStart
    End Function

End Class
