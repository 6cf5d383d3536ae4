Imports System.Globalization

''' <summary>
''' Extends the framework's Japanese calendar with arrays of era names, abbreviations, English
''' letters, start dates and end dates, all indexed in the same order as Eras.
''' </summary>
Public Class JapaneseCalendar
    Inherits System.Globalization.JapaneseCalendar

    Private eraNamesJpn As String()
    Private abbrevEraNamesJpn As String()
    Private abbreviatedEnglishEraNamesJpn As String()
    Private eraStartDateJpn() As Date
    Private eraEndDateJpn() As Date

    ''' <summary>
    ''' 元号ごとの名称・略称・英略称・開始日・終了日を、Erasと同じ順にフレームワークの和暦から設定する
    ''' </summary>
    Public Sub New()
        Dim objDtf As DateTimeFormatInfo = New CultureInfo("ja-JP").DateTimeFormat
        Dim intEras() As Integer = Eras
        Dim intCnt As Integer
        Dim datWk As Date = MinSupportedDateTime.Date

        ' Binding this calendar to the format info makes GetEraName, GetAbbreviatedEraName and
        ' GetEra answer for the Japanese eras.
        objDtf.Calendar = Me
        ReDim eraNamesJpn(intEras.Length - 1), abbrevEraNamesJpn(intEras.Length - 1), abbreviatedEnglishEraNamesJpn(intEras.Length - 1)
        ReDim eraStartDateJpn(intEras.Length - 1), eraEndDateJpn(intEras.Length - 1)

        For intCnt = 0 To intEras.Length - 1
            eraNamesJpn(intCnt) = objDtf.GetEraName(intEras(intCnt))
            abbrevEraNamesJpn(intCnt) = objDtf.GetAbbreviatedEraName(intEras(intCnt))
            '英略称は一字ずつGetEraに当てて探す
            For Each chrWk As Char In "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                ' GetEra returns -1 for a letter that matches no era, so only matching letters are
                ' stored; an era without a letter stays Nothing.
                If objDtf.GetEra(chrWk) = intEras(intCnt) Then abbreviatedEnglishEraNamesJpn(intCnt) = chrWk
            Next
        Next

        '開始日は元号が変わる最初の日（最新の元号が見つかるまで一日ずつ進める）
        Do While eraStartDateJpn(0) = Nothing
            intCnt = EraIndex(GetEra(datWk))
            If eraStartDateJpn(intCnt) = Nothing Then eraStartDateJpn(intCnt) = datWk
            datWk = datWk.AddDays(1)
        Loop

        '終了日は次の元号の開始日の前日、最新の元号はサポートする最終日
        For intCnt = 0 To intEras.Length - 1
            ' Index 0 ends at the calendar's last supported day; every other era ends the day
            ' before the start of the era at index intCnt - 1.
            eraEndDateJpn(intCnt) = If(intCnt = 0, MaxSupportedDateTime.Date, eraStartDateJpn(intCnt - 1).AddDays(-1))
        Next
    End Sub

    Public ReadOnly Property EraStartDate As Date()
        Get
            Return Me.eraStartDateJpn
        End Get
    End Property

    Public ReadOnly Property EraEndDate As Date()
        Get
            Return Me.eraEndDateJpn
        End Get
    End Property

    Public ReadOnly Property eraNames() As String()
        Get
            Return Me.eraNamesJpn
        End Get
    End Property

    Public ReadOnly Property abbrevEraNames() As String()
        Get
            Return Me.abbrevEraNamesJpn
        End Get
    End Property

    Public ReadOnly Property abbreviatedEnglishEraNames() As String()
        Get
            Return Me.abbreviatedEnglishEraNamesJpn
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 when the era number is not in Eras; the String overload does the same for an
    ''' unknown full era name.
    ''' </summary>
    Default Public ReadOnly Property EraIndex(ByVal Era As Integer) As Integer
        Get
            Return Array.IndexOf(Eras, Era)
        End Get
    End Property

    Default Public ReadOnly Property EraIndex(ByVal Era As String) As Integer
        Get
            Return Array.IndexOf(eraNames, Era)
        End Get
    End Property


End Class
