Imports System.IO
Imports System.Text

Public Class CsvTests

    ''' <summary>
    ''' The expected bytes are built with Shift-JIS because the written file is compared byte for
    ''' byte.
    ''' </summary>
    Private Shared ReadOnly objSjis As Encoding = Encoding.GetEncoding("shift-jis")
    'ダブルクォーテーションと改行を含む行は囲み、ダブルクォーテーションを重ねる
    Private Const strQuoted As String = """say """"hi"""""",""1" & vbLf & "2"""

    ''' <summary>
    ''' 3行の表を書き出し、Shift-JISのバイト列として読み戻す
    ''' </summary>
    Private Shared Function WriteAndRead(ByVal bolDoubleQuotationFlg As Boolean, Optional ByVal bolTrimFlg As Boolean = False) As Byte()
        ' The three rows cover non-ASCII text, a comma, padded text beside DBNull, and embedded
        ' quotes with a newline.
        Dim objTable As New DataTable()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "csv" & Guid.NewGuid().ToString("N"))
        objTable.Columns.Add("Name")
        objTable.Columns.Add("Note")
        objTable.Rows.Add("日本", "a,b")
        objTable.Rows.Add(" x ", DBNull.Value)
        objTable.Rows.Add("say ""hi""", "1" & vbLf & "2")
        ' The directory is not created here, so the file can only be read back if WriteCSVFile
        ' creates it.
        Assert.True(Csv.WriteCSVFile(strDir, "out.csv", objTable, "名前,備考", True, bolDoubleQuotationFlg, bolTrimFlg))
        Return File.ReadAllBytes(Path.Combine(strDir, "out.csv"))
    End Function

    Private Shared Function Lines(ByVal ParamArray strLines() As String) As Byte()
        ' Lines are joined with Environment.NewLine, and a trailing newline is added after the
        ' last row.
        Return objSjis.GetBytes(String.Join(Environment.NewLine, strLines) & Environment.NewLine)
    End Function

    <Fact>
    Public Sub WriteCSVFile_WritesShiftJisWithHeader()
        ' By default only fields that need it are quoted ("a,b"), padding is trimmed, and DBNull
        ' is written as an empty field ("x,").
        Assert.Equal(Lines("名前,備考", "日本,""a,b""", "x,", strQuoted), WriteAndRead(False))
    End Sub

    <Fact>
    Public Sub WriteCSVFile_KeepsBlanksWhenAsked()
        ' With the last argument True, the padding of " x " is kept.
        Assert.Equal(Lines("名前,備考", "日本,""a,b""", " x ,", strQuoted), WriteAndRead(False, True))
    End Sub

    <Fact>
    Public Sub WriteCSVFile_QuotesEveryFieldWhenAsked()
        ' Every field is quoted, so DBNull becomes "" and the third row stays the same in all
        ' three cases.
        Assert.Equal(Lines("名前,備考", """日本"",""a,b""", """x"",""""", strQuoted), WriteAndRead(True))
    End Sub

    <Fact>
    Public Sub WriteCSVFile_RejectsEmptyTable()
        ' A DataTable with no rows or columns makes the call throw instead of writing an empty
        ' file.
        Dim objEx As Exception = Assert.Throws(Of Exception)(Function() Csv.WriteCSVFile(Path.GetTempPath(), "empty.csv", New DataTable(), "", True))
        Assert.Equal("CSVファイルの作成対象となるデータが存在しませんでした。", objEx.Message)
    End Sub

End Class
