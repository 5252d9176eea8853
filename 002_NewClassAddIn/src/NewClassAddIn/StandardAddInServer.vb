Imports Inventor
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace NewClassAddIn
	''' <summary>
	''' This is the primary AddIn Server class that implements the ApplicationAddInServer interface
	''' that all Inventor AddIns are required to implement. The communication between Inventor and
	''' the AddIn is via the methods on this interface.
	''' </summary>
	<GuidAttribute("afd2c262-cfaf-464a-93d9-1a89afb22c90"), _
	ProgIdAttribute("NewClassAddIn.StandardAddInServer")> _
	Public Class StandardAddInServer
		Implements Inventor.ApplicationAddInServer
		
		' Inventor application object.
		Private m_inventorApplication As Inventor.Application
		
		''' <summary>
		''' WithEvents lets m_button_OnExecute handle this button's OnExecute event.
		''' </summary>
		Private WithEvents m_button As Inventor.ButtonDefinition
		Private m_clientID As String
		
		#Region "ApplicationAddInServer Members"
		
		Public Sub Activate(ByVal addInSiteObject As Inventor.ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate
			' This method is called by Inventor when it loads the addin.
			' The AddInSiteObject provides access to the Inventor Application object.
			' The FirstTime flag indicates if the addin is loaded for the first time.
			
			' Initialize Inventor Application
			m_inventorApplication = addInSiteObject.Application
			' The braced GUID from GuidAttribute ties the button definition to this add-in as its
			' client.
			m_clientID = AddInGuid(GetType(StandardAddInServer))
			
			' Query-only type, for a command that reports on the model without editing it.
			m_button = _
			m_inventorApplication.CommandManager.ControlDefinitions.AddButtonDefinition _
			( _
				"Sample", _
				"MySample", _
				CommandTypesEnum.kQueryOnlyCmdType, _
				m_clientID, _
				, _
				, _
				, _
				, _
				ButtonDisplayEnum.kDisplayTextInLearningMode _
			)
			
			' The command bar is changed only on the first load. Later loads reuse the existing
			' button definition and leave the bar alone.
			If (firstTime) Then
				Dim bar As Inventor.CommandBar
				bar = m_inventorApplication.UserInterfaceManager.CommandBars("PMxPartFeatureCmdBar")
				bar.Controls.AddButton(m_button, 0)
			End If
			
			MsgBox("Activating")
		End Sub
		
		Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate
			' This method is called by Inventor when the AddIn is unloaded.
			' The AddIn will be unloaded either manually by the user or
			' when the Inventor session is terminated.
			
			' Release Inventor Application.
			System.Runtime.InteropServices.Marshal.ReleaseComObject(m_inventorApplication)
			' The reference is cleared after release so nothing calls the released object.
			m_inventorApplication = Nothing
			
			' Note:we are not calling the finalizers of any remaining objects since
			' doing siuch can potential cause stablility problems on the Inventor side
			GC.WaitForPendingFinalizers()
			GC.Collect()
		End Sub
		
		Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation
			' This property is provided to allow the AddIn to expose an API
			' of its own to other programs. Typically, this  would be done by
			' implementing the AddIn's API interface in a class and returning
			' that class object through this property.
			Get
				' No automation API is exposed to other programs.
				Return Nothing
			End Get
		End Property
		
		Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand
			' Note:this method is now obsolete, you should use the 
			' Inventor.UserInterfaceEvents.OnExecuteCommand event. Functionality is 
			' the same.
		End Sub
		
		''' <summary>
		''' Runs during COM registration and writes the CLSID keys Inventor reads to find and load
		''' the add-in.
		''' </summary>
		<ComRegisterFunction()> _
		Shared Sub Register(ByVal t As Type)
			Dim regHive As RegistryKey = Registry.ClassesRoot
			Dim clsidKey As RegistryKey = Nothing
			Dim currentKey As RegistryKey = Nothing
			Try
				clsidKey = regHive.CreateSubKey("CLSID\" + AddInGuid(t))
				clsidKey.SetValue(Nothing, "NewClassAddIn")
				
				currentKey = clsidKey.CreateSubKey( _
				"Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")
				currentKey.Close()
				
				currentKey = clsidKey.CreateSubKey("Settings")
				currentKey.SetValue("AddInType", "Standard")
				currentKey.SetValue("LoadOnStartUp", "1")
				currentKey.SetValue("SupportedSoftwareVersionGreaterThan", "13..")
				currentKey.SetValue("Version", 0)
				currentKey.Close()
				
				currentKey = clsidKey.CreateSubKey("Description")
				currentKey.SetValue(Nothing, "This is the sample add-in for the class.")
			Catch ex As Exception
				' A registry failure shows an assertion, and the exception is not passed on.
				Trace.Assert(False)
			Finally
				' This also closes the Description key. Closing an already closed key has no
				' effect.
				If currentKey IsNot Nothing Then currentKey.Close()
				If clsidKey IsNot Nothing Then clsidKey.Close()
				If regHive IsNot Nothing Then regHive.Close()
			End Try
		End Sub
		
		<ComUnregisterFunction()> _
		Shared Sub Unregister(ByVal t As Type)
			Dim regHive As RegistryKey = Registry.ClassesRoot
			Dim clsidKey As RegistryKey = Nothing
			
			Try
				regHive = Registry.ClassesRoot
				' If the key is missing, the resulting exception is swallowed. Any failure stops
				' the removal at that step without being reported.
				clsidKey = regHive.OpenSubKey("CLSID\" + AddInGuid(t), True)
				clsidKey.SetValue(Nothing, "")
				clsidKey.DeleteSubKeyTree("Implemented Categories\{39AD2B5C-7A29-11D6-8E0A-0010B541CAA8}")
				clsidKey.DeleteSubKeyTree("Settings")
				clsidKey.DeleteSubKeyTree("Description")
			Catch
			Finally
				If clsidKey IsNot Nothing Then clsidKey.Close()
				If regHive IsNot Nothing Then regHive.Close()
			End Try
		End Sub
		
		''' <summary>
		''' Wraps the class GuidAttribute in braces, turning "afd2c262-…" into "{afd2c262-…}".
		''' Without the attribute, the index throws. Finally still runs, but the exception reaches
		''' the caller.
		''' </summary>
		Shared ReadOnly Property AddInGuid(ByVal t As Type) As String
			Get
				Dim guid As String = ""
				Try
					Dim attributes() As Object
					attributes = t.GetCustomAttributes(GetType(GuidAttribute), False)
					Dim guidAtt As GuidAttribute = CType(attributes(0), GuidAttribute)
					guid = "{" + guidAtt.Value.ToString() + "}"
				Finally
					AddInGuid = guid
				End Try
			End Get
		End Property
		#End Region
		
		#Region "User interface definition"
		
		Private Sub m_button_OnExecute(ByVal Context As Inventor.NameValueMap) Handles m_button.OnExecute
			Macros.Sample(m_inventorApplication)
		End Sub

		#End Region
	End Class
End Namespace
