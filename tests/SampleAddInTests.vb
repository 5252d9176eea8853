Imports Inventor
Imports NewClass = NewClassAddIn.NewClassAddIn.StandardAddInServer
Imports AUSample = AUAddin.ClassSample.StandardAddInServer
Imports Xunit

' The two "Sample" add-ins, 002 and 003, each with its own code.
Public Class SampleAddInTests

    ''' <summary>
    ''' SampleButton checks the traits the two add-ins share and returns the definition so each test
    ''' can check its own extras.
    ''' </summary>
    Private Shared Function SampleButton(ByVal app As Inventor.Application, ByVal name As String) As ButtonDefinition
        Dim button = CType(app.CommandManager.ControlDefinitions(name), ButtonDefinition)
        Assert.Equal({"Sample", "kQueryOnlyCmdType"}, {button.DisplayName, button.Classification.ToString()})
        Return button
    End Function

    <Fact>
    Public Sub NewClassLoadAddsItsButtonAtTheFirstLoadOnlyAndShowsActivating()
        Dim shown As New List(Of String)
        ' Passing shown gathers the first load's messages into the same list that the second
        ' load's messages are added to.
        Dim app = FirstLoad(GetType(NewClass), shown:=shown)
        Dim button = SampleButton(app, "MySample")
        ' This add-in's button has no icons, unlike the other add-in's button, which has a
        ' 16-pixel standard icon.
        Assert.Null(button.StandardIcon)
        Assert.Null(button.LargeIcon)
        Assert.Equal({button}, app.UserInterfaceManager.CommandBars("PMxPartFeatureCmdBar").Controls)

        Dim later As New Inventor.Application(InterfaceStyleEnum.kRibbonInterface)
        shown.AddRange(Boxes(Sub() Program.LoadAddIns(later, GetType(NewClass).Assembly, False)))
        SampleButton(later, "MySample")
        ' The later load still defines the button but places no control on the part feature
        ' command bar.
        Assert.Empty(later.UserInterfaceManager.CommandBars("PMxPartFeatureCmdBar").Controls)
        ' One "Activating" message per load, the first load and the later one, gives two in total.
        Assert.Equal({"Activating", "Activating"}, shown)
    End Sub

    <Fact>
    Public Sub AUSampleLoadAddsItsButtonWithIconAtTheFirstLoadOnly()
        Dim app = FirstLoad(GetType(AUSample))
        Dim button = SampleButton(app, "AUSample")
        Assert.Equal({"This is the AU sample command", "AU Sample"}, {button.DescriptionText, button.TooltipText})
        Assert.Equal(16, Pixels(button.StandardIcon))
        Assert.Equal({button}, app.UserInterfaceManager.CommandBars("PMxPartFeatureCmdBar").Controls)

        Dim later As New Inventor.Application(InterfaceStyleEnum.kRibbonInterface)
        Program.LoadAddIns(later, GetType(AUSample).Assembly, False)
        SampleButton(later, "AUSample")
        Assert.Empty(later.UserInterfaceManager.CommandBars("PMxPartFeatureCmdBar").Controls)
    End Sub

    <Theory>
    <InlineData(GetType(NewClass), "MySample")>
    <InlineData(GetType(AUSample), "AUSample")>
    Public Sub SampleReportsOnTheActiveDocument(ByVal addIn As Type, ByVal command As String)
        Dim app = FirstLoad(addIn)
        ' report writes the given text to a file of the given name in the temp folder, opens it,
        ' clicks the command and returns the messages shown; each call overwrites that file.
        Dim report = Function(file As String, part As String)
                         file = IO.Path.Combine(IO.Path.GetTempPath(), file)
                         IO.File.WriteAllText(file, part)
                         Program.Run(app, "open " & file)
                         Return Boxes(Sub() Program.Run(app, "click " & command))
                     End Function

        ' The .iam extension alone makes the active document a non-part, whatever the text
        ' contains.
        Assert.Equal({"A part document must be active."}, report("sample.iam", "Sample 11778 False 3"))
        ' Neither "sample" nor "Sample1" counts as the feature "Sample", so the lookup is
        ' case-sensitive and needs an exact name.
        Assert.Equal({"The feature ""Sample"" does not exist."}, report("sample.ipt", "sample 11778 False 3" & vbLf & "Sample1 11778 False 3"))
        Assert.Equal({"Feature is not up to date."}, report("sample.ipt", "Sample 11779 False 3"))
        ' The report comes from the first "Sample" line, which is suppressed with 1 dimension; the
        ' second line is ignored.
        Assert.Equal({"The feature ""Sample"" is suppressed and has 1 dimensions."},
                     report("sample.ipt", "Sample 11784 True 1" & vbLf & "Sample 11779 False 3"))

        ' Pi is written with the "R" format in the invariant culture so it round-trips exactly
        ' whatever the culture of the test machine.
        Dim shown = report("sample.ipt", "Sample 11778 False 3 cylinder 0 0 " & Math.PI.ToString("R", Globalization.CultureInfo.InvariantCulture) & " 5")
        Assert.Equal("The feature ""Sample"" is not suppressed and has 3 dimensions.", shown(0))
        ' The prefix is cut off and each comma-separated component is rounded to 9 decimals, which
        ' absorbs floating-point error before the exact comparison.
        Dim normal = shown(1).Substring("The face normal is ".Length).Split(","c).Select(Function(x) Math.Round(Double.Parse(x), 9))
        Assert.Equal({0.0, 1.0, 0.0}, normal)
        ' Exactly two messages, the feature report and the face normal, are expected.
        Assert.Equal(2, shown.Count)
    End Sub

End Class
