Imports System.Runtime.InteropServices

Imports System.Data.DataRow
Imports System.Data.SqlClient

''' <summary>
''' Holds shared helpers for the Windows Forms culture and for simulating keystrokes through
''' user32.dll.
''' </summary>
Public Class Functions
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 地域情報を設定する
    ''' </summary>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Overloads Shared Sub setCulture()
        ' Sets ja-JP with the Gregorian calendar on Application.CurrentCulture, which applies to
        ' the current thread, so later date parsing and formatting there, including CDate in Cast,
        ' use Western years.
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("ja-JP")
        '和暦を対応するため西暦に設定
        ci.DateTimeFormat.Calendar = New System.Globalization.GregorianCalendar
        System.Windows.Forms.Application.CurrentCulture = ci
    End Sub

    ''' <summary>
    ''' Sends one press and one release of KeyCode through keybd_event, passing the scan code from
    ''' MapVirtualKey (map type 0 turns a virtual-key code into a scan code); both events carry the
    ''' extended-key flag.
    ''' </summary>
    Public Overloads Shared Sub SendKeys(ByVal KeyCode As System.Windows.Forms.Keys)
        Const KEYEVENTF_EXTENDEDKEY = &H1 '拡張キーとして送信されるフラグ 
        Const KEYEVENTF_KEYUP = &H2 'ボタンが離されたときに送信されるフラグ 

        '「キーを押す」イベントの発生 
        keybd_event(CInt(KeyCode), MapVirtualKey(CInt(KeyCode), 0), KEYEVENTF_EXTENDEDKEY, 0)
        '「キーを離す」イベントの発生 
        keybd_event(CInt(KeyCode), MapVirtualKey(CInt(KeyCode), 0), KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)

    End Sub

    '仮想キーコードをキースキャンコードヘの変換関数 
    <DllImport("user32.dll", EntryPoint:="MapVirtualKeyA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function MapVirtualKey(ByVal uCode As Integer, ByVal uMapType As Integer) As Integer
    End Function

    '仮想キーイベントの発生許可のための関数 
    <DllImport("user32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Sub keybd_event(ByVal bVk As Integer, ByVal bScan As Integer, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    End Sub

End Class
