Imports Inventor
Imports RibbonDemo = UI_RibbonEnv_Demo.UI_Ribbon_Demo.StandardAddInServer
Imports Xunit

Public Class RibbonEnvironmentDemoTests

    Private Shared ReadOnly Numbers As String() = {"One", "Two", "Three", "Four", "Five", "Six"}

    ''' <summary>
    ''' Buttons renders the panel's controls in panel order as "Name large" or "Name small", so one
    ''' string comparison checks the order of the controls and the icon size of each.
    ''' </summary>
    Private Shared Function Buttons(ByVal tab As RibbonTab) As String
        Return String.Join(", ", tab.RibbonPanels("RibbonUICommands").CommandControls.Select(
                           Function(c) c.ControlDefinition.DisplayName & If(c.UseLargeIcon, " large", " small")))
    End Function

    <Fact>
    Public Sub FirstLoadInRibbonStyleMakesDefinitionsCategoryEnvironmentAndTab()
        ' No Buttons check uses the icon sizes stored on the definitions; the large and small
        ' flags come from each control's UseLargeIcon.
        Dim app = FirstLoad(GetType(RibbonDemo))
        For Each number In Numbers
            Dim button = CType(app.CommandManager.ControlDefinitions("UIRibbonEnvSample" & number), ButtonDefinition)
            ' Joining the three values into one array lets a single assertion cover the name and
            ' both icon sizes: 16 and 32 pixels under the ribbon style.
            Assert.Equal({number, "16", "32"}, {button.DisplayName, CStr(Pixels(button.StandardIcon)), CStr(Pixels(button.LargeIcon))})
        Next
        Dim category = app.CommandManager.CommandCategories("UIRibbonEnvSampleCategory")
        Assert.Equal("Ribbon Environment UI Demo", category.DisplayName)
        ' The category must hold the definitions in the same order as Numbers, not just the same
        ' set.
        Assert.Equal(Numbers, category.Definitions.Select(Function(d) d.DisplayName))

        Dim environment = app.UserInterfaceManager.Environments("RibbonUIDemoEnvironment")
        Assert.Equal("Environment Sample", environment.DisplayName)
        Assert.Equal("RibbonUIDemoTab", environment.DefaultRibbonTab)
        Assert.Equal({"RibbonUIDemoTab"}, environment.AdditionalVisibleRibbonTabs)
        ' The demo environment is expected to disable shape-edit commands.
        Assert.Equal(CommandTypesEnum.kShapeEditCmdType, environment.DisabledCommandTypes)

        Dim tab = app.UserInterfaceManager.Ribbons("Assembly").RibbonTabs("RibbonUIDemoTab")
        Assert.Equal("Environment Sample", tab.DisplayName)
        Assert.Equal("Commands", tab.RibbonPanels("RibbonUICommands").DisplayName)
        ' Five comes before Four in the expected order, so the exact order of insertion in the
        ' panel is part of what this test pins down.
        Assert.Equal("One large, Two small, Three small, Five small, Four large, Six large", Buttons(tab))
    End Sub

    <Fact>
    Public Sub ClassicStyleOrLaterLoadMakesOnlyDefinitionsAndCategory()
        Dim classic = FirstLoad(GetType(RibbonDemo), InterfaceStyleEnum.kClassicInterface)
        ' Under the classic style the large icon of the same definition is expected to be 24
        ' pixels, where the ribbon style in the first test gives 32.
        Assert.Equal(24, Pixels(CType(classic.CommandManager.ControlDefinitions("UIRibbonEnvSampleOne"), ButtonDefinition).LargeIcon))
        Dim later As New Inventor.Application(InterfaceStyleEnum.kRibbonInterface)
        ' This second application loads the same assembly with False, the case the test name calls
        ' a later load.
        Program.LoadAddIns(later, GetType(RibbonDemo).Assembly, False)
        For Each app In {classic, later}
            Assert.Equal(6, app.CommandManager.CommandCategories("UIRibbonEnvSampleCategory").Definitions.Count)
            ' No environment is registered under the demo name, so the lookup is expected to throw
            ' instead of returning Nothing.
            Assert.Throws(Of ArgumentException)(Function() app.UserInterfaceManager.Environments("RibbonUIDemoEnvironment"))
            Assert.Empty(app.UserInterfaceManager.Ribbons("Assembly").RibbonTabs)
            ' Entering the assembly environment must still add no parallel environment, because in
            ' these cases no demo environment exists.
            Program.Run(app, "environment AMxAssemblyEnvironment")
            Assert.Equal(0, app.UserInterfaceManager.ParallelEnvironments.Count)
        Next
    End Sub

    <Fact>
    Public Sub EachButtonShowsItsOwnNumber()
        Dim app = FirstLoad(GetType(RibbonDemo))
        Dim shown = Boxes(Sub()
                              For Each number In Numbers
                                  Program.Run(app, "click UIRibbonEnvSample" & number)
                              Next
                          End Sub)
        ' Each click must give exactly one message, and the messages must come in click order,
        ' from "Button 1 executed" to "Button 6 executed".
        Assert.Equal(Enumerable.Range(1, 6).Select(Function(n) "Button " & n & " executed"), shown)
    End Sub

    <Fact>
    Public Sub OnlyTheAssemblyEnvironmentMakesTheDemoEnvironmentParallel()
        Dim app = FirstLoad(GetType(RibbonDemo))
        Dim ui = app.UserInterfaceManager
        Dim demo = ui.Environments("RibbonUIDemoEnvironment")
        ' This counts how often the demo environment appears in the 1-based ParallelEnvironments
        ' collection, so a duplicate entry would give 2 and fail the assertions.
        Dim parallel = Function() Enumerable.Range(1, ui.ParallelEnvironments.Count).Count(Function(i) ui.ParallelEnvironments(i) Is demo)

        ' An activate event raised with Before timing is expected to leave the parallel list
        ' unchanged.
        ui.UserInterfaceEvents.EnvironmentChange(ui.Environments("AMxAssemblyEnvironment"), EnvironmentStateEnum.kActivateEnvironment, EventTimingEnum.kBefore)
        Assert.Equal(0, parallel())
        Program.Run(app, "environment AMxAssemblyEnvironment kResumeEnvironment")
        Assert.Equal(1, parallel())
        ' Terminating the demo environment itself does not remove it from the parallel list; only
        ' suspending the assembly environment does.
        Program.Run(app, "environment RibbonUIDemoEnvironment kTerminateEnvironment")
        Assert.Equal(1, parallel())
        Program.Run(app, "environment AMxAssemblyEnvironment kSuspendEnvironment")
        Assert.Equal(0, parallel())
        Program.Run(app, "environment AMxAssemblyEnvironment")
        ' After the assembly environment and then the part environment are entered, the demo
        ' environment must not stay parallel.
        Program.Run(app, "environment PMxPartEnvironment")
        Assert.Equal(0, parallel())
    End Sub

    <Fact>
    Public Sub RibbonResetRebuildsEnvironmentTabAndPanelOnce()
        Dim app = FirstLoad(GetType(RibbonDemo))
        Dim ui = app.UserInterfaceManager
        Dim old = ui.Environments("RibbonUIDemoEnvironment")
        Program.Run(app, "environment AMxAssemblyEnvironment")
        Program.Run(app, "reset")

        Dim environment = ui.Environments("RibbonUIDemoEnvironment")
        ' The reset must produce a new environment object, not reuse the one created at load.
        Assert.NotSame(old, environment)
        ' Exactly one environment with a ClientId means the rebuild replaced the old one instead
        ' of adding a second.
        Assert.Single(ui.Environments.Cast(Of Environment)().Where(Function(e) e.ClientId IsNot Nothing))
        Assert.Equal("RibbonUIDemoTab", environment.DefaultRibbonTab)
        ' Because the assembly environment was entered before the reset, the rebuilt environment,
        ' and only it, must be the parallel one.
        Assert.Equal({environment}, Enumerable.Range(1, ui.ParallelEnvironments.Count).Select(Function(i) ui.ParallelEnvironments(i)))
        Dim tab = Assert.Single(ui.Ribbons("Assembly").RibbonTabs.Cast(Of RibbonTab)())
        Assert.Single(tab.RibbonPanels)
        Assert.Equal("One large, Two small, Three small, Five small, Four large, Six large", Buttons(tab))
    End Sub

End Class
