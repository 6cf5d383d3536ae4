''' <summary>
''' Exercises the Registry helpers on keys under a test-only name. A written value reads back, a
''' deleted value reads as Nothing, and after DeleteSubKey the key is absent under SOFTWARE in
''' LocalMachine. Deleting a missing key, subkey or value raises no error and leaves other values in
''' place. Writing under LocalMachine normally needs administrator rights.
''' </summary>
Public Class RegistryTests

    <Fact>
    Public Sub SetGetDelete_UnderOwnKey()
        Registry.SetValue("BriviLiaCommonTests\Registry", "Name", "値", Microsoft.Win32.RegistryValueKind.String)
        Assert.Equal("値", Registry.GetValue("BriviLiaCommonTests\Registry", "Name"))

        Registry.DeleteValue("BriviLiaCommonTests\Registry", "Name")
        Assert.Null(Registry.GetValue("BriviLiaCommonTests\Registry", "Name"))

        Registry.DeleteSubKey("BriviLiaCommonTests", "Registry")
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\BriviLiaCommonTests\Registry"))
    End Sub

    <Fact>
    Public Sub Delete_OfMissingKeyOrValueDoesNothing()
        Registry.DeleteValue("BriviLiaCommonTests\NoSuchKey", "Name")
        Registry.DeleteSubKey("BriviLiaCommonTests\NoSuchKey", "Sub")
        Registry.SetValue("BriviLiaCommonTests\Missing", "Other", 1, Microsoft.Win32.RegistryValueKind.DWord)
        Registry.DeleteValue("BriviLiaCommonTests\Missing", "Name")
        Registry.DeleteSubKey("BriviLiaCommonTests", "NoSuchSub")
        Assert.Equal(1, Registry.GetValue("BriviLiaCommonTests\Missing", "Other"))
    End Sub

End Class
