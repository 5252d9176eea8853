' A stand-in for Inventor's API and program, not the real one. It holds only the types and
' members that the add-ins here call, and what the stand-in program (Program.vb) needs to load
' them and fire their commands and events. This file: the application, its commands and its
' user interface.

Public Interface ApplicationAddInServer
    Sub Activate(ByVal AddInSiteObject As ApplicationAddInSite, ByVal FirstTime As Boolean)
    Sub Deactivate()
    ReadOnly Property Automation As Object
    Sub ExecuteCommand(ByVal CommandID As Integer)
End Interface

Public Class ApplicationAddInSite
    Public ReadOnly Property Application As Application

    Public Sub New(ByVal Application As Application)
        Me.Application = Application
    End Sub
End Class

''' <summary>
''' NameValueMap has no members in this stub, unlike Inventor's, which carries named values (Add,
''' Item, Count); every event here passes an empty one.
''' </summary>
Public Class NameValueMap
End Class

' Events of the application that an add-in may hold.
Public Class ApplicationEvents
End Class

Public Enum InterfaceStyleEnum
    kRibbonInterface = 1
    kClassicInterface = 2
End Enum

Public Enum CommandTypesEnum
    kShapeEditCmdType = 1
    kQueryOnlyCmdType = 2
    kNonShapeEditCmdType = 4
End Enum

Public Enum ButtonDisplayEnum
    kNoTextWithIcon = 1
    kDisplayTextInLearningMode = 2
End Enum

Public Enum EventTimingEnum
    kBefore = 1
    kAfter = 2
End Enum

''' <summary>
''' Only kEventNotHandled is defined here; Inventor's enum also has kEventHandled and
''' kEventCanceled.
''' </summary>
Public Enum HandlingCodeEnum
    kEventNotHandled = 1
End Enum

Public Enum EnvironmentStateEnum
    kActivateEnvironment = 1
    kTerminateEnvironment = 2
    kSuspendEnvironment = 3
    kResumeEnvironment = 4
End Enum

' The host as it stands before any add-in loads: the ribbon "Assembly", the assembly environment,
' one part environment (the active one) and the part feature command bar.
Public Class Application
    Public ReadOnly Property CommandManager As New CommandManager
    Public ReadOnly Property UserInterfaceManager As UserInterfaceManager
    ''' <summary>
    ''' ApplicationEvents declares no events in this stub, unlike Inventor's, which raises events
    ''' such as OnOpenDocument.
    ''' </summary>
    Public ReadOnly Property ApplicationEvents As New ApplicationEvents
    ''' <summary>
    ''' Settable here so that the open command can replace it; in Inventor, ActiveDocument is
    ''' read-only.
    ''' </summary>
    Public Property ActiveDocument As Document

    Public Sub New(ByVal InterfaceStyle As InterfaceStyleEnum)
        UserInterfaceManager = New UserInterfaceManager(InterfaceStyle, CommandManager.ControlDefinitions)
    End Sub
End Class

' Whatever a collection keeps under an internal name.
Public MustInherit Class NamedObject
    Public Property DisplayName As String
    Public Property InternalName As String
    ' Nothing for what the host itself made.
    Public Property ClientId As String
End Class

' Items under internal names that are unique within the collection. Add with a name already
' taken throws, and so does Item with an unknown name.
Public Class NamedItems(Of T As NamedObject)
    Implements IEnumerable

    Friend ReadOnly List As New List(Of T)

    Default Public ReadOnly Property Item(ByVal InternalName As String) As T
        Get
            Dim found As T = List.Find(Function(x) x.InternalName = InternalName)
            If found Is Nothing Then Throw New ArgumentException("Nothing is named " & InternalName & ".")
            Return found
        End Get
    End Property

    Friend Function Added(ByVal item As T, ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As Object) As T
        If List.Exists(Function(x) x.InternalName = InternalName) Then
            Throw New ArgumentException(InternalName & " is already taken.")
        End If
        item.DisplayName = DisplayName
        item.InternalName = InternalName
        item.ClientId = CStr(ClientId)
        List.Add(item)
        Return item
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class

Public Class CommandManager
    Public ReadOnly Property ControlDefinitions As New ControlDefinitions
    Public ReadOnly Property CommandCategories As New CommandCategories
End Class

Public Class ControlDefinition
    Inherits NamedObject
End Class

