' Connects a host plugin framework to an external program's window found by the title
' "RRNSMInput". Actions are sent to that window as numbered messages offset from WM_USER, and
' messages delivered through clsSendmessageReceiver.MessageReceived become host events. The module
' holds shared state: the target handle, the host reference set in LoadPlugin, and SetTo, which
' decides what ExSetAddress does with a number obtained at runtime. clsRailRoadNet asks the user
' for parameters in its CatchAddinfo methods and encodes them as AdditionalInformation strings.
' ExecuteAction and SendmessageReceived decode those strings, and events are only raised while
' their EventNeeded flag is set by the definition-list callbacks.
Imports X10Interfaces
Imports X10Interfaces.modInfo
Imports X10Fernbedienung
Imports System.Windows.Forms

Module modRailRoadNet

Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal wParam As Int32, ByVal lParam As IntPtr) As Int32
''' <summary>
''' Passing vbNullString as the class name makes the lookup match on the window title alone; the
''' Int32 result is widened into the IntPtr Handle by the caller.
''' </summary>
Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindow" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal strClassName As String, ByVal strWindowName As String) As Int32
''' <summary>
''' Zero means no window was found; every Sende overload targets whatever value this holds at the
''' time of the call.
''' </summary>
Friend Handle As IntPtr
''' <summary>
''' Incoming messages are accepted only when strictly between WM_USER and WM_USER_END.
''' </summary>
Friend Const WM_USER As Long = 1024
Friend Const WM_USER_END As Long = 32767

''' <summary>
''' Set in LoadPlugin and cleared in UnloadPlugin; NeuErkennen and SendmessageReceived dereference
''' it, so both need the plugin to be loaded.
''' </summary>
Friend mHost As IHost


    ''' <summary>
    ''' The ElseIf is also reached when the window was not found but ShowNegative is False; it sends
    ''' message 14 with wParam 1 and passes clsSendmessageReceiver.hWnd as lParam whenever Not
    ''' InstanceID evaluates to True.
    ''' </summary>
    Friend Sub NeuErkennen(ByVal ShowNegative As Boolean)
        Handle = CType(0, IntPtr)
        Handle = FindWindow(vbNullString, "RRNSMInput")
        If Handle = 0 AndAlso ShowNegative Then
            Info.Show(EnumInfowichtigkeit.KritischerFehler, "RailRoad.NET konnte nicht erkannt werden.")
        ElseIf Not mHost.GetAdvancedController.InstanceID Then
            Sende(14, 1, clsSendmessageReceiver.hWnd)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the branch ExSetAddress takes and must be assigned before the number prompt is
    ''' started, as ExecuteAction does for action 8 with the value 2.
    ''' </summary>
    Friend SetTo As Integer

    ''' <summary>
    ''' Callback that receives the number. Example: with SetTo 5 and NewAddress 3, it calls
    ''' Sende(19, StandardLok, 3), which sends message 1043 with lParam 3.
    ''' </summary>
    Friend Sub ExSetAddress(ByVal NewAddress As Integer)
        Select Case SetTo
            Case 1
                ' Numbers outside 1 to 255 are ignored without any message, leaving StandardLok
                ' unchanged.
                If NewAddress < 256 And NewAddress > 0 Then
                    clsLokOutput.StandardLok = NewAddress
                End If

            Case 2
                clsRailRoadNet.StartWeiche = NewAddress

            Case 3
                ' Case 3 enforces the same 1 to 255 range by leaving the method; case 4 has no
                ' range check.
                If NewAddress > 255 Or NewAddress < 1 Then Exit Sub
                Dim dlg As New dlgPosition
                dlg.GetPositionAndSend(15, NewAddress)

            Case 4
                Dim dlg As New dlgPosition
                dlg.GetPositionAndSend(16, NewAddress)

            Case 5
                Sende(19, clsLokOutput.StandardLok, CType(NewAddress, IntPtr))
        End Select
    End Sub

    ''' <summary>
    ''' Every message number is offset by WM_USER. For example, Sende(13, 7) sends message 1037 with
    ''' wParam 7, and the return value of SendMessage is discarded.
    ''' </summary>
    Friend Sub Sende(ByVal Message As Integer, ByVal Param As Integer, ByVal lParam As IntPtr)
        SendMessage(Handle, WM_USER + Message, Param, lParam)
    End Sub

    ''' <summary>
    ''' The shorter overloads pass zero for the parameters they omit.
    ''' </summary>
    Friend Sub Sende(ByVal Message As Integer, ByVal Param As Integer)
        SendMessage(Handle, WM_USER + Message, Param, 0)
    End Sub
    Friend Sub Sende(ByVal Message As Integer)
        SendMessage(Handle, WM_USER + Message, 0, 0)
    End Sub

    Friend Function Zeichen(ByVal Str As String, ByVal Index As Integer) As String
        ' This returns an empty string for Nothing and when Index is at or past the end instead
        ' of letting Substring throw.
        If Len(Str) <= Index Then Return ""
        ' For example, Zeichen("abc", 1) returns "b"; a negative Index passes the length check and
        ' reaches Substring.
        Return Str.Substring(Index, 1)
    End Function

End Module

''' <summary>
''' Acts as both an output plugin (actions) and an input plugin (events); MyPluginID is the source
''' ID stamped on every event it raises.
''' </summary>
Public Class clsRailRoadNet
    Implements IOutput
    Implements IInput

    Const MyPluginID As Integer = 55

    ''' <summary>
    ''' Base number added by actions 9 and 10. It is set by action 7 or, at runtime, by ExSetAddress
    ''' with SetTo 2.
    ''' </summary>
    Friend Shared StartWeiche As Integer

    ''' <summary>
    ''' Five flags indexed by event ID 0 to 4, the same order as GetEventList.
    ''' </summary>
    Dim EventNeeded(4) As Boolean

    Public ReadOnly Property HasOptionWindow() As Boolean Implements X10Interfaces.IPluginBase.HasOptionWindow
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property PluginID() As Integer Implements X10Interfaces.IPluginBase.PluginID
        Get
            Return MyPluginID
        End Get
    End Property

    Public ReadOnly Property PluginName() As String Implements X10Interfaces.IPluginBase.PluginName
        Get
            Return "RailRoad.NET"
        End Get
    End Property

    Public ReadOnly Property PluginType() As X10Interfaces.EnumPluginType Implements X10Interfaces.IPluginBase.PluginType
        Get
            Return EnumPluginType.Input_Output
        End Get
    End Property

    ''' <summary>
    ''' The order of steps matters: mHost must be assigned before NeuErkennen dereferences it.
    ''' Detection runs silently, and only when no handle is stored yet from an earlier load.
    ''' </summary>
    Public Sub LoadPlugin(ByRef xHost As X10Interfaces.IHost) Implements X10Interfaces.IPluginBase.LoadPlugin
        AddHandler clsSendmessageReceiver.MessageReceived, AddressOf SendmessageReceived
        mHost = xHost
        ÖffneKategorien()
        If Handle = 0 Then
            NeuErkennen(False)
        End If
    End Sub

    ''' <summary>
    ''' The categories are saved after the modal dialog closes, however it was closed.
    ''' </summary>
    Public Sub ShowOptions() Implements X10Interfaces.IPluginBase.ShowOptions
        Dim Einstellungen As New frmEinstellungen(Me)
        Einstellungen.ShowDialog()
        SaveKategorien()
    End Sub

    Public Sub UnloadPlugin() Implements X10Interfaces.IPluginBase.UnloadPlugin
        RemoveHandler clsSendmessageReceiver.MessageReceived, AddressOf SendmessageReceived
        mHost = Nothing
    End Sub

    ''' <summary>
    ''' The method returns False when input is not numeric or Cancel is chosen. Cases 6 and 10 store
    ''' a direction digit in front of the number: 1 for Yes (straight), 2 for No (round). For
    ''' example, Yes with "12" becomes "112".
    ''' </summary>
    Public Function CatchAddinfo(ByRef TheAction As X10Interfaces.StrucAction, ByVal IsEdit As Boolean) As Boolean Implements X10Interfaces.IOutput.CatchAddinfo
        Select Case TheAction.ActionID
            Case 5
                ' Cases 5, 7, 9 and 10 prefill the prompt with the previous value, while case 6
                ' always starts empty.
                Dim WeichennummerStr As String = InputBox("Bitte geben Sie die Weichennummer ein.", "Weichennummer", TheAction.AdditionalInformation)
                If Not IsNumeric(WeichennummerStr) Then Exit Function
                TheAction.Description = "Weiche " & CInt(WeichennummerStr) & " stellen"
                ' The raw text is stored, while the description uses CInt. So "12.6" is described
                ' as 13, and ExecuteAction later converts the stored text the same way.
                TheAction.AdditionalInformation = WeichennummerStr
                CatchAddinfo = True
            Case 6
                Dim WeichennummerStr As String = InputBox("Bitte geben Sie die Weichennummer ein.", "Weichennummer", "")
                If Not IsNumeric(WeichennummerStr) Then Exit Function

                Dim Weichenrichtung As MsgBoxResult = MessageBox.Show("Drücken Sie JA, um die Weiche Gerade (Grün) zu stellen oder drücken Sie NEIN, um die Weiche rund (Rot) zu stellen.", "Weichenrichtung", MessageBoxButtons.YesNoCancel)
                If Weichenrichtung = MsgBoxResult.Cancel Then Exit Function

                TheAction.Description = "Weiche " & CInt(WeichennummerStr) & IIf(Weichenrichtung = vbYes, " gerade", " rund") & " stellen"
                TheAction.AdditionalInformation = IIf(Weichenrichtung = vbYes, 1, 2) & CInt(WeichennummerStr)
                CatchAddinfo = True
            Case 7
                Dim StartWeicheStr As String = InputBox("Bitte geben Sie die Weichennummer ein.", "Weichennummer", TheAction.AdditionalInformation)
                If Not IsNumeric(StartWeicheStr) Then Exit Function
                TheAction.Description = "StartWeiche: " & CInt(StartWeicheStr)
                TheAction.AdditionalInformation = StartWeicheStr
                CatchAddinfo = True
            Case 9
                Dim WeichennummerStr As String = InputBox("Bitte geben Sie die Zahl, die zur StartWeiche addiert werden soll, ein. Wenn Sie den WeichenController mit 15 initialisiert haben, schaltet ""0"" die Weiche 15, ""2"" dagegen die 17", "Weichennummer", TheAction.AdditionalInformation)
                If Not IsNumeric(WeichennummerStr) Then Exit Function
                TheAction.Description = "Weiche " & CInt(WeichennummerStr) & " über SW stellen"
                TheAction.AdditionalInformation = WeichennummerStr
                CatchAddinfo = True
            Case 10
                Dim WeichennummerStr As String = InputBox("Bitte geben Sie die Zahl, die zur StartWeiche addiert werden soll, ein. Wenn Sie den WeichenController mit 15 initialisiert haben, schaltet ""0"" die Weiche 15, ""2"" dagegen die 17", "Weichennummer", TheAction.AdditionalInformation)
                If Not IsNumeric(WeichennummerStr) Then Exit Function

                Dim Weichenrichtung As MsgBoxResult = MessageBox.Show("Drücken Sie JA, um die Weiche Gerade (Grün) zu stellen oder drücken Sie NEIN, um die Weiche rund (Rot) zu stellen.", "Weichenrichtung", MessageBoxButtons.YesNoCancel)
                If Weichenrichtung = MsgBoxResult.Cancel Then Exit Function

                TheAction.Description = "Weiche " & CInt(WeichennummerStr) & " über SW " & IIf(Weichenrichtung = vbYes, " gerade", " rund") & " stellen"
                TheAction.AdditionalInformation = IIf(Weichenrichtung = vbYes, 1, 2) & CInt(WeichennummerStr)
                CatchAddinfo = True
            ' The description is taken from the action list by index, so the ID must be within 0
            ' to 12.
            Case Else
                TheAction.Description = GetActionList(TheAction.ActionID)
                CatchAddinfo = True
        End Select
    End Function

    ''' <summary>
    ''' Actions 1 to 4 are sent as their own message number. Actions 5 and 9 map to message 13,
    ''' actions 6 and 10 to message 12 with the direction digit as lParam, and actions 11 and 12 to
    ''' message 14 with wParam 6 or 7. IDs outside 0 to 12 do nothing.
    ''' </summary>
    Public Sub ExecuteAction(ByRef ActionID As Integer, ByRef AdditionalInformation As String) Implements X10Interfaces.IOutput.ExecuteAction
        Select Case ActionID
            Case 0
                NeuErkennen(True)
            Case 1, 2, 3, 4
                Sende(ActionID)
            Case 5
                Sende(13, AdditionalInformation)
            Case 6
                Sende(12, CInt(AdditionalInformation.Substring(1)), CType(CInt(AdditionalInformation.Substring(0, 1)), IntPtr))
            Case 7
                ' The string is converted implicitly, so non-numeric text raises an
                ' InvalidCastException here.
                StartWeiche = AdditionalInformation
            Case 8
                SetTo = 2
                GetNumber.Invoke("WeichenNummer", "", AddressOf ExSetAddress)
            Case 9
                Sende(13, StartWeiche + CInt(AdditionalInformation))
            Case 10
                ' Example: with StartWeiche 15 and "12", the direction is 1 and the number is 15 +
                ' 2 = 17, so Sende(12, 17, 1) is called, matching the prompt's example.
                Sende(12, StartWeiche + CInt(AdditionalInformation.Substring(1)), CType(CInt(AdditionalInformation.Substring(0, 1)), IntPtr))
            Case 11
                Sende(14, 6)
            Case 12
                Sende(14, 7)
        End Select
    End Sub

    ''' <summary>
    ''' Each array index equals the action ID that ExecuteAction and CatchAddinfo switch on.
    ''' </summary>
    Public Function GetActionList() As String() Implements X10Interfaces.IOutput.GetActionList
        Dim Actions(12) As String
        Actions(0) = "Neu erkennen"
        Actions(1) = "Anlage nothalten"
        Actions(2) = "Nothalt aufheben"
        Actions(3) = "Nothalt an/aus"
        Actions(4) = "RailRoad.NET beenden"
        Actions(5) = "Weiche stellen"
        Actions(6) = "Weiche in bestimmte Richtung stellen"
        Actions(7) = "StartWeiche setzen"
        Actions(8) = "StartWeiche zur Laufzeit setzen"
        Actions(9) = "Weiche über StartWeiche stellen"
        Actions(10) = "Weiche über SW in best. Richt. stellen"
        Actions(11) = "LokController-Verwaltung anzeigen"
        Actions(12) = "Auftragsverwaltung anzeigen"

        GetActionList = Actions
    End Function

    ''' <summary>
    ''' Subtracting 2258 selects the subtype, so only raw messages 2259, 2260 and 2261 are handled.
    ''' </summary>
    Sub SendmessageReceived(ByRef m As System.Windows.Forms.Message)
        If m.Msg > WM_USER And m.Msg < WM_USER_END Then
            Select Case m.Msg - 2258
                Case 1
                    ' LParam 1 to 5 selects event 0 to 4, and WParam becomes the additional
                    ' information. For example, LParam 2 with WParam 9 raises event 1 with 9. An
                    ' LParam outside 1 to 5 indexes past EventNeeded.
                    If EventNeeded(m.LParam.ToInt32 - 1) Then mHost.EventRaised(New StrucEvent(MyPluginID, m.LParam.ToInt32 - 1, CInt(m.WParam)))
                Case 2
                    ' WParam carries a status code: 3 is reported as information, and the other
                    ' codes are reported as critical errors.
                    Select Case m.WParam
                        Case 1
                            Info.Show(EnumInfowichtigkeit.KritischerFehler, "Konnte nicht ausgeführt werden!")
                        Case 2
                            Info.Show(EnumInfowichtigkeit.KritischerFehler, "Die angegebene Lok wurde nicht gefunden")
                        Case 3
                            Info.Show(EnumInfowichtigkeit.Info, "Als Auftrag hinzugefügt")
                        Case 4
                            Info.Show(EnumInfowichtigkeit.KritischerFehler, "Kein passender LokController gefunden")
                        Case 5
                            Info.Show(EnumInfowichtigkeit.KritischerFehler, "Falscher Executing-Mode")
                        Case Else
                            Info.Show(EnumInfowichtigkeit.KritischerFehler, "Unbekannter Fehler bei RRN!")
                    End Select
                Case 3
                    ' The texts take the forms that CatchAddinfo builds for events 2 and 4: LParam
                    ' alone, and WParam&LParam.
                    If EventNeeded(2) Then mHost.EventRaised(New StrucEvent(MyPluginID, 2, m.LParam.ToString))
                    If EventNeeded(4) Then mHost.EventRaised(New StrucEvent(MyPluginID, 4, m.WParam.ToString & "&" & m.LParam.ToString))
                    ' Event 3 is raised only for a WParam that has an entry in LokKategorien. Its
                    ' text joins the mapped category and LParam with "&", as CatchAddinfo stores it.
                    If EventNeeded(3) AndAlso _
                    LokKategorien.ContainsKey(m.WParam) Then _
                        mHost.EventRaised(New StrucEvent(MyPluginID, 3, LokKategorien(m.WParam) & "&" & m.LParam.ToString))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Maps a Byte key to a category number. It is filled from settings in LoadPlugin and written
    ''' back by SaveKategorien.
    ''' </summary>
    Public LokKategorien As New Dictionary(Of Byte, Integer)

    ''' <summary>
    ''' Returns False on any non-numeric entry and for event IDs outside 0 to 4. Events 3 and 4 are
    ''' stored as "first&amp;eventID". For example, category 4 with LokEvent 3 gives "4&amp;3" and
    ''' "LokEvent 3 aus Kategorie 4".
    ''' </summary>
    Public Function CatchAddinfo(ByRef TheEvent As X10Interfaces.StrucEvent, ByVal IsEdit As Boolean) As Boolean Implements X10Interfaces.IInput.CatchAddinfo
        Select Case TheEvent.EventID
            Case 0, 1
                Dim Rückmeldernummer As String = InputBox("Bitte geben Sie die Nummer des Rückmelders ein.", "Rückmeldernummer", TheEvent.AdditionalInformation)
                If Not IsNumeric(Rückmeldernummer) Then Exit Function
                If CInt(Rückmeldernummer) > 255 Or CInt(Rückmeldernummer) < 1 Then
                    MessageBox.Show("Der Wert muss zwischen 1 und 255 liegen!")
                    Exit Function
                End If

                ' The CByte conversion leaves the number in the 1 to 255 range that the check
                ' above already enforces.
                TheEvent.AdditionalInformation = CByte(Rückmeldernummer)
                TheEvent.Description = "Rückmelder " & CByte(Rückmeldernummer) & IIf(TheEvent.EventID = 0, " aus", " an")
                Return True
            Case 2
                TheEvent.AdditionalInformation = GetLokEventID()
                If Not IsNumeric(TheEvent.AdditionalInformation) Then Exit Function
                TheEvent.Description = "LokEvent " & TheEvent.AdditionalInformation
                Return True
            Case 3
                Dim LokKategorie As String = InputBox("Bitte geben Sie die ID der Lok-Kategorie ein, auf die dieses Ereignis reagieren soll.", "Lok-KategorieID")
                If Not IsNumeric(LokKategorie) Then Exit Function
                ' The first number is written before the second prompt, so a failed second prompt
                ' returns False with AdditionalInformation already changed.
                TheEvent.AdditionalInformation = LokKategorie

                LokKategorie = GetLokEventID()
                If Not IsNumeric(LokKategorie) Then Exit Function
                TheEvent.Description = "LokEvent " & LokKategorie & " aus Kategorie " & TheEvent.AdditionalInformation
                TheEvent.AdditionalInformation &= "&" & LokKategorie
                Return True
            Case 4
                Dim Loknummer As String = InputBox("Bitte geben Sie die Nummer der Lok ein, auf die dieses Ereignis reagieren soll.", "Lok-Nummer")
                If Not IsNumeric(Loknummer) Then Exit Function
                TheEvent.AdditionalInformation = Loknummer

                Loknummer = GetLokEventID()
                If Not IsNumeric(Loknummer) Then Exit Function
                TheEvent.Description = "LokEvent " & Loknummer & " von Lok " & TheEvent.AdditionalInformation
                TheEvent.AdditionalInformation &= "&" & Loknummer
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Returns the raw text; a cancelled box gives a string that fails the callers' IsNumeric
    ''' check.
    ''' </summary>
    Private Function GetLokEventID() As String
        Return InputBox("Bitte geben Sie die ID des LokEvents ein, auf das dieses Ereignis reagieren soll." & vbNewLine & vbNewLine & _
                        "Folgende LokEvents sind aktuell bekannt:" & vbNewLine & _
                        "1: Lok fährt los/sollte losfahren" & vbNewLine & _
                        "2: Lok ist kurz vor der Abbremsstelle" & vbNewLine & _
                        "3: Lok ist an der Abbremsstelle" & vbNewLine & _
                        "4: Lok hält an", "EventID")
    End Function

    ''' <summary>
    ''' After message 14 is sent with 3 and 5, every flag is cleared, so no event is raised until
    ''' definitions are loaded again.
    ''' </summary>
    Public Sub DefinitionListCleared() Implements X10Interfaces.IInput.DefinitionListCleared
        Sende(14, 3)
        Sende(14, 5)
        Dim i As Integer
        For i = 0 To EventNeeded.Length - 1
            EventNeeded(i) = False
        Next
    End Sub

    ''' <summary>
    ''' Feedback events 0 and 1 send message 14 with 2, and Lok events send it with 4. An EventID
    ''' outside 0 to 4 indexes past EventNeeded.
    ''' </summary>
    Public Sub EventLoadedToDefinitionList(ByRef TheEvent As X10Interfaces.StrucEvent) Implements X10Interfaces.IInput.EventLoadedToDefinitionList
        If TheEvent.EventID < 2 Then
            Sende(14, 2)
        Else
            Sende(14, 4)
        End If
        EventNeeded(TheEvent.EventID) = True
    End Sub

    ''' <summary>
    ''' Indices equal the event IDs used by EventNeeded and SendmessageReceived.
    ''' </summary>
    Public Function GetEventList() As String() Implements X10Interfaces.IInput.GetEventList
        Dim Events(4) As String

        Events(0) = "Rückmelder aus"
        Events(1) = "Rückmelder an"
        Events(2) = "LokEvent"
        Events(3) = "LokEvent (bestimmte Kategorie)"
        Events(4) = "LokEvent (bestimmte Lok)"

        GetEventList = Events
    End Function

    ''' <summary>
    ''' Example: {3→7, 10→2} is saved as "3&amp;7|10&amp;2|". The trailing separator yields an empty
    ''' piece on load, which is skipped because it has no "&amp;".
    ''' </summary>
    Public Sub SaveKategorien()
        Dim KategorienText As String = ""
        For Each Kv As KeyValuePair(Of Byte, Integer) In LokKategorien
            KategorienText &= Kv.Key & "&" & Kv.Value & "|"
        Next
        Settings.Setting("LokKategorien") = KategorienText
    End Sub

    ''' <summary>
    ''' Entries are added to the existing dictionary without clearing it first.
    ''' </summary>
    Private Sub ÖffneKategorien()
        Dim StringList() As String = Settings.Setting("LokKategorien").Split("|")
        Dim Position As Integer
        Dim Eintrag As String
        For Each Eintrag In StringList
            Position = Eintrag.IndexOf("&")
            If Position > -1 Then
                ' Add throws on a repeated key, and CByte throws for keys above 255.
                LokKategorien.Add(CByte(Eintrag.Substring(0, Position)), CInt(Eintrag.Substring(Position + 1)))
            End If
        Next
    End Sub

End Class
