''' <summary>
''' Holds the product's setup and licensing state in shared fields and mirrors it to values under
''' SOFTWARE\company\product through Registry, with the product code and license key passed through
''' EncryptDecrypt using the pass given to InfoInit. InfoInit must run first: it sets the subkey
''' path that every regGet and regSet method uses, loads or creates the install date and product
''' code, and decides whether the stored license key is a trial end date or a real key. SetSetupInfo
''' writes the fields back, GetSetupInfo reloads them, and chkLicense compares a key with one
''' rebuilt by CreateLicense.
''' </summary>
Public Class SetupInfo

    Private Shared _createSubKey As String = String.Empty     'レジストリキー
    Private Shared _company As String = String.Empty                          'VS登録時の指定会社
    Private Shared _title As String = String.Empty                            'VS登録時の指定Title
    Private Shared _productName As String = String.Empty                       'VS登録時の指定製品名
    Private Shared _version As Version = Nothing                  'バージョン
    Private Shared _appPath As String = String.Empty                          '本システムのインストールパス
    Private Shared _InstallDate As DateTime = Nothing             'インストール日時
    Private Shared _productCode As String = String.Empty                      'プロダクトコード
    Private Shared _licenseKey As String = String.Empty                       'ライセンスキー（製品に同梱されているメディアに記載されている）
    Private Shared _licenseBaseKey As String = String.Empty                   'ライセンス生成用ベースKey
    Private Shared _userName As String = String.Empty                         '登録ユーザー
    Private Shared _license As Long = 0             'ライセンス
    Private Shared _trialTempDays As Long = -1
    ''' <summary>
    ''' Trial end date as text, or empty once a real key is known. chkLicense counts the remaining
    ''' days from it, and regSetLicenseKey stores it in place of an empty _licenseKey.
    ''' </summary>
    Private Shared _trialLicKeyTemp As String = String.Empty
    ''' <summary>
    ''' Pass for the EncryptDecrypt calls on the ProductCode and LicenseKey values, and the
    ''' first-step key in CreateLicense. Only InfoInit sets it.
    ''' </summary>
    Private Shared _encPass As String = String.Empty
    Public Shared Sub InfoInit(ByVal strEncPass As String, ByVal strProduct As String, ByVal lngTrial As Long)
        _company = My.Application.Info.CompanyName
        _title = My.Application.Info.Title
        _productName = My.Application.Info.ProductName
        _version = My.Application.Info.Version
        _appPath = My.Application.Info.DirectoryPath
        _encPass = strEncPass
        _trialTempDays = lngTrial
        _createSubKey = _company & "\" & _productName                   '登録情報をセット
        _InstallDate = regGetInstallDate()

        ' regGetInstallDate passes DateTime.MinValue as its fallback and returns Nothing on any
        ' error, which for a DateTime is the same value. Comparing with Nothing tests for that
        ' value, so a missing or unreadable date starts the install date at the current time.
        If _InstallDate = Nothing Then
            _InstallDate = Now
        End If
        _productCode = regGetProductCode()

        ' regGetProductCode reports a missing value and a failed decryption alike as empty, and
        ' either case gets a new code here. It depends only on the install date and strProduct,
        ' and it reaches the registry only when SetSetupInfo runs.
        If _productCode = String.Empty Then
            _productCode = CreateProductCode(_InstallDate, strProduct)
        End If

        _licenseBaseKey = regGetLicBaseKey()
        Dim strLicenseKey As String = regGetLicenseKey()


        ' The LicenseKey value holds either a trial end date or a real key, because
        ' regSetLicenseKey stores the trial date when no key exists. A value that parses as a date
        ' is therefore taken as the deadline and leaves _licenseKey untouched. For example, with
        ' no stored value and lngTrial 30, the deadline is the install date plus 30 days in
        ' yyyy/MM/dd form.
        If IsDate(strLicenseKey) Then
            _trialLicKeyTemp = strLicenseKey
        ElseIf strLicenseKey = String.Empty Then
            _trialLicKeyTemp = DateAdd(DateInterval.Day, lngTrial, _InstallDate).ToString("yyyy/MM/dd")
            _licenseKey = String.Empty
        Else
            _trialLicKeyTemp = String.Empty
            _licenseKey = strLicenseKey
        End If

        _userName = regGetUserName()
        ' Comes last because chkLicense needs _productCode, _licenseBaseKey, _trialLicKeyTemp and
        ' _licenseKey already set.
        _license = chkLicense()
    End Sub

    Public Shared Property CreateSubKey As String
        Get
            Return _createSubKey
        End Get
        Set(value As String)
            _createSubKey = value
        End Set
    End Property

    Public Shared ReadOnly Property InstallDate As DateTime
        Get
            Return _InstallDate
        End Get
    End Property

    Public Shared ReadOnly Property ProductCode As String
        Get
            Return _productCode
        End Get
    End Property

    ''' <summary>
    ''' レジストリから取得したライセンスキーの設定及び取得を行う
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property LicenseKey As String
        Get
            Return _licenseKey
        End Get
        Set(value As String)
            _licenseKey = value
        End Set
    End Property

    ''' <summary>
    ''' ライセンス生成用ベースKeyへのアクセサ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property LicBaseKey As String
        Get
            Return _licenseBaseKey
        End Get
        Set(value As String)
            _licenseBaseKey = value
        End Set
    End Property

    ''' <summary>
    ''' ユーザー名へのアクセサ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property UserName As String
        Get
            Return _userName
        End Get
        Set(value As String)
            _userName = value
        End Set
    End Property

    ''' <summary>
    ''' ライセンス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property License As Integer
        Get
            ' The Long field is narrowed to Integer here, so a value outside Integer range would
            ' throw OverflowException.
            Return _license
        End Get
        Set(value As Integer)
            _license = value
        End Set
    End Property

    ''' <summary>
    ''' レジストリにセットアップ情報を登録する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SetSetupInfo()
        '既に入力されていれば上書きしない
        regSetInstallDate()
        ' regSetInstallDate through regSetProductCode keep any value already stored. The last
        ' three calls pass True, so the license key, base key and user name are always overwritten
        ' with the current fields.
        regSetVersion()
        regSetInstallPath()
        regSetProductCode()
        regSetLicenseKey(True)
        regSetLicBaseKey(True)
        regSetUserName(True)
    End Sub

    ''' <summary>
    ''' レジストリから取得し、インスタンス変数にセットする
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub GetSetupInfo()
        ' Unlike InfoInit, this puts a stored trial date into _licenseKey as it stands, and it
        ' recomputes neither _trialLicKeyTemp nor _license.
        _InstallDate = regGetInstallDate()
        _version = regGetVersion()
        _appPath = regGetInstallPath()
        _productCode = regGetProductCode()
        _licenseKey = regGetLicenseKey()
        _licenseBaseKey = regGetLicBaseKey()
        _userName = regGetUserName()
    End Sub

    ''' <summary>
    ''' レジストリにセットアップ時のバージョン情報を取得・登録する。<br/>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function regGetVersion() As Version
        Dim strWk As String = String.Empty
        Dim objWk As Version = Nothing

        Try
            'レジストリからバージョン取得
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "VERSION"), String.Empty)          '取得

            'レジストリに無ければ
            If strWk = String.Empty Then
                'nullを返す
                objWk = Nothing
            Else                                                            'レジストリに登録があれば　VersionInfoを作成してそれを返す
                'VersionInfoを作成して　それを返す
                objWk = New Version(strWk)
            End If
        Catch ex As Exception
            ' Any failure is rethrown, including a stored string that New Version rejects.
            objWk = Nothing
            Throw ex
        End Try

        Return objWk
    End Function
    Public Shared Sub regSetVersion(Optional ByVal bolRewrite As Boolean = False)
        ' Or does not short-circuit, so the stored version is read even when bolRewrite is True. A
        ' malformed stored value makes this method throw in both modes.
        Try
            '指定項目チェック
            If _version Is Nothing Then Throw New Exception("バージョンが指定されていません。")

            '既に入力されていれば上書きしない
            If bolRewrite Or regGetVersion() Is Nothing Then Registry.SetValue(_createSubKey, "VERSION", _version.ToString, Win32.RegistryValueKind.String)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' レジストリにセットアップ時のパス情報を取得・登録する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function regGetInstallPath() As String
        Dim strWk As String = String.Empty
        Try
            'レジストリからパス取得
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "Path"), String.Empty) '取得
        Catch ex As Exception
            strWk = String.Empty
            Throw ex
        End Try

        'パスを返す
        Return strWk
    End Function
    Public Shared Sub regSetInstallPath(Optional ByVal bolRewrite As Boolean = False)
        ' An empty stored Path counts as missing and is written even without bolRewrite.
        Try
            '指定項目チェック
            If _appPath Is Nothing Then Throw New Exception("パスが指定されていません。")       'エラー発生

            '既に入力されていれば上書きしない

            If bolRewrite Or regGetInstallPath() = String.Empty Then Registry.SetValue(_createSubKey, "Path", _appPath, Win32.RegistryValueKind.String)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' レジストリからインストール年月を取得（設定）する。
    ''' </summary>
    ''' <remarks>取得（設定）項目と構造は右記のとおり－【strCreateSubKey】 InstallDate:DWORD</remarks>
    Public Shared Function regGetInstallDate() As DateTime
        Dim dateWk As System.DateTime = Nothing

        Try
            'レジストリから取得
            dateWk = Cast.ToDate(Registry.GetValue(_createSubKey, "InstallDate"), DateTime.MinValue)            '取得    

        Catch ex As Exception
            ' Errors are swallowed here, unlike in the version and path readers, so InfoInit can
            ' fall back to the current time.
            dateWk = Nothing
        End Try
        'インストールDateを返す
        Return dateWk
    End Function

    ''' <summary>
    ''' レジストリにインストール年月日を登録する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub regSetInstallDate(Optional ByVal bolRewrite As Boolean = False)
        ' The date is saved as REG_SZ text from DateTime.ToString in the current culture's format,
        ' and it is read back through Cast.ToDate.
        Try
            '指定項目チェック
            If _InstallDate = Nothing Then Throw New Exception("インストール年月日が指定されていません。")         'エラー発生

            '既に入力されていれば上書きしない
            If bolRewrite Or regGetInstallDate() = Nothing Then Registry.SetValue(_createSubKey, "InstallDate", _InstallDate.ToString, _
                                          Win32.RegistryValueKind.String)


        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' レジストリからプロダクトコードを取得する。
    ''' </summary>
    ''' <returns>プロダクトコード</returns>
    ''' <remarks></remarks>
    Public Shared Function regGetProductCode() As String
        Dim strWk As String = String.Empty

        Try
            'レジストリから取得
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "ProductCode"), String.Empty)        '取得

            ' Only a non-empty value is decrypted with _encPass. Any exception, including a failed
            ' decryption, is caught below and reported as an empty code, which regSetProductCode
            ' treats as absent and overwrites.
            If strWk <> String.Empty Then
                'DECODE
                strWk = EncryptDecrypt.DecryptString(strWk, _encPass)
            End If

        Catch ex As Exception
            strWk = String.Empty
        End Try

        'プロダクトコードを返す
        Return strWk
    End Function
    ''' <summary>
    ''' レジストリにプロダクトコードを登録する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub regSetProductCode(Optional ByVal bolRewrite As Boolean = False)

        Dim strWk As String

        ' Throws until a code exists, so InfoInit must have run first.
        Try
            '指定項目チェック
            If _productCode = String.Empty Then Throw New Exception("インストール年月日が指定されていません。")

            '既に入力されていれば上書きしない
            If bolRewrite Or regGetProductCode() = String.Empty Then
                'Encode
                strWk = EncryptDecrypt.EncryptString(_productCode, _encPass, False)
                Registry.SetValue(_createSubKey, "ProductCode", _
                  strWk, Win32.RegistryValueKind.String)
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' レジストリからライセンスキーを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function regGetLicenseKey() As String
        Dim strWk As String = String.Empty
        Try
            'レジストリから取得
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "LicenseKey"), String.Empty)        '取得

            If strWk <> String.Empty Then
                'DECODE
                strWk = EncryptDecrypt.DecryptString(strWk, _encPass)
            End If


        Catch ex As Exception
            strWk = String.Empty
        End Try
        Return strWk
    End Function
    ''' <summary>
    ''' レジストリにライセンスキーを設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub regSetLicenseKey(Optional ByVal bolRewrite As Boolean = False)
        Try
            '既に入力されていれば上書きしない
            If bolRewrite Or regGetLicenseKey() = String.Empty Then
                'Encode

                Dim strWk As String
                ' A real key takes priority. Without one, the trial end date text from InfoInit is
                ' stored, and that is what InfoInit recognises as a date on the next start.
                If _licenseKey <> String.Empty Then
                    strWk = _licenseKey
                Else
                    strWk = _trialLicKeyTemp
                End If

                strWk = EncryptDecrypt.EncryptString(strWk, _encPass, False)
                Registry.SetValue(_createSubKey, "LicenseKey", strWk, Win32.RegistryValueKind.String)
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' レジストリからライセンス生成用ベースKeyを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function regGetLicBaseKey() As String
        Dim strWk As String = String.Empty

        ' Unlike the product code and license key, the base key is stored and read without
        ' encryption.
        Try
            'レジストリから取得
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "LicBaseKey"), String.Empty)        '取得

        Catch ex As Exception
            strWk = String.Empty
        End Try
        Return strWk
    End Function

    ''' <summary>
    ''' レジストリにライセンス生成用ベースKeyを登録する。
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub regSetLicBaseKey(Optional ByVal bolRewrite As Boolean = False)
        ' _licenseBaseKey starts as String.Empty, so this check fails only when the LicBaseKey
        ' setter was given Nothing. An empty key passes and is written.
        Try
            '指定項目チェック
            If _licenseBaseKey Is Nothing Then Throw New Exception("ライセンス生成用ベースKeyが指定されていません。")

            '既に入力されていれば上書きしない
            If bolRewrite Or regGetLicBaseKey() = String.Empty Then
                Registry.SetValue(_createSubKey, "LicBaseKey", _
                                _licenseBaseKey, Win32.RegistryValueKind.String)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Shared Function regGetUserName() As String
        Dim strWk As String = String.Empty
        Try
            strWk = Cast.ToString(Registry.GetValue(_createSubKey, "User"), String.Empty)        '取得
        Catch ex As Exception
            strWk = String.Empty
        End Try
        Return strWk
    End Function

    ''' <summary>
    ''' レジストリにユーザー名を設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub regSetUserName(Optional ByVal bolRewrite As Boolean = False)
        Try
            '指定項目チェック
            If _userName Is Nothing Then Throw New Exception("ユーザーが指定されていません。")

            '既に入力されていれば上書きしない


            If bolRewrite Or regGetUserName() = String.Empty Then
                Registry.SetValue(_createSubKey, "User", _
                                _userName, _
                                Win32.RegistryValueKind.String)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub



    ''' <summary>
    ''' 保持されているライセンスの確認
    ''' </summary>
    ''' <returns>体験期間中・・・残日数,-1・・・ライセンスあり,-2・・・ライセンス無し・エラー</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function chkLicense() As Long
        Return chkLicense(_licenseKey)
    End Function
    ''' <summary>
    ''' ライセンスキーを入力された型に合えば現在のプロダクトコードと比較し一致が取れた場合-1を返す
    ''' </summary>
    ''' <param name="strLicenseKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function chkLicense(ByVal strLicenseKey As String) As Long
        ' -2 is kept when the key is neither empty with a trial date nor equal to the rebuilt key.
        ' It is also the result when anything throws, for example CreateLicense on a short cipher
        ' text.
        Dim lngChkLicense As Long = -2

        Try
            ' An empty key with a parsable trial date returns the DateDiff in whole days from
            ' today to that date: 10 days before the deadline gives 10, the deadline itself gives
            ' 0, and later days give a negative count.
            If strLicenseKey = String.Empty And IsDate(_trialLicKeyTemp) Then
                lngChkLicense = DateDiff(DateInterval.Day, _
                                Now.Date, _
                                CDate(_trialLicKeyTemp), _
                                FirstDayOfWeek.Sunday, _
                                FirstWeekOfYear.Jan1)
            Else
                'ライセンスキーの判定
                If strLicenseKey = CreateLicense(_productCode, _licenseBaseKey, _encPass) Then
                    ' The key must equal, dashes included, the string rebuilt from this install's
                    ' product code, base key and _encPass.
                    lngChkLicense = -1
                End If
            End If

        Catch ex As Exception
            lngChkLicense = -2
        End Try

        Return lngChkLicense
    End Function
    ''' <summary>
    ''' プロダクトコード作成
    ''' </summary>
    ''' <param name="dateWk"></param>
    ''' <param name="strProduct"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateProductCode(ByVal dateWk As DateTime, ByVal strProduct As String) As String

        Dim strProductCode As String = String.Empty   'プロダクトコード
        Dim lngWK01 As Long     '関数でキャストすると値が変わるので 変数に値を持って計算を行う。
        Dim lngWK02 As Long     '関数でキャストすると値が変わるので 変数に値を持って計算を行う。
        Dim strWK As String
        Try

            '製品名の頭文字5字
            If strProduct.Length > 5 Then strProduct = strProduct.Substring(0, 5)

            'Binary変換
            strWK = (CLng(Math.Abs(dateWk.ToBinary)) - 178504).ToString
            ' The install moment's ToBinary value, made positive and offset, is cut into its first
            ' 8 digits (right-padded with zeros) and its last 7 digits. For example, strWK
            ' "1234567890" gives 12345678 and 4567890, a difference of 7777788. The 0000-0000
            ' format turns that into "0777-7788", so the product "ABCDEFG" (cut to five
            ' characters) yields "ABCDE-0777-7788".
            lngWK01 = CLng(strWK.PadRight(8, "0"c).Substring(0, 8)) '8桁
            lngWK02 = CLng(strWK.PadRight(7, "0"c).Substring(strWK.PadRight(7, "0"c).Length - 7, 7)) '7桁
            strProductCode = CStr(strProduct) & "-" & (lngWK01 - lngWK02).ToString(String.Empty.PadLeft(4, "0"c) & "-" & String.Empty.PadLeft(4, "0"c))

        Catch ex As Exception
            strProductCode = String.Empty
            Throw ex
        End Try

        Return strProductCode

    End Function

    ''' <summary>
    ''' ライセンス作成
    ''' </summary>
    ''' <param name="strEncPass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateLicense(ByVal strProductCode As String, ByVal strBaseKey As String, ByVal strEncPass As String) As String
        Dim strLicense As String = String.Empty   'ライセンスキー

        ' The base key is encrypted with strEncPass, and that result becomes the key for
        ' encrypting the product code. The first 20 characters of the output are then grouped as
        ' five blocks of four joined by dashes. Output shorter than 20 characters makes Substring
        ' throw, and that exception is rethrown.
        Try
            '暗号化されたBaseKey生成
            If strEncPass = String.Empty Then
                ' With no pass, the base key itself becomes the key for the second encryption.
                strLicense = strBaseKey
            Else
                strLicense = EncryptDecrypt.EncryptString(strBaseKey, strEncPass, False)
            End If

            'プロダクトコードを暗号化
            strLicense = EncryptDecrypt.EncryptString(strProductCode, strLicense, True)

            'ライセンスキーをセット
            strLicense = strLicense.Substring(0, 4) & "-" & strLicense.Substring(4, 4) & "-" & strLicense.Substring(8, 4) & "-" & strLicense.Substring(12, 4) & "-" & strLicense.Substring(16, 4)
        Catch ex As Exception
            strLicense = String.Empty
            Throw ex
        End Try

        Return strLicense
    End Function

End Class