Public Class ButtonDefinition
    Inherits ControlDefinition

    Public Property Classification As CommandTypesEnum
    Public Property DescriptionText As String
    Public Property TooltipText As String
    Public Property StandardIcon As Object
    Public Property LargeIcon As Object

    Public Event OnExecute(ByVal Context As NameValueMap)

    ' Runs the command, as a click on its button does.
    Public Sub Execute()
        RaiseEvent OnExecute(New NameValueMap)
    End Sub
End Class

Public Class ControlDefinitions
    Inherits NamedItems(Of ControlDefinition)

    ''' <summary>
    ''' ButtonDisplay is accepted but ignored in this stub; Inventor uses it to choose whether the
    ''' button shows its text.
    ''' </summary>
    Public Function AddButtonDefinition(ByVal DisplayName As String, ByVal InternalName As String,
                                        ByVal Classification As CommandTypesEnum, ByVal ClientId As Object,
                                        Optional ByVal DescriptionText As String = "",
                                        Optional ByVal ToolTipText As String = "",
                                        Optional ByVal StandardIcon As Object = Nothing,
                                        Optional ByVal LargeIcon As Object = Nothing,
                                        Optional ByVal ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kDisplayTextInLearningMode) As ButtonDefinition
        Dim definition As New ButtonDefinition With {.Classification = Classification, .DescriptionText = DescriptionText,
            .TooltipText = ToolTipText, .StandardIcon = StandardIcon, .LargeIcon = LargeIcon}
        Return CType(Added(definition, DisplayName, InternalName, ClientId), ButtonDefinition)
    End Function
End Class

Public Class CommandCategory
    Inherits NamedObject

    Public ReadOnly Property Definitions As New List(Of ControlDefinition)

    Public Sub Add(ByVal Definition As ControlDefinition)
        Definitions.Add(Definition)
    End Sub
End Class

Public Class CommandCategories
    Inherits NamedItems(Of CommandCategory)

    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As Object) As CommandCategory
        Return Added(New CommandCategory, DisplayName, InternalName, ClientId)
    End Function
End Class

Public Class UserInterfaceManager
    Public ReadOnly Property InterfaceStyle As InterfaceStyleEnum
    Public Property ActiveEnvironment As Environment
    Public ReadOnly Property UserInterfaceEvents As New UserInterfaceEvents
    Public ReadOnly Property Environments As Environments
    Public ReadOnly Property ParallelEnvironments As New EnvironmentList
    Public ReadOnly Property Ribbons As New NamedItems(Of Ribbon)
    Public ReadOnly Property CommandBars As New NamedItems(Of CommandBar)

    Friend Sub New(ByVal InterfaceStyle As InterfaceStyleEnum, ByVal definitions As ControlDefinitions)
        Me.InterfaceStyle = InterfaceStyle
        Environments = New Environments(definitions, ParallelEnvironments)
        Environments.Added(New Environment, "Assembly", "AMxAssemblyEnvironment", Nothing)
        ActiveEnvironment = Environments.Added(New Environment, "Part", "PMxPartEnvironment", Nothing)
        Ribbons.Added(New Ribbon, "Assembly", "Assembly", Nothing)
        CommandBars.Added(New CommandBar, "Part Features", "PMxPartFeatureCmdBar", Nothing)
    End Sub
End Class

Public Class Environment
    Inherits NamedObject

    Public Property AdditionalVisibleRibbonTabs As String() = {}
    Public Property DefaultRibbonTab As String = ""
    Public Property DisabledCommandTypes As CommandTypesEnum
    Friend Environments As Environments

    ' Removes the environment, its control definition and its place in the parallel list.
    Public Sub Delete()
        Environments.List.Remove(Me)
        Environments.Definitions.List.RemoveAll(Function(d) d.InternalName = InternalName)
        Environments.Parallel.List.Remove(Me)
    End Sub
End Class

Public Class Environments
    Inherits NamedItems(Of Environment)

    Friend ReadOnly Definitions As ControlDefinitions
    Friend ReadOnly Parallel As EnvironmentList

    Friend Sub New(ByVal definitions As ControlDefinitions, ByVal parallel As EnvironmentList)
        Me.Definitions = definitions
        Me.Parallel = parallel
    End Sub

    ' Adds the environment with a control definition of the same internal name, which starts it.
    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As Object,
                        ByVal StandardIcon As Object, ByVal LargeIcon As Object) As Environment
        Definitions.Added(New ButtonDefinition With {.StandardIcon = StandardIcon, .LargeIcon = LargeIcon},
                          DisplayName, InternalName, ClientId)
        Return Added(New Environment With {.Environments = Me}, DisplayName, InternalName, ClientId)
    End Function
