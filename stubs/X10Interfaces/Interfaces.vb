' Stand-in for the host program's plug-in API: the interfaces, structures and enums that the
' plug-in calls, with only the members it uses.

Public Enum EnumPluginType
    Output
    Input_Output
End Enum

Public Enum EnumInfowichtigkeit
    Info
    Fehler
    KritischerFehler
End Enum

Public Structure StrucAction
    Public ActionID As Integer
    Public AdditionalInformation As String
    Public Description As String
End Structure

Public Structure StrucEvent
    Public PluginID As Integer
    Public EventID As Integer
    Public AdditionalInformation As String
    Public Description As String

    Public Sub New(ByVal PluginID As Integer, ByVal EventID As Integer, ByVal AdditionalInformation As String)
        Me.PluginID = PluginID
        Me.EventID = EventID
        Me.AdditionalInformation = AdditionalInformation
    End Sub
End Structure

Public Class AdvancedController
    ' 0 for the first instance of the host; only that one registers with the railway program.
    Public InstanceID As Integer
End Class

Public Interface IHost
    Function GetAdvancedController() As AdvancedController
    Sub EventRaised(ByVal TheEvent As StrucEvent)
End Interface

Public Interface IPluginBase
    ReadOnly Property HasOptionWindow() As Boolean
    ReadOnly Property PluginID() As Integer
    ReadOnly Property PluginName() As String
    ReadOnly Property PluginType() As EnumPluginType
    Sub LoadPlugin(ByRef Host As IHost)
    Sub ShowOptions()
    Sub UnloadPlugin()
End Interface

Public Interface IOutput
    Inherits IPluginBase
    Function CatchAddinfo(ByRef TheAction As StrucAction, ByVal IsEdit As Boolean) As Boolean
    Sub ExecuteAction(ByRef ActionID As Integer, ByRef AdditionalInformation As String)
    Function GetActionList() As String()
End Interface

Public Interface IInput
    Inherits IPluginBase
    Function CatchAddinfo(ByRef TheEvent As StrucEvent, ByVal IsEdit As Boolean) As Boolean
    Sub DefinitionListCleared()
    Sub EventLoadedToDefinitionList(ByRef TheEvent As StrucEvent)
    Function GetEventList() As String()
End Interface
