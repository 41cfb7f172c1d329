' Stand-in for the remote-control host program: it loads the plug-ins named on its command line,
' hands them its IHost, and runs the commands typed on standard input, one a line (see README).
Public Module modHost
    Private Plugins As New List(Of IPluginBase)
    Private Actions As New List(Of KeyValuePair(Of IOutput, StrucAction))
    Private Events As New List(Of StrucEvent)
    Private PendingNumber As delIntegerResult
    Private UIContext As SynchronizationContext

    Private Class Host
        Implements IHost

        Public Function GetAdvancedController() As AdvancedController Implements IHost.GetAdvancedController
            ' Every call gives a new controller whose InstanceID stays 0, so each plug-in here
            ' acts as the host's first instance.
            Return New AdvancedController
        End Function

        ''' <summary>
        ''' Only prints the raised event and each stored definition it matches on plug-in, event ID
        ''' and additional information; nothing bound to them is run.
        ''' </summary>
        Public Sub EventRaised(ByVal TheEvent As StrucEvent) Implements IHost.EventRaised
            Console.WriteLine("raised " & TheEvent.PluginID & "/" & TheEvent.EventID & " [" & TheEvent.AdditionalInformation & "]")
            For i As Integer = 0 To Events.Count - 1
                If Events(i).PluginID = TheEvent.PluginID AndAlso Events(i).EventID = TheEvent.EventID AndAlso _
                   Events(i).AdditionalInformation = TheEvent.AdditionalInformation Then
                    Console.WriteLine("triggers event #" & (i + 1) & ": " & Events(i).Description)
                End If
            Next
        End Sub
    End Class

    Sub Main(ByVal Args() As String)
        Dim Receiver As New clsSendmessageReceiver
        UIContext = New WindowsFormsSynchronizationContext
        ' Instead of a dialog, the request is printed and its callback kept for a later "number"
        ' command; DefaultValue is ignored, and a second request replaces an unanswered first.
        GetNumber = Sub(Title As String, DefaultValue As String, Result As delIntegerResult)
                        Console.WriteLine("number? " & Title)
                        PendingNumber = Result
                    End Sub
        Dim TheHost As IHost = New Host
        For Each FileName As String In Args
            For Each PluginType As Type In Reflection.Assembly.LoadFrom(FileName).GetTypes()
                If PluginType.IsPublic AndAlso Not PluginType.IsAbstract AndAlso GetType(IPluginBase).IsAssignableFrom(PluginType) Then
                    Dim Plugin As IPluginBase = Activator.CreateInstance(PluginType)
                    Plugin.LoadPlugin(TheHost)
                    Plugins.Add(Plugin)
                    Console.WriteLine(Plugin.PluginID & " " & Plugin.PluginName)
                End If
            Next
        Next
        Dim Reader As New Thread(AddressOf ReadCommands) With {.IsBackground = True}
        Reader.Start()
        Application.Run()
    End Sub

    Private Sub ReadCommands()
        ' Posted, not sent: a modal dialog that a command opens holds only that command.
        Dim Line As String = Console.ReadLine()
        Do Until Line Is Nothing
            UIContext.Post(AddressOf RunCommand, Line)
            Line = Console.ReadLine()
        Loop
    End Sub

    Private Function Find(ByVal PluginID As String) As IPluginBase
        Return Plugins.Find(Function(Plugin) Plugin.PluginID = CInt(PluginID))
    End Function

    Private Sub PrintList(ByVal Kind As String, ByVal List() As String)
        For i As Integer = 0 To List.Length - 1
            Console.WriteLine("  " & Kind & " " & i & ": " & List(i))
        Next
    End Sub

    Private Sub RunCommand(ByVal Line As Object)
        Dim Words() As String = CStr(Line).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If Words.Length = 0 Then Exit Sub
        Try
            Select Case Words(0)
                Case "list"
                    For Each Plugin As IPluginBase In Plugins
                        Console.WriteLine(Plugin.PluginID & " " & Plugin.PluginName)
                        If TypeOf Plugin Is IOutput Then PrintList("action", CType(Plugin, IOutput).GetActionList)
                        If TypeOf Plugin Is IInput Then PrintList("event", CType(Plugin, IInput).GetEventList)
                    Next
                Case "action"
                    Dim Plugin As IOutput = Find(Words(1))
                    Dim NewAction As New StrucAction With {.ActionID = CInt(Words(2))}
                    If Plugin.CatchAddinfo(NewAction, False) Then
                        Actions.Add(New KeyValuePair(Of IOutput, StrucAction)(Plugin, NewAction))
                        Console.WriteLine("action #" & Actions.Count & ": " & NewAction.Description & " [" & NewAction.AdditionalInformation & "]")
                    Else
                        Console.WriteLine("rejected")
                    End If
                Case "run"
                    Dim Kept As KeyValuePair(Of IOutput, StrucAction) = Actions(CInt(Words(1)) - 1)
                    Kept.Key.ExecuteAction(Kept.Value.ActionID, Kept.Value.AdditionalInformation)
                Case "event"
                    Dim Plugin As IInput = Find(Words(1))
                    Dim NewEvent As New StrucEvent(CInt(Words(1)), CInt(Words(2)), Nothing)
                    If Plugin.CatchAddinfo(NewEvent, False) Then
                        Events.Add(NewEvent)
                        Plugin.EventLoadedToDefinitionList(NewEvent)
                        Console.WriteLine("event #" & Events.Count & ": " & NewEvent.Description & " [" & NewEvent.AdditionalInformation & "]")
                    Else
                        Console.WriteLine("rejected")
                    End If
                Case "clear"
                    Events.Clear()
                    For Each Plugin As IInput In Plugins.OfType(Of IInput)()
                        Plugin.DefinitionListCleared()
                    Next
                Case "options"
                    Find(Words(1)).ShowOptions()
                Case "number"
                    If PendingNumber Is Nothing Then
                        Console.WriteLine("no number asked")
                    Else
                        Dim Result As delIntegerResult = PendingNumber
                        PendingNumber = Nothing
                        Result(CInt(Words(1)))
                    End If
                Case "key"
                    ' Keys reach only AlternativeFBModeController; in Standard mode the stub
                    ' prints a notice rather than running actions bound to the key.
                    If FBMode <> EnumFBMode.Standard AndAlso AlternativeFBModeController IsNot Nothing Then
                        AlternativeFBModeController.TasteGedrückt("", CInt(Words(1)), 0, 1)
                    Else
                        Console.WriteLine("no alternative key controller active")
                    End If
                Case "quit"
                    For Each Plugin As IPluginBase In Plugins
                        Plugin.UnloadPlugin()
                    Next
                    Application.Exit()
                Case Else
                    Console.WriteLine("unknown command: " & Words(0))
            End Select
        Catch ex As Exception
            Console.WriteLine("error: " & ex.GetType.Name & ": " & ex.Message)
        End Try
    End Sub
End Module
