Imports Inventor
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Diagnostics

'The following line is required to expose the class
'as a COM object to Inventor. The ProgId may be changed
'to something more appropriate for your application, but Guid
'needs to be unique. 
<Guid("1B221AAD-CC83-42ed-B31C-2DA96BD72441"), _
ProgIdAttribute("UI_RibbonEnvSample.StandardAddInServer")> _
Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer

    Private m_inventorApplication As Inventor.Application

    ' Command objects.
    Private WithEvents m_StartEnvbuttonDef As ButtonDefinition
    Private WithEvents m_button1Def As ButtonDefinition
    Private WithEvents m_button2Def As ButtonDefinition
    Private WithEvents m_button3Def As ButtonDefinition
    Private WithEvents m_button4Def As ButtonDefinition
    Private WithEvents m_button5Def As ButtonDefinition
    Private WithEvents m_button6Def As ButtonDefinition

    ' Event objects.
    Private WithEvents m_userInterfaceEvents As UserInterfaceEvents
    Private WithEvents m_applicatonEvents As ApplicationEvents

    ' Environment object.
    Private m_myEnvironment As Inventor.Environment

    ''' <summary>
    ''' This is the registry-format GUID of this class. It is used as the client ID for every
    ''' definition, category, environment, tab and panel the add-in creates.
    ''' </summary>
    Private m_ClientID As String