End Class

' Environments in a 1-based list that holds each of them once.
Public Class EnvironmentList
    Friend ReadOnly List As New List(Of Environment)

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Environment
        Get
            Return List(Index - 1)
        End Get
    End Property

    Public Sub Add(ByVal Environment As Environment)
        If Environment Is Nothing Then Throw New ArgumentNullException(NameOf(Environment))
        If Not List.Contains(Environment) Then List.Add(Environment)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        List.RemoveAt(Index - 1)
    End Sub
End Class

Public Class UserInterfaceEvents
    Public Event OnEnvironmentChange(ByVal Environment As Environment, ByVal EnvironmentState As EnvironmentStateEnum,
                                     ByVal BeforeOrAfter As EventTimingEnum, ByVal Context As NameValueMap,
                                     ByRef HandlingCode As HandlingCodeEnum)
    Public Event OnResetRibbonInterface(ByVal Context As NameValueMap)

    Public Sub EnvironmentChange(ByVal Environment As Environment, ByVal EnvironmentState As EnvironmentStateEnum,
                                 ByVal BeforeOrAfter As EventTimingEnum)
        RaiseEvent OnEnvironmentChange(Environment, EnvironmentState, BeforeOrAfter, New NameValueMap,
                                       HandlingCodeEnum.kEventNotHandled)
    End Sub

    Friend Sub ResetRibbonInterface()
        RaiseEvent OnResetRibbonInterface(New NameValueMap)
    End Sub
End Class

Public Class Ribbon
    Inherits NamedObject

    Public ReadOnly Property RibbonTabs As New RibbonTabs
End Class

Public Class RibbonTab
    Inherits NamedObject

    Public ReadOnly Property RibbonPanels As New RibbonPanels
End Class

' The tabs of a ribbon, in the order they were added.
Public Class RibbonTabs
    Inherits NamedItems(Of RibbonTab)

    ''' <summary>
    ''' TargetTab, InsertBeforeTargetTab and Contextual are ignored here, so every tab goes to the
    ''' end; Inventor places a tab beside its target tab and can make it contextual.
    ''' </summary>
    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As Object,
                        Optional ByVal TargetTab As String = "", Optional ByVal InsertBeforeTargetTab As Boolean = False,
                        Optional ByVal Contextual As Boolean = False) As RibbonTab
        Return Added(New RibbonTab, DisplayName, InternalName, ClientId)
    End Function
End Class

Public Class RibbonPanel
    Inherits NamedObject

    Public ReadOnly Property CommandControls As New CommandControls
End Class

' The panels of a tab, in the order they were added.
Public Class RibbonPanels
    Inherits NamedItems(Of RibbonPanel)

    ''' <summary>
    ''' TargetPanel and InsertBeforeTargetPanel are ignored here, so every panel goes to the end;
    ''' Inventor places a panel beside its target panel.
    ''' </summary>
    Public Function Add(ByVal DisplayName As String, ByVal InternalName As String, ByVal ClientId As Object,
                        Optional ByVal TargetPanel As String = "",
                        Optional ByVal InsertBeforeTargetPanel As Boolean = False) As RibbonPanel
        Return Added(New RibbonPanel, DisplayName, InternalName, ClientId)
    End Function
End Class

Public Class CommandControl
    Public Property ControlDefinition As ControlDefinition
    Public Property UseLargeIcon As Boolean
End Class

' The buttons of a ribbon panel.
Public Class CommandControls
    Inherits List(Of CommandControl)

    ''' <summary>
    ''' ShowText is ignored in this stub; Inventor uses it to show or hide the button's text.
    ''' </summary>
    Public Function AddButton(ByVal ButtonDefinition As ButtonDefinition, Optional ByVal UseLargeIcon As Boolean = False,
                              Optional ByVal ShowText As Boolean = True) As CommandControl
        Dim control As New CommandControl With {.ControlDefinition = ButtonDefinition, .UseLargeIcon = UseLargeIcon}
        Add(control)
        Return control
    End Function
End Class

Public Class CommandBar
    Inherits NamedObject

    Public ReadOnly Property Controls As New CommandBarControls
End Class

' The buttons of a command bar. Before is the 1-based place to insert at, and 0 adds at the end.
Public Class CommandBarControls
    Inherits List(Of ControlDefinition)

    Public Sub AddButton(ByVal ButtonDefinition As ButtonDefinition, Optional ByVal Before As Integer = 0)
        Insert(If(Before > 0, Before - 1, Count), ButtonDefinition)
    End Sub
End Class
