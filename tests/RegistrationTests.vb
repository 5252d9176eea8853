Imports Microsoft.Win32
Imports Xunit

Public Class RegistrationTests

    ''' <summary>
    ''' The same category key that LoadAddIns requires before it loads an add-in.
    ''' </summary>
    Private Const Category As String = "Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}"

    <Theory>
    <InlineData(GetType(UI_RibbonEnv_Demo.UI_Ribbon_Demo.StandardAddInServer), "{1B221AAD-CC83-42ed-B31C-2DA96BD72441}", "Ribbon Environment UI Demo", "12..")>
    <InlineData(GetType(NewClassAddIn.NewClassAddIn.StandardAddInServer), "{afd2c262-cfaf-464a-93d9-1a89afb22c90}", "NewClassAddIn", "13..")>
    <InlineData(GetType(AUAddin.ClassSample.StandardAddInServer), "{0355dba5-cb25-4caa-90a3-5df0f5d99de1}", "AU Sample Add-In", "13..")>
    Public Sub RegisterWritesTheAddInKeyAndUnregisterRemovesIt(ByVal addIn As Type, ByVal clsid As String, ByVal title As String, ByVal version As String)
        ' Register and Unregister are called as shared methods with the type, as CallMarked calls
        ' them.
        addIn.GetMethod("Register").Invoke(Nothing, {addIn})
        Using key = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid)
            Assert.Equal(title, key.GetValue(Nothing))
            Assert.NotNull(key.OpenSubKey(Category))
            Dim settings = key.OpenSubKey("Settings")
            ' Compared in order: AddInType must be Standard and LoadOnStartUp the string 1, which
            ' LoadAddIns checks.
            Assert.Equal({"Standard", "1", version}, {"AddInType", "LoadOnStartUp", "SupportedSoftwareVersionGreaterThan"}.Select(Function(n) settings.GetValue(n)))
            ' Version must be the number 0 rather than the string "0", because the values are
            ' compared as Object.
            Assert.Equal(Of Object)(0, settings.GetValue("Version"))
            Assert.NotEmpty(CStr(key.OpenSubKey("Description").GetValue(Nothing)))
        End Using

        addIn.GetMethod("Unregister").Invoke(Nothing, {addIn})
        Using key = Registry.ClassesRoot.OpenSubKey("CLSID\" & clsid)
            ' Unregister keeps the CLSID key with an empty default value and removes only the
            ' three subkeys.
            Assert.Equal("", key.GetValue(Nothing))
            For Each name In {Category, "Settings", "Description"}
                Assert.Null(key.OpenSubKey(name))
            Next
        End Using
    End Sub

End Class
