Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Holds no members of its own; it only encloses the UnLha class, whose shared members wrap the
''' native unlha32.dll exports.
''' </summary>
Public Class Archiver

    '****************************************
    '* 機能概要・・・・ （LHA解凍用のDll）
    '*　　　　　
    '* 注リリース前作成
    '****************************************
    Public NotInheritable Class UnLha

        ''' <summary>
        ''' Private, so callers reach it only through the Version property below.
        ''' </summary>
        <DllImport("unlha32.dll")> _
        Private Shared Function UnlhaGetVersion() As UInt16
        End Function

        '/************************************************************************
        '*  Function name:UnlhaGetRunning
        '*  Descriptions : 解凍中かどうか調べます
        '*  Parameters   : None
        '*  Return value : 解凍中なら TRUE が返ります
        '*  Comments     :
        '*  History      :01/25/1996
        '************************************************************************/

        <DllImport("unlha32.dll")> _
       Private Shared Function UnlhaGetRunning() As Boolean
        End Function

        '/************************************************************************
        '*  Function name: UnlhaCheckArchive
        '*  Descriptions : アーカイブファイルの整合性
        '*                 (暗号の有無及びアーカイブの正否) がチェックされます
        '*  Parameters   : pszFilename   - アーカイブファイル名
        '*                 nMode         - 現在サポートされていません。必ず0にしてください
        '*  Return value : 暗号の有無及びアーカイブの正否にかかわらず TRUE が返ります
        '*  Comments     : 暗号の有無及びアーカイブの正否を知るためには
        '*                 UnlhaGetRunning()
        '*  History      :01/25/1996
        '************************************************************************/
        <DllImport("unlha32.dll")> _
    Private Shared Function UnlhaCheckArchive(ByVal pszFilename As String, ByVal nMode As Integer) As Boolean
        End Function

        '/************************************************************************
        '*  Function name: Unlha
        '*  Descriptions : 解凍する
        '*  Parameters   : hwnd          - 親ウィンドウのハンドル
        '*                 pszCmdLine    - コマンドラインを設定します
        '*                 pszOutput     - 出力バッファを設定します
        '*                 cchSize       - 出力バッファのサイズを設定します
        '*                                 バッファーが0のとき メッセージボックスが表示
        '*                                 バッファーに設定されているとき その内容を表示
        '*  Return value : 成功したときは 0 が返ります
        '************************************************************************/
        <DllImport("unlha32.dll", EntryPoint:="Unlha")> _
         Private Shared Function UnlhaExtract(ByVal hwnd As Integer, ByVal pszCmdLine As String, ByVal pszOutput As String, ByVal cchSize As Integer) As Integer
        End Function


        Public Shared ReadOnly Property Version() As UInt16
            Get
                Try
                    Return UnlhaGetVersion()
                Catch
                    ' The original exception is dropped here, so callers see only this message
                    ' whether the DLL failed to load or the call itself failed.
                    Throw New Exception("解凍Dllのバージョンの取得に失敗しました。")
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Runs three steps in order before extracting: the archive check, the busy check, then
        ''' target folder creation. It returns False only when the DLL call returns non-zero; every
        ''' earlier failure is raised as an exception instead.
        ''' </summary>
        Public Shared Function Extract(ByVal sourceFile As String, ByVal targetDirectory As String) As Boolean

            Try

                '解凍前に圧縮ファイルの整合性をチェックする。
                If UnlhaCheckArchive(sourceFile, 0) = False Then
                    ' A False from the check stops here, before the target folder is created, so a
                    ' rejected archive leaves nothing new on disk.
                    Throw New Exception("圧縮ファイルに問題があるため、解凍することが出来ません。" & vbCrLf & _
                                    "圧縮ファイルが遍歴していないか確認してください。")
                End If

                Dim res As Integer

                '解凍中かどうか調べます
                If UnlhaGetRunning() Then
                    '解凍中なら、エラー
                    Throw New Exception("他で解凍中です。")
                End If

                '解凍先のフォルダが存在しない場合は作成
                Dim objDirInfo As New System.IO.DirectoryInfo(targetDirectory)
                If objDirInfo.Exists = False Then
                    ' Create also makes any missing parent folders, so a nested target path works
                    ' in one call.
                    objDirInfo.Create()
                End If

                ' Both paths are wrapped in double quotes so spaces survive: for source
                ' C:\in\a.lzh and target C:\out the command line becomes x:"C:\in\a.lzh" "C:\out"
                ' -y. Window handle 0 and a Nothing buffer with size 0 are passed.
                res = UnlhaExtract(0, String.Format("x:{0} {1} -y", """" & sourceFile & """", """" & targetDirectory & """"), Nothing, Nothing)
                '第2引数の頭に付けている x は解凍、v は一覧表示、d は削除
                '0以外は解凍の失敗
                If res <> 0 Then Return False

            Catch ex As Exception
                ' Rethrows whatever the checks or the DLL raised, so callers must handle
                ' exceptions as well as a False result.
                Throw ex
            End Try

            ' Reached only when the DLL call returned 0.
            Return True

        End Function

    End Class

End Class