#Region "ApplicationAddInServer Members"

    ''' <summary>
    ''' Command definitions and the category are created on every load. The environment, tab and
    ''' panel are created only when firstTime is True in ribbon style, and afterwards only when
    ''' the ribbon interface is reset.
    ''' </summary>
    Public Sub Activate(ByVal addInSiteObject As ApplicationAddInSite, ByVal firstTime As Boolean) _
        Implements Inventor.ApplicationAddInServer.Activate

        ' Initialize AddIn members.
        m_inventorApplication = addInSiteObject.Application
        ' NOTE: If you want your command definitions to persist between
        ' sessions, pass a GUID specifically created for your add-in
        ' into this function call. Using the same GUID allows icons for
        ' your AddIn to be retained the next time your AddIn is loaded.
        m_ClientID = AddInGuid(Me.GetType())

        ' NOTE: When adding buttons to a user interface object (such as a ribbon),
        ' the icon specified when creating the command definition will be
        ' picked up automatically in situations where an icon is required.
        ' The smallIcon will be used for situations in standard and compact ribbon
        ' and when the ribbon is minimized with larger ribbon tabs.
        ' The biggerIcon will be used for a minimized ribbon tab.

        ' ######################################
        ' Add command (button) definitions
        ' ######################################
        Dim userInterfaceManager As Inventor.UserInterfaceManager = m_inventorApplication.UserInterfaceManager
        Dim largeIconSize As Integer
        ' Large icons are 32 pixels in ribbon style and 24 otherwise, while small icons are
        ' always 16. The environment icons use 32 in either style.
        If (userInterfaceManager.InterfaceStyle = Inventor.InterfaceStyleEnum.kRibbonInterface) Then
            largeIconSize = 32
        Else
            largeIconSize = 24
        End If

        Dim commandDefs As ControlDefinitions = m_inventorApplication.CommandManager.ControlDefinitions

        ' One to six command.
        ' Standard out of the box icons.
        Dim oneSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.One, 16, 16)), stdole.IPictureDisp)
        Dim oneLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.One, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        ' The second argument is the internal name the command is known by, so it must not
        ' clash with any other control definition. Passing m_ClientID ties the definition to
        ' this add-in.
        m_button1Def = commandDefs.AddButtonDefinition("One", _
                                                       "UIRibbonEnvSampleOne", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       oneSmallIcon, _
                                                       oneLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        Dim twoSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Two, 16, 16)), stdole.IPictureDisp)
        Dim twoLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Two, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        m_button2Def = commandDefs.AddButtonDefinition("Two", _
                                                       "UIRibbonEnvSampleTwo", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       twoSmallIcon, _
                                                       twoLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        Dim threeSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Three, 16, 16)), stdole.IPictureDisp)
        Dim threeLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Three, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        m_button3Def = commandDefs.AddButtonDefinition("Three", _
                                                       "UIRibbonEnvSampleThree", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       threeSmallIcon, _
                                                       threeLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        Dim fourSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Four, 16, 16)), stdole.IPictureDisp)
        Dim fourLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Four, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        m_button4Def = commandDefs.AddButtonDefinition("Four", _
                                                       "UIRibbonEnvSampleFour", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       fourSmallIcon, _
                                                       fourLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        Dim fiveSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Five, 16, 16)), stdole.IPictureDisp)
        Dim fiveLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Five, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        m_button5Def = commandDefs.AddButtonDefinition("Five", _
                                                       "UIRibbonEnvSampleFive", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       fiveSmallIcon, _
                                                       fiveLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        Dim sixSmallIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Six, 16, 16)), stdole.IPictureDisp)
        Dim sixLargeIcon As stdole.IPictureDisp = _
            CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Six, largeIconSize, largeIconSize)), stdole.IPictureDisp)
        m_button6Def = commandDefs.AddButtonDefinition("Six", _
                                                       "UIRibbonEnvSampleSix", _
                                                       CommandTypesEnum.kNonShapeEditCmdType, _
                                                       m_ClientID, , , _
                                                       sixSmallIcon, _
                                                       sixLargeIcon, _
                                                       ButtonDisplayEnum.kNoTextWithIcon)

        ' ######################################
        ' Create a command category and add buttons.
        ' ######################################
        ' Create a new Command category. 
        Dim UIRibbonEnvSampleCommandCategory As CommandCategory = m_inventorApplication.CommandManager.CommandCategories.Add( _
            "Ribbon Environment UI Demo", _
            "UIRibbonEnvSampleCategory", _
            m_ClientID)

        ' The category uses the same client ID as the definitions it holds.
        UIRibbonEnvSampleCommandCategory.Add(m_button1Def)
        UIRibbonEnvSampleCommandCategory.Add(m_button2Def)
        UIRibbonEnvSampleCommandCategory.Add(m_button3Def)
        UIRibbonEnvSampleCommandCategory.Add(m_button4Def)
        UIRibbonEnvSampleCommandCategory.Add(m_button5Def)
        UIRibbonEnvSampleCommandCategory.Add(m_button6Def)

        ' Create the user interface elements if the add-in is loaded
        ' the first time and the current state of the application is
        ' in ribbon mode. This is to avoid recreating the ribbon and
        ' tabs each time. The add-in is still expected to add the
        ' categories if changed.
        If firstTime = True Then
            ' Check the current InterfaceStyle.
            If userInterfaceManager.InterfaceStyle = Inventor.InterfaceStyleEnum.kRibbonInterface Then
                ' Create a ribbon tab and panel for the ribbon and tab UI elements.
                CreateOrUpdateRibbonUserInterface()
            End If
        End If

        ' Events are hooked only after the first build, so OnEnvironmentChange and
        ' OnResetRibbonInterface cannot fire during it. m_myEnvironment is set only by
        ' CreateOrUpdateRibbonUserInterface, so it is still Nothing when the ribbon was not
        ' built above.
        m_userInterfaceEvents = userInterfaceManager.UserInterfaceEvents

    End Sub

    ' This function is called when your Add-In is unloaded
    ' The Add-In will be unloaded either manually by the user
    ' or when the Inventor session is terminated
    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
        ' Release objects created.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button1Def)
        ' FinalReleaseComObject drops the wrapper's whole reference count at once, so none of
        ' these fields may be used again after Deactivate.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button2Def)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button3Def)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button4Def)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button5Def)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_button6Def)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_userInterfaceEvents)
        ' m_applicatonEvents is set only when the ribbon interface was built during this session.
        If m_applicatonEvents IsNot Nothing Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_applicatonEvents)
        ' The application object is released last, after the objects obtained through it.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_inventorApplication)

        ' This MUST be done as the final step to ensure that the object is properly released.
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    ' Note:this method is now obsolete, you should use the 
    ' ControlDefinition functionality for implementing commands.
    Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
        Get
            ' Returning Nothing means the add-in exposes no automation object.
            Return Nothing
        End Get
    End Property

    ' This method is now obsolete, you should use the 
    ' ControlDefinition functionality for implementing commands.
    Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand

    End Sub

#End Region

#Region "COM Registration"

    ' The following two functions contain everything needed to add or remove
    ' the GUID/ProgID of your add-in from the Windows Registry. These functions
    ' are necessary so the installer isn't needed to add these entries and so we 
    ' can add further sections to this function and the UnRegister function
    ' for necessary add-in tasks depending on your needs.

    <ComRegisterFunction()> _
    Public Shared Sub Register(ByVal t As Type)

        Dim regTopKey As RegistryKey = Registry.ClassesRoot
        Dim regCLSIDKey As RegistryKey = Nothing
        Dim regSubKey As RegistryKey = Nothing

        Try
            ' For this class AddInGuid gives "{1B221AAD-CC83-42ed-B31C-2DA96BD72441}", so the
            ' key written is CLSID\{1B221AAD-CC83-42ed-B31C-2DA96BD72441}.
            regCLSIDKey = regTopKey.CreateSubKey("CLSID\" & AddInGuid(t))
            ' The default value of the CLSID key holds the add-in title.
            regCLSIDKey.SetValue(Nothing, "Ribbon Environment UI Demo")   '  <---title of AddIn here

            ' Register the class in the Inventor add-in category.
            regSubKey = regCLSIDKey.CreateSubKey("Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")
            regSubKey.Close()

            ' All Add-Ins must support being loaded when Inventor is started, called Standard.
            ' Specify this is a Standard AddIn.
            regSubKey = regCLSIDKey.CreateSubKey("Settings")
            regSubKey.SetValue("AddInType", "Standard") 'Specify recommended load behavior of the Add-In
            regSubKey.SetValue("LoadOnStartUp", "1")
            regSubKey.SetValue("SupportedSoftwareVersionGreaterThan", "12..") 'Where # is the major version of Inventor for which the Add-In is supported
            ' Version is written as an integer, while the other settings are written as
            ' strings.
            regSubKey.SetValue("Version", 0) 'An integer value that can be used by the Add-In developer to specify their own Add-In version
            regSubKey.Close()

            ' Add a description for the AddIn
            regSubKey = regCLSIDKey.CreateSubKey("Description")
            regSubKey.SetValue(Nothing, "Demonstrates the use of an environment within the ribbon portion of the Inventor API.")
        Catch ex As Exception
            ' Any failure is reported through a failed trace assertion instead of an
            ' exception, so registration itself does not throw. Keys written before the
            ' failure stay in place.
            System.Diagnostics.Trace.Assert(False)
        Finally
            ' This closes whichever subkey was open when the sequence ended or failed. Close
            ' on a key already closed above does nothing.
            If regSubKey IsNot Nothing Then
                regSubKey.Close()
            End If
            If regCLSIDKey IsNot Nothing Then
                regCLSIDKey.Close()
            End If
            If regTopKey IsNot Nothing Then
                regTopKey.Close()
            End If
        End Try
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unregister(ByVal t As Type)
        Dim regTopKey As RegistryKey = Registry.ClassesRoot
        Dim regSubKey As RegistryKey = Nothing

        Try
            regTopKey = Registry.ClassesRoot
            ' OpenSubKey returns Nothing when the CLSID key is absent. The SetValue below then
            ' throws, and the empty Catch ends unregistration quietly.
            regSubKey = regTopKey.OpenSubKey("CLSID\" & AddInGuid(t), True)
            ' Only the default value is cleared, so the CLSID key itself remains in the
            ' registry.
            regSubKey.SetValue(Nothing, "")
            ' DeleteSubKeyTree throws when the subkey is missing, and the empty Catch then
            ' skips every delete after it.
            regSubKey.DeleteSubKeyTree("Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")
            regSubKey.DeleteSubKeyTree("Settings")
            regSubKey.DeleteSubKeyTree("Description")
        Catch
        Finally
            If regSubKey IsNot Nothing Then
                regSubKey.Close()
            End If
            If regTopKey IsNot Nothing Then
                regTopKey.Close()
            End If
        End Try
    End Sub

    ' Uses Guid attribute in the Type to return a registry format Guid (with {})
    Public Shared ReadOnly Property AddInGuid(ByVal t As Type) As String
        Get
            Dim s As String = ""
            Try
                ' False means the attribute must be on t itself, not inherited. With no Guid
                ' attribute, o(0) throws; the Finally sets "" as the result, but the exception
                ' still propagates to the caller.
                Dim o() As Object = t.GetCustomAttributes(GetType(System.Runtime.InteropServices.GuidAttribute), False)
                Dim g As System.Runtime.InteropServices.GuidAttribute = CType(o(0), GuidAttribute)
                s = "{" + g.Value.ToString + "}"
            Finally
                AddInGuid = s
            End Try
        End Get
    End Property

#End Region

    ' Create a ribbon tab with a panel that has the six demo buttons and an environment.
    Private Sub CreateOrUpdateRibbonUserInterface()
        Dim userInterfaceMgr As UserInterfaceManager = m_inventorApplication.UserInterfaceManager

        ' Delete the existing environment (if present) so we can re-add it.
        m_myEnvironment = Nothing
        Try
            ' Item throws when no environment has this internal name, which the Catch treats
            ' as not present. The name must match the one passed to Environments.Add below.
            m_myEnvironment = userInterfaceMgr.Environments.Item("RibbonUIDemoEnvironment")
            m_myEnvironment.Delete()
        Catch ex As Exception
            'was not there, ignore
        End Try

        ' Create a new environment
        ' Environment not found, create a new one.
        Dim myEnvironmentControl As ControlDefinition
        Try
            ' Create icons for the environment 
            ' Environment is an Inventor default environment with icon on a square background.
            Dim smallIconPictureEnvironment As stdole.IPictureDisp = _
                CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Environment, 16, 16)), stdole.IPictureDisp)
            Dim largeIconPictureEnvironment As stdole.IPictureDisp = _
                CType(Microsoft.VisualBasic.Compatibility.VB6.Support.IconToIPicture(New System.Drawing.Icon(My.Resources.Environment, 32, 32)), stdole.IPictureDisp)

            ' Add the environment to the Inventor user interface. If present, delete it first
            ' so we rebuild the command associated with the environment.
            m_myEnvironment = userInterfaceMgr.Environments.Add("Environment Sample", _
                                                                "RibbonUIDemoEnvironment", _
                                                                m_ClientID, _
                                                                smallIconPictureEnvironment, _
                                                                largeIconPictureEnvironment)

            ' Note that this control definition may not be available if rebuilding
            ' the user interface and the environment already exists. This doesn't
            ' appear to cause any problems, so I'm just handling it to avoid
            ' unhandled exceptions. This is likely due to a timing issue in the user
            ' interface rebuild (need to wait for everything to complete before
            ' attempting this).
            myEnvironmentControl = m_inventorApplication.CommandManager.ControlDefinitions.Item("RibbonUIDemoEnvironment")
        Catch ex As Exception
            ' On failure the routine stops here, so no tab, panel or parallel setup is made
            ' and m_myEnvironment may be Nothing.
            MsgBox("Unexpected error creating environment.")
            Exit Sub
        End Try

        ' Get the Assembly ribbon.
        Dim myRibbon As Ribbon = userInterfaceMgr.Ribbons.Item("Assembly")

        ' Create a new tab and add it to the Assembly ribbon.
        Dim myRibbonTab As RibbonTab = myRibbon.RibbonTabs.Add("Environment Sample", _
                                                                 "RibbonUIDemoTab", _
                                                                 m_ClientID, _
                                                                 "", False, True)

        ' Create a new panel and add it to the demo tab.
        Dim myRibbonPanel As RibbonPanel = myRibbonTab.RibbonPanels.Add("Commands", "RibbonUICommands", m_ClientID, "", False)

        ' Add controls to the panel.
        myRibbonPanel.CommandControls.AddButton(m_button1Def, True, True)
        myRibbonPanel.CommandControls.AddButton(m_button2Def, False, True)
        myRibbonPanel.CommandControls.AddButton(m_button3Def, False, True)
        myRibbonPanel.CommandControls.AddButton(m_button5Def, False, True)
        myRibbonPanel.CommandControls.AddButton(m_button4Def, True, True)
        myRibbonPanel.CommandControls.AddButton(m_button6Def, True, True)

        ' Set the environment buttons to display the special demo tab.
        Dim ribbonArray(0) As String
        ' This must match the internal name the tab was added with. A one-element array makes
        ' only the demo tab additionally visible.
        ribbonArray(0) = "RibbonUIDemoTab"
        m_myEnvironment.AdditionalVisibleRibbonTabs = ribbonArray

        ' Set the default tab that's shown for the environment.
        m_myEnvironment.DefaultRibbonTab = "RibbonUIDemoTab"

        ' Set the handler for the ApplicationEvents object.
        m_applicatonEvents = m_inventorApplication.ApplicationEvents

        ' Make this environment parallel to the active environment if that one allows it.
        SetEnvironmentAvailability(m_inventorApplication.UserInterfaceManager.ActiveEnvironment, _
                                   EnvironmentStateEnum.kActivateEnvironment)

        ' Disable part commands.
        m_myEnvironment.DisabledCommandTypes = CommandTypesEnum.kShapeEditCmdType

    End Sub

    ' Handle environment change events (just used for demonstration purposes below).
    Private Sub m_userInterfaceEvents_OnEnvironmentChange(ByVal Environment As Inventor.Environment, ByVal EnvironmentState As Inventor.EnvironmentStateEnum, ByVal BeforeOrAfter As Inventor.EventTimingEnum, ByVal Context As Inventor.NameValueMap, ByRef HandlingCode As Inventor.HandlingCodeEnum) Handles m_userInterfaceEvents.OnEnvironmentChange
        ' Only handle the after event.
        If BeforeOrAfter <> EventTimingEnum.kAfter Then Exit Sub

        ' Determine which need to be updated based on the environment.
        SetEnvironmentAvailability(Environment, EnvironmentState)
    End Sub

    ' Update the available state of this environment under special situations.
    Private Sub SetEnvironmentAvailability(ByVal Environment As Inventor.Environment, _
                                           ByVal EnvironmentState As Inventor.EnvironmentStateEnum)
        ' m_myEnvironment is Nothing until the ribbon interface is built, so there is nothing to update.
        If m_myEnvironment Is Nothing Then Exit Sub

        ' If changing to one of the native environments where we want to allow this
        ' environment.
        If Environment.InternalName = "AMxAssemblyEnvironment" And _
        (EnvironmentState = EnvironmentStateEnum.kActivateEnvironment Or _
        EnvironmentState = EnvironmentStateEnum.kResumeEnvironment) Then
            ' Add this environment as to the parallel list.
            m_inventorApplication.UserInterfaceManager.ParallelEnvironments.Add(m_myEnvironment)
        Else
            ' Leave the parallel list alone if this environment itself is changing.
            If Environment Is m_myEnvironment Then Exit Sub

            ' Remove this environment as to the parallel list.
            Dim envList As EnvironmentList
            envList = m_inventorApplication.UserInterfaceManager.ParallelEnvironments
            Dim i As Integer
            ' EnvironmentList is indexed from 1, so the loop runs from 1 to Count. On an empty
            ' list it does not run.
            For i = 1 To envList.Count
                If envList(i) Is m_myEnvironment Then
                    ' Remove shifts later items down, and For fixed the upper bound at the old
                    ' Count, so the loop must exit at once. Going on would read past the
                    ' shrunken list. Only the first match is removed.
                    envList.Remove(i)
                    Exit For
                End If
            Next
        End If
    End Sub

    ' Respond to execution of the button command event. These buttons just display
    ' a message box.
    Private Sub m_button1Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button1Def.OnExecute
        ' MsgBox is modal, so the handler does not return until the box is closed.
        MsgBox("Button 1 executed")
    End Sub

    Private Sub m_button2Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button2Def.OnExecute
        MsgBox("Button 2 executed")
    End Sub

    Private Sub m_button3Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button3Def.OnExecute
        MsgBox("Button 3 executed")
    End Sub

    Private Sub m_button4Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button4Def.OnExecute
        MsgBox("Button 4 executed")
    End Sub

    Private Sub m_button5Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button5Def.OnExecute
        MsgBox("Button 5 executed")
    End Sub

    Private Sub m_button6Def_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button6Def.OnExecute
        MsgBox("Button 6 executed")
    End Sub

    ' UI reset event handler.
    Private Sub m_userInterfaceEvents_OnResetRibbonInterface(ByVal Context As Inventor.NameValueMap) Handles m_userInterfaceEvents.OnResetRibbonInterface
        ' Recreate the ribbon interface when an interface is being reset.
        CreateOrUpdateRibbonUserInterface()
    End Sub
End Class
