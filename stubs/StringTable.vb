''' <summary>
''' StringTable の代替（stub）。本来のクラスはコードが読み手から隠している文字列の表で、ここにはない。
''' 文字列も復号処理も持たず、どの番号にも NotSupportedException を投げる。
''' </summary>
Friend Class StringTable

    ''' <summary>
    ''' 隠された文字列を返す（代替のため常に例外）
    ''' </summary>
    ''' <param name="intNo">文字列の番号</param>
    Friend Shared Function z(ByVal intNo As Integer) As String
        Throw New NotSupportedException("StringTable は代替のため、文字列 " & intNo & " を持ちません。")
    End Function

End Class
