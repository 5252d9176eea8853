Imports Inventor
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Namespace ClassSample
''' <summary>
''' AddInGuid reads this Guid back for both the client ID and the registry key, so changing it
''' changes where the add-in is registered.
''' </summary>
<ProgId("ClassSample.StandardAddInServer"), _
 Guid("0355dba5-cb25-4caa-90a3-5df0f5d99de1")> _
Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer

    ' Inventor application object.
    Private m_inventorApplication As Inventor.Application
    Private m_ClientID As String

    ''' <summary>
    ''' WithEvents lets the Handles clause on m_buttonDef_OnExecute receive OnExecute.
    ''' </summary>
    Private WithEvents m_buttonDef As ButtonDefinition

#Region "ApplicationAddInServer Members"

    Public Sub Activate(ByVal addInSiteObject As ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
        ' This method is called by Inventor when it loads the add-in.
        ' The AddInSiteObject provides access to the Inventor Application object.
        ' The FirstTime flag indicates if the add-in is loaded for the first time.

        ' Initialize add-in members.
        m_inventorApplication = addInSiteObject.Application
        ' The client ID is this class's GUID in braces, the same string used as the CLSID key
        ' name.
        m_ClientID = AddInGuid(GetType(StandardAddInServer))

        'Make the Command Definitions
        Dim ctrlDefs As ControlDefinitions
        ctrlDefs = m_inventorApplication.CommandManager.ControlDefinitions

        'Create the button def.
        Dim smallPic As stdole.IPictureDisp
        smallPic = Microsoft.VisualBasic.Compatibility.VB6.Support.ImageToIPictureDisp( _
           My.Resources.Sample)

        ' kQueryOnlyCmdType marks the command as one that reads the document without changing it.
        m_buttonDef = ctrlDefs.AddButtonDefinition("Sample", _
           "AUSample", _
           CommandTypesEnum.kQueryOnlyCmdType, _
           m_ClientID, "This is the AU sample command", _
           "AU Sample", _
           smallPic, , _
           ButtonDisplayEnum.kDisplayTextInLearningMode)

        'add the button to an existing menu.
        If firstTime Then
            ' The button is added only on the first load, so later loads do not add another copy
            ' to the toolbar.
            Dim cmdBar As CommandBar
            cmdBar = m_inventorApplication.UserInterfaceManager.CommandBars.Item("PMxPartFeatureCmdBar")
            cmdBar.Controls.AddButton(m_buttonDef, 0)
        End If

    End Sub

    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
        ' This method is called by Inventor when the add-in is unloaded.
        ' After calling this method, the AddIn will be unloaded by Inventor.

        'clean up
        Marshal.ReleaseComObject(m_inventorApplication)
        m_inventorApplication = Nothing

        ' The garbage collector is invoked here to ensure that all
        ' unmanaged COM object are released. For best performance,
        ' it is recommended that Marshal.ReleaseComObject() should be
        ' used to release within this function all COM objects used by
        ' this AddIn.
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

    Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
        ' This property is provided to allow the AddIn to expose an API
        ' of its own to other programs. Typically, this  would be done by
        ' implementing the AddIn's API interface in a class and returning
        ' that class object through this property.

        Get
            ' If you want to enable your AddIn to load and unload at will,
            ' return the value Nothing," and Inventor will treat the AddIn
            ' as a standard component that cannot be unloaded on the fly.
            Return Nothing
        End Get
    End Property

    Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
        ' Note:this method is now obsolete, you should use the 
        ' ControlDefinition functionality for implementing commands.
    End Sub

#End Region

#Region "Registration"

    ''' <summary>
    ''' Runs at COM registration and writes the add-in keys under HKEY_CLASSES_ROOT\CLSID\{guid}.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Register(ByVal t As Type)
        Dim regKey As RegistryKey
        Dim regKey2 As RegistryKey
        Dim rootKey As RegistryKey
        rootKey = Registry.ClassesRoot

        ' Initialize regKey
        regKey = Nothing
        ' Initialize regKey2
        regKey2 = Nothing

        Try
            ' Create Inventor AddIn key.
            regKey = rootKey.CreateSubKey("CLSID\" & AddInGuid(t))
            ' The key's default value is the add-in's display name.
            regKey.SetValue(Nothing, "AU Sample Add-In")

            ' Register Category
            regKey2 = regKey.CreateSubKey("Implemented Categories\" _
               & "{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")
            ' Each subkey is closed before regKey2 is reused, because Finally closes only the last
            ' one assigned.
            regKey2.Close()

            ' Add Settings information.
            regKey2 = regKey.CreateSubKey("Settings")
            regKey2.SetValue("AddInType", "Standard")
            ' Settings values are strings except Version, which is stored as an integer.
            regKey2.SetValue("LoadOnStartUp", "1")
            regKey2.SetValue("SupportedSoftwareVersionGreaterThan", "13..")
            regKey2.SetValue("Version", 0)
            regKey2.Close()

            ' Add a description.
            regKey2 = regKey.CreateSubKey("Description")
            regKey2.SetValue(Nothing, "This is the example add-in from the" & _
               " AU class about converting VBA macros to " & _
               "Add-ins.")

        Catch ex As Exception
            ' Any registration failure raises an assertion, and the keys are still closed in
            ' Finally.
            Trace.Assert(False)
        Finally
            If regKey2 IsNot Nothing Then
                regKey2.Close()
            End If
            If regKey IsNot Nothing Then
                regKey.Close()
            End If
            If rootKey IsNot Nothing Then
                rootKey.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs at COM unregistration and removes the subkeys that Register created.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub Unregister(ByVal t As Type)

        Dim rootKey As RegistryKey
        Dim regKey As RegistryKey
        rootKey = Registry.ClassesRoot

        ' Initialize regKey
        regKey = Nothing

        Try
            rootKey = Registry.ClassesRoot
            regKey = rootKey.OpenSubKey("CLSID\" & AddInGuid(t), True)
            ' If the CLSID key is missing, regKey is Nothing, this call throws, and the empty
            ' Catch swallows it.
            regKey.SetValue(Nothing, "")

            regKey.DeleteSubKeyTree("Implemented Categories\" & _
               "{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")

            regKey.DeleteSubKeyTree("Settings")

            regKey.DeleteSubKeyTree("Description")

        Catch
        Finally

            If regKey IsNot Nothing Then
                regKey.Close()
            End If

            If rootKey IsNot Nothing Then
                rootKey.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns the type's GuidAttribute in braces, e.g. "{0355dba5-cb25-4caa-90a3-5df0f5d99de1}".
    ''' </summary>
    Public Shared ReadOnly Property AddInGuid(ByVal t As Type) As String
        Get
            Dim id As String = ""

            Try
                Dim attributes() As Object
                attributes = t.GetCustomAttributes( _
                   GetType(GuidAttribute), False)
                Dim guidAttribute As GuidAttribute

                ' A type without a GuidAttribute makes this index throw, and the exception reaches
                ' the caller.
                guidAttribute = CType(attributes(0), GuidAttribute)
                id = "{" & guidAttribute.Value.ToString() & "}"
            Finally
                AddInGuid = id
            End Try
        End Get
    End Property

#End Region
    ''' <summary>
    ''' Runs the macro against the application stored in Activate.
    ''' </summary>
    Private Sub m_buttonDef_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_buttonDef.OnExecute
        ' execute the macro code.
        Sample(m_inventorApplication)
    End Sub

End Class
End Namespace
