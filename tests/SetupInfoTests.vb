Imports System.Text.RegularExpressions

Public Class SetupInfoTests

    ''' <summary>
    ''' Every InfoInit uses the same passphrase, so values stored by one run can be read by the
    ''' next.
    ''' </summary>
    Private Const ENC_PASS As String = "pass"

    ''' <summary>
    ''' 登録情報のない状態で初期化する（キーはInfoInitが決めるので一度初期化してから消す）
    ''' </summary>
    Private Shared Sub InfoInitOnEmptyRegistry()
        SetupInfo.InfoInit(ENC_PASS, "ABCDEFG", 30)
        ' CreateSubKey is split at the backslash, and only the first two parts are used, as the
        ' parent key and the subkey removed from it.
        Dim strKeys() As String = SetupInfo.CreateSubKey.Split("\"c)
        Registry.DeleteSubKey(strKeys(0), strKeys(1))
        SetupInfo.InfoInit(ENC_PASS, "ABCDEFG", 30)
    End Sub

    <Fact>
    Public Sub InfoInit_StartsTrialOnEmptyRegistry()
        InfoInitOnEmptyRegistry()
        ' On a fresh install the full 30 days remain, and the product code is the first five
        ' letters of "ABCDEFG" followed by two groups of four digits.
        Assert.Equal(30, SetupInfo.License)
        Assert.Matches(New Regex("^ABCDE-\d{4}-\d{4}$"), SetupInfo.ProductCode)
    End Sub

    <Fact>
    Public Sub SetSetupInfo_StoresWhatGetSetupInfoReads()
        InfoInitOnEmptyRegistry()
        Dim strProductCode As String = SetupInfo.ProductCode
        ' The expected stored value is the install date plus the 30 trial days in yyyy/MM/dd form.
        Dim strTrialDate As String = SetupInfo.InstallDate.AddDays(30).ToString("yyyy/MM/dd")
        SetupInfo.UserName = "利用者"
        SetupInfo.SetSetupInfo()

        ' 次の起動：保存された試用期限が使われ、製品名が違っても保存済みのプロダクトコードが読まれる
        SetupInfo.InfoInit(ENC_PASS, "OTHER", 99)
        Assert.Equal(strProductCode, SetupInfo.ProductCode)
        Assert.Equal(30, SetupInfo.License)

        ' UserName is cleared first so the assertion below proves that GetSetupInfo reloaded it.
        SetupInfo.UserName = String.Empty
        SetupInfo.GetSetupInfo()
        Assert.Equal(strProductCode, SetupInfo.ProductCode)
        Assert.Equal(strTrialDate, SetupInfo.LicenseKey)
        Assert.Equal("利用者", SetupInfo.UserName)
    End Sub

    <Fact>
    Public Sub License_RejectsWrongKeys()
        InfoInitOnEmptyRegistry()
        ' A key of the right shape that does not match gives -2.
        Assert.Equal(-2, SetupInfo.chkLicense("AAAA-BBBB-CCCC-DDDD-EEEE"))

        ' 日付でない保存値はライセンスキーとして判定される
        SetupInfo.LicenseKey = "WRONG-KEY"
        SetupInfo.SetSetupInfo()
        SetupInfo.InfoInit(ENC_PASS, "ABCDEFG", 30)
        Assert.Equal(-2, SetupInfo.License)
    End Sub

    <Fact>
    Public Sub CreateLicense_GivesFiveGroupsOfFour()
        ' The result is five groups of four capital letters or digits, joined by hyphens.
        Assert.Matches(New Regex("^[A-Z0-9]{4}(-[A-Z0-9]{4}){4}$"), SetupInfo.CreateLicense("ABCDE-0000-0000", "BASE", ENC_PASS))
    End Sub

End Class
