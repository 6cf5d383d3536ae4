Imports System.Globalization

Public Class JapaneseCalendar
    Inherits System.Globalization.JapaneseCalendar

    Private eraNamesJpn As String()
    Private abbrevEraNamesJpn As String()
    Private abbreviatedEnglishEraNamesJpn As String()
    Private eraStartDateJpn() As Date
    Private eraEndDateJpn() As Date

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
