Imports System.Data
Imports System.IO
Imports System.Text

''' <summary>
''' Writes the rows of a DataTable to a Shift-JIS CSV file, replacing any file of the same name.
''' </summary>
Public Class Csv

    Public Count As Integer

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' CSVファイル作成
    ''' </summary>
    ''' <param name="strDirName"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="datTable"></param>
    ''' <param name="strHeder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Function WriteCSVFile(ByVal strDirName As String, _
                                        ByVal strFileName As String, _
                                        ByVal datTable As DataTable, _
                                        ByVal strHeder As String, _
                                        ByVal bolHedarOutput As Boolean, _
                                        Optional ByVal bolDoubleQuotationFlg As Boolean = False, _
                                        Optional ByVal bolTrimFlg As Boolean = False) As Boolean

        Dim objSw As StreamWriter = Nothing
        ' The file is always written in Shift-JIS, whatever the caller passes.
        Dim objEnc As Encoding = Encoding.GetEncoding("shift-jis")
        Dim varItem As Object
        Dim strLineData As String = String.Empty
        Dim intRow As Integer
        Dim objDirInfo As DirectoryInfo
        Dim dtRec As DataTable
        Dim varFields As Array
        Dim strFullPath As String
        Dim intCnt As Integer

        Try

            'ファイル存在チェック
            If DeleteCSVFile(strDirName, strFileName) = False Then
                Return False
            End If

            '出力先ディレクトリの確認とディレクトリ作成
            objDirInfo = New DirectoryInfo(strDirName)
            If objDirInfo.Exists = False Then
                objDirInfo.Create()
            End If

            '出力ファイルパス作成
            strFullPath = strDirName & "\" & strFileName

            dtRec = datTable

            ' An empty table goes to the Else branch and raises an exception rather than writing a
            ' header-only file.
            If dtRec.Rows.Count > 0 Then
                '新規にファイルを作成する
                objSw = New StreamWriter(strFullPath, False, objEnc)

                'ヘッダーが存在し、出力設定がある場合は出力する
                If bolHedarOutput Then
                    ' The header is written verbatim, with no quoting or escaping, so the caller
                    ' must supply it already in CSV form.
                    objSw.WriteLine(strHeder)
                    strHeder = String.Empty
                End If


                '明細行の出力
                For intRow = 0 To dtRec.Rows.Count - 1

                    varFields = dtRec.Rows(intRow).ItemArray
                    intCnt = 0

                    For Each varItem In varFields

                        ' DBNull and Nothing both become an empty string here, so null fields are
                        ' written as empty cells.
                        varItem = Convert.ToString(varItem)

                        ' Trimming happens only when bolTrimFlg is False; passing True keeps
                        ' leading and trailing spaces.
                        If bolTrimFlg = False Then
                            '入力された空白を許可するをチェックしていない場合
                            varItem = Trim(CStr(varItem))
                        End If

                        If intCnt <> 0 Then
                            '二つ目以降なら前にカンマを挿入
                            strLineData &= ","
                        End If
                        'ダブルクォーテーションは重ねる
                        varItem = CStr(varItem).Replace("""", """""")
                        'カンマ・ダブルクォーテーション・改行が含まれている場合
                        If CStr(varItem).IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then
                            '文字列にカンマ・ダブルクォーテーション・改行が含まれていなければ
                            If bolDoubleQuotationFlg = False Then

                                ' Plain values stay unquoted unless bolDoubleQuotationFlg is set.
                                ' A value with a comma, quote, CR or LF is always quoted: a"b is
                                ' written as "a""b", and 1,2 as "1,2".
                                strLineData &= varItem
                            Else
                                '項目を文字列に変更する

                                strLineData &= """" & varItem & """"
                            End If
                        Else
                            '項目を文字列に変更する

                            strLineData &= """" & varItem & """"

                        End If

                        intCnt = intCnt + 1

                    Next

                    objSw.WriteLine(strLineData)

                    '値を初期化
                    strLineData = String.Empty

                Next

                'ファイルに出力
                objSw.Flush()

            Else
                Throw New Exception("CSVファイルの作成対象となるデータが存在しませんでした。")

            End If

            dtRec = Nothing

            Return True

        Catch ex As Exception
            ' Rethrows to the caller; any lines already written remain in the file after Finally
            ' closes it.
            Throw ex
        Finally
            ' Close runs on success and on failure alike, releasing the file handle; on success,
            ' the Flush above has already written the data.
            If objSw IsNot Nothing Then objSw.Close()
        End Try
    End Function

    ''' <summary>
    ''' CSVファイル削除（ファイルがある場合は削除）
    ''' </summary>
    ''' <param name="strDirName"></param>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Shared Function DeleteCSVFile(ByVal strDirName As String, ByVal strFileName As String) As Boolean

        ' Any failure, such as a locked or read-only file, is swallowed and reported only as
        ' False.
        Try

            Dim strFullPath As String = strDirName & "\" & strFileName


            'ファイルが存在する場合は削除
            Dim objFileInfo As New FileInfo(strFullPath)
            ' A missing file is not an error; the method returns True without doing anything.
            If objFileInfo.Exists = True Then

                objFileInfo.Delete()

            End If

            Return True

        Catch


            Return False

        End Try

    End Function
End Class
