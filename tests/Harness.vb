' The tests play the host, as stubs/X10Fernbedienung does: one UI thread holds the receiver window,
' both plug-ins loaded with a host that records the events raised, and a window titled
' RRNSMInput that records what arrives through libuser32.so.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class RailwayWindow
    Inherits Form
    Public Received As New List(Of String)

    Public Sub New()
        Text = "RRNSMInput"
        Enabled = False
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg >= 1024 Then Received.Add("code " & (m.Msg - 1024) & " wParam " & m.WParam.ToInt64 & " lParam " & m.LParam.ToInt64)
        MyBase.WndProc(m)
    End Sub
End Class

Public Class TestHost
    Implements IHost
    Public Raised As New List(Of String)

    Public Function GetAdvancedController() As AdvancedController Implements IHost.GetAdvancedController
        Return New AdvancedController
    End Function

    Public Sub EventRaised(ByVal TheEvent As StrucEvent) Implements IHost.EventRaised
        Raised.Add(TheEvent.EventID & " [" & TheEvent.AdditionalInformation & "]")
    End Sub
End Class

Public Module Harness
    Public Declare Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
    Public Railway As RailwayWindow
    Public Receiver As clsSendmessageReceiver
    Public Host As New TestHost
    Public Rail As clsRailRoadNet
    Public Lok As clsLokOutput
    Public AskedNumber As delIntegerResult
    Private UIContext As SynchronizationContext
    Private Answering As New List(Of Windows.Forms.Timer)
    Private Unhandled As Exception ' thrown in the message loop, as by a window's handler

    ' Runs Body on the UI thread, which is started, with the plug-ins loaded, at the first call.
    Public Sub OnUI(ByVal Body As Action)
        If UIContext Is Nothing Then
            Dim Ready As New ManualResetEvent(False)
            Dim UIThread As New Thread(Sub()
                                           UIContext = New WindowsFormsSynchronizationContext
                                           AddHandler Application.ThreadException, Sub(sender, e) Unhandled = e.Exception
                                           Receiver = New clsSendmessageReceiver
                                           GetNumber = Sub(Title As String, DefaultValue As String, Result As delIntegerResult) AskedNumber = Result
                                           Settings.Setting("LokKategorien") = ""
                                           Railway = New RailwayWindow
                                           Railway.Show()
                                           Lok = New clsLokOutput
                                           Lok.LoadPlugin(Host)
                                           Rail = New clsRailRoadNet
                                           Rail.LoadPlugin(Host)
                                           Ready.Set()
                                           Application.Run()
                                       End Sub) With {.IsBackground = True}
            UIThread.Start()
            Ready.WaitOne()
        End If
        Dim Failure As Exception = Nothing
        UIContext.Send(Sub()
                           Try
                               ' What a failed test left: its dialogs, their answers, the module's host.
                               Answering.ForEach(Sub(t) t.Dispose())
                               Answering.Clear()
                               For Each Left As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Railway).ToArray
                                   Left.Dispose()
                               Next
                               AlternativeFBModeController = Nothing
                               Lok.LoadPlugin(Host)
                               Rail.DefinitionListCleared()
                               Arrived(0)
                               Railway.Received.Clear()
                               Host.Raised.Clear()
                               Unhandled = Nothing
                               Body()
                               If Unhandled IsNot Nothing Then Throw Unhandled
                           Catch ex As Exception
                               Failure = ex
                           End Try
                       End Sub, Nothing)
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ' Pumps messages until the railway window holds Count messages, or for half a second when
    ' Count is 0; gives what it holds.
    Public Function Arrived(ByVal Count As Integer) As String()
        Dim Deadline As Date = Now.AddMilliseconds(If(Count = 0, 500, 5000))
        Do While (Count = 0 OrElse Railway.Received.Count < Count) AndAlso Now < Deadline
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return Railway.Received.ToArray
    End Function

    ' The railway program's report to the host's receiver window; gives the events raised.
    Public Function Report(ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As String()
        Host.Raised.Clear()
        SendMessage(clsSendmessageReceiver.hWnd, Msg, wParam, New IntPtr(lParam))
        Arrived(0)
        Return Host.Raised.ToArray
    End Function

    ' What Body writes to standard output, where the host's Info.Show writes.
    Public Function Shown(ByVal Body As Action) As String
        Dim Original As IO.TextWriter = Console.Out
        Dim Output As New IO.StringWriter
        Console.SetOut(Output)
        Try
            Body()
            Arrived(0)
        Finally
            Console.SetOut(Original)
        End Try
        Return Output.ToString
    End Function

    ' Answers the next form that opens, as a user would, with Answer.
    Public Sub WhenShown(ByVal Answer As Action(Of Form))
        Dim Before As Form() = Application.OpenForms.Cast(Of Form).ToArray
        Dim Timer As New Windows.Forms.Timer With {.Interval = 50}
        Answering.Add(Timer)
        AddHandler Timer.Tick, Sub()
                                   Dim Opened As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso Not Before.Contains(f))
                                   If Opened Is Nothing Then Exit Sub
                                   Timer.Dispose()
                                   Answer(Opened)
                               End Sub
        Timer.Start()
    End Sub

    Public Function Controls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) Controls(c).Concat({c}))
    End Function

    ' Whether a message box says Text: Mono's draws it from a field of its form.
    Public Function Says(ByVal Box As Form, ByVal Text As String) As Boolean
        Return Box.GetType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Any(Function(f) Text.Equals(f.GetValue(Box)))
    End Function

    ' Clicks the button with this text.
    Public Sub Click(ByVal Dialog As Form, ByVal Text As String)
        Controls(Dialog).OfType(Of Button).First(Function(b) b.Text = Text).PerformClick()
    End Sub

    ' Types Text into the dialog's text box and clicks OK, or Cancel for Nothing.
    Public Sub Type(ByVal Dialog As Form, ByVal Text As String)
        If Text Is Nothing Then
            Click(Dialog, "Cancel")
        Else
            Controls(Dialog).OfType(Of TextBox).First.Text = Text
            Click(Dialog, "OK")
        End If
    End Sub

    ' Plays a new action of Plugin with the answers given to the dialogs it opens, in turn;
    ' gives the kept action, or Nothing when CatchAddinfo rejects it.
    Public Function NewAction(ByVal Plugin As IOutput, ByVal ActionID As Integer, ByVal ParamArray Answers() As Action(Of Form)) As StrucAction?
        Dim TheAction As New StrucAction With {.ActionID = ActionID}
        Answer(Answers)
        If Plugin.CatchAddinfo(TheAction, False) Then Return TheAction
        Return Nothing
    End Function

    Public Function NewEvent(ByVal EventID As Integer, ByVal ParamArray Answers() As Action(Of Form)) As StrucEvent?
        Dim TheEvent As New StrucEvent(55, EventID, Nothing)
        Answer(Answers)
        If Rail.CatchAddinfo(TheEvent, False) Then Return TheEvent
        Return Nothing
    End Function

    Private Sub Answer(ByVal Answers() As Action(Of Form))
        If Answers.Length = 0 Then Exit Sub
        WhenShown(Sub(f)
                      Answer(Answers.Skip(1).ToArray)
                      Answers(0)(f)
                  End Sub)
    End Sub

    Public Function Typing(ByVal Text As String) As Action(Of Form)
        Return Sub(f) Type(f, Text)
    End Function

    Public Function Clicking(ByVal Text As String) As Action(Of Form)
        Return Sub(f) Click(f, Text)
    End Function

    ' Presses Key in the dialog, through libuser32.so as a keyboard message.
    Public Function Pressing(ByVal Key As Keys) As Action(Of Form)
        Return Sub(f) SendMessage(f.Handle, &H100, Key, IntPtr.Zero)
    End Function

    ' Remote keys, as the host hands them on while a plug-in has taken them over.
    Public Sub Press(ByVal ParamArray Codes() As Integer)
        For Each Code As Integer In Codes
            AlternativeFBModeController.TasteGedrückt("", Code, 0, 1)
        Next
    End Sub

    ' Runs the action as the host does for a bound remote key; gives what reaches the railway.
    Public Function Run(ByVal Plugin As IOutput, ByVal TheAction As StrucAction?, Optional ByVal Count As Integer = 1) As String()
        Railway.Received.Clear()
        Plugin.ExecuteAction(TheAction.Value.ActionID, TheAction.Value.AdditionalInformation)
        Return Arrived(Count)
    End Function
End Module
