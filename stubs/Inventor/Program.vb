' A stand-in for Inventor's program, not the real one. It registers and loads add-ins as the
' host does, then reads typed commands that fire their buttons and events:
'   mono Inventor.exe [--classic] [--unregister] ADDIN.dll...
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Public Module Program

    Private Const AddInCategory As String = "Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}"

    ' The add-ins' folders, where the assemblies they use are found.
    Private ReadOnly AddInFolders As New HashSet(Of String)

    Public Function Main(ByVal args() As String) As Integer
        Dim style = If(args.Contains("--classic"), InterfaceStyleEnum.kClassicInterface, InterfaceStyleEnum.kRibbonInterface)
        Dim unregister = args.Contains("--unregister")
        Dim app As New Application(style)
        Dim servers As New List(Of ApplicationAddInServer)
        For Each path In args.Where(Function(a) Not a.StartsWith("--"))
            servers.AddRange(LoadAddIns(app, Assembly.LoadFrom(path), unregister))
        Next
        If unregister Then Return 0

        Dim line = Console.ReadLine()
        Do Until line Is Nothing OrElse line.Trim() = "quit"
            Try
                Run(app, line)
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
            End Try
            line = Console.ReadLine()
        Loop
        For Each server In servers
            Try
                server.Deactivate()
            Catch ex As Exception
                Console.WriteLine("Deactivate: " & ex.Message)
            End Try
        Next
        Return 0
    End Function

    ' Registers each add-in class of the assembly, as registering the dll does, then loads it where
    ' its key asks to be loaded at the start. firstTime is True where the key had no Settings
    ' before this registration. With unregister it only unregisters them.
    Public Function LoadAddIns(ByVal app As Application, ByVal addIn As Assembly, ByVal unregister As Boolean) As List(Of ApplicationAddInServer)
        Dim loaded As New List(Of ApplicationAddInServer)
        If AddInFolders.Count = 0 Then AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf FromAddInFolders
        AddInFolders.Add(IO.Path.GetDirectoryName(addIn.Location))
        ' Only add-ins registered under CLSID in the registry are found here; Inventor also loads
        ' add-ins described by .addin manifest files, which this stub does not read.
        For Each t In addIn.GetExportedTypes().Where(Function(x) x.IsClass AndAlso GetType(ApplicationAddInServer).IsAssignableFrom(x))
            Dim clsid = "CLSID\{" & CType(t.GetCustomAttributes(GetType(GuidAttribute), False)(0), GuidAttribute).Value & "}"
            If unregister Then
                CallMarked(t, GetType(ComUnregisterFunctionAttribute))
                Console.WriteLine("Unregistered " & t.FullName)
                Continue For
            End If
            Dim firstTime = Registry.ClassesRoot.OpenSubKey(clsid & "\Settings") Is Nothing
            CallMarked(t, GetType(ComRegisterFunctionAttribute))
            Using key = Registry.ClassesRoot.OpenSubKey(clsid)
                ' Only the category key and LoadOnStartUp decide the load here; settings such as
                ' SupportedSoftwareVersionGreaterThan, which Inventor checks against its own
                ' version, are ignored.
                If key?.OpenSubKey(AddInCategory) Is Nothing OrElse CStr(key.OpenSubKey("Settings")?.GetValue("LoadOnStartUp")) <> "1" Then
                    Continue For
                End If
                Console.WriteLine("Loading " & CStr(key.GetValue(Nothing)) & ": " & CStr(key.OpenSubKey("Description")?.GetValue(Nothing)))
            End Using
            Dim server = CType(Activator.CreateInstance(t), ApplicationAddInServer)
            server.Activate(New ApplicationAddInSite(app), firstTime)
            loaded.Add(server)
        Next
        Return loaded
    End Function

    Private Function FromAddInFolders(ByVal sender As Object, ByVal e As ResolveEventArgs) As Assembly
        For Each folder In AddInFolders
            Dim file = IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
            If IO.File.Exists(file) Then Return Assembly.LoadFrom(file)
        Next
        Return Nothing
    End Function

    Private Sub CallMarked(ByVal t As Type, ByVal marker As Type)
        t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static) _
            .First(Function(m) m.IsDefined(marker, False)).Invoke(Nothing, {t})
    End Sub

    ' Carries out one typed command. An unknown command or name throws.
    Public Sub Run(ByVal app As Application, ByVal line As String)
        Dim words() = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        If words.Length = 0 Then Return
        Dim ui = app.UserInterfaceManager
        Select Case words(0)
            Case "click"
                CType(app.CommandManager.ControlDefinitions(words(1)), ButtonDefinition).Execute()
            Case "environment"
                Dim environment = ui.Environments(words(1))
                Dim state = EnvironmentStateEnum.kActivateEnvironment
                If words.Length > 2 Then state = CType([Enum].Parse(GetType(EnvironmentStateEnum), words(2)), EnvironmentStateEnum)
                ui.UserInterfaceEvents.EnvironmentChange(environment, state, EventTimingEnum.kBefore)
                If state = EnvironmentStateEnum.kActivateEnvironment OrElse state = EnvironmentStateEnum.kResumeEnvironment Then
                    ui.ActiveEnvironment = environment
                End If
                ui.UserInterfaceEvents.EnvironmentChange(environment, state, EventTimingEnum.kAfter)
            Case "reset"
                For Each ribbon As Ribbon In ui.Ribbons
                    ribbon.RibbonTabs.List.RemoveAll(Function(tab) tab.ClientId IsNot Nothing)
                Next
                ui.UserInterfaceEvents.ResetRibbonInterface()
            Case "open"
                Dim file = line.Trim().Substring(words(0).Length).Trim()
                If file.EndsWith(".ipt", StringComparison.OrdinalIgnoreCase) Then
                    app.ActiveDocument = New PartDocument(file)
                Else
                    app.ActiveDocument = New Document
                End If
            Case "ui"
                PrintUserInterface(app)
            Case Else
                Throw New ArgumentException("Unknown command: " & words(0))
        End Select
    End Sub

    ' Prints what the add-ins added to the user interface.
    Private Sub PrintUserInterface(ByVal app As Application)
        Dim ui = app.UserInterfaceManager
        For Each category As CommandCategory In app.CommandManager.CommandCategories
            Console.WriteLine("Category " & category.DisplayName & ": " &
                              String.Join(", ", category.Definitions.Select(Function(d) d.InternalName)))
        Next
        For Each button In app.CommandManager.ControlDefinitions.OfType(Of ButtonDefinition)()
            Console.WriteLine("Button " & button.DisplayName & " (" & button.InternalName & "): small icon " &
                              Pixels(button.StandardIcon) & ", large icon " & Pixels(button.LargeIcon))
        Next
        For Each environment As Environment In ui.Environments
            If environment.ClientId Is Nothing Then Continue For
            Console.WriteLine("Environment " & environment.DisplayName & " (" & environment.InternalName &
                              "): default tab " & environment.DefaultRibbonTab &
                              ", visible tabs " & String.Join(", ", environment.AdditionalVisibleRibbonTabs) &
                              ", disabled " & environment.DisabledCommandTypes.ToString() &
                              ", parallel " & ui.ParallelEnvironments.List.Contains(environment).ToString())
        Next
        For Each ribbon As Ribbon In ui.Ribbons
            For Each tab As RibbonTab In ribbon.RibbonTabs
                Console.WriteLine("Ribbon " & ribbon.InternalName & ", tab " & tab.DisplayName & " (" & tab.InternalName & ")")
                For Each panel As RibbonPanel In tab.RibbonPanels
                    Console.WriteLine("  panel " & panel.DisplayName & ": " & String.Join(", ", panel.CommandControls.Select(
                        Function(c) c.ControlDefinition.InternalName & If(c.UseLargeIcon, " (large)", " (small)"))))
                Next
            Next
        Next
        For Each bar As CommandBar In ui.CommandBars
            Console.WriteLine("Command bar " & bar.InternalName & ": " & String.Join(", ", bar.Controls.Select(Function(d) d.InternalName)))
        Next
    End Sub

    ' An OLE picture's size is in HIMETRIC: 2540 make an inch, which holds 96 pixels.
    Private Function Pixels(ByVal icon As Object) As String
        If icon Is Nothing Then Return "none"
        Dim picture = CType(icon, stdole.IPictureDisp)
        Return Math.Round(picture.Width * 96 / 2540).ToString() & "x" & Math.Round(picture.Height * 96 / 2540).ToString()
    End Function

End Module
