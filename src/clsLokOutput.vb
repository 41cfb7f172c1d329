''' <summary>
''' Acts as a host output plugin that turns configured actions into locomotive commands.
''' GetActionList supplies 25 action names, and each name's array index is its ActionID.
''' CatchAddinfo runs when an action is configured: it asks for and checks parameters, then stores
''' them as a string in AdditionalInformation along with a readable Description. ExecuteAction later
''' reads that string back and passes a command code, the StandardLok number and a parameter to
''' Sende. StandardLok is shared state that action 0 sets and most other actions address, while
''' actions 1, 16, 23 and 24 ask the host for a number through modExchange.GetNumber.
''' </summary>
Public Class clsLokOutput
    Implements X10Interfaces.IOutput

    ''' <summary>
    ''' Shared by every instance, so a value set through one instance is the target of later actions
    ''' on any instance; it starts at 0, and in this class only action 0 assigns it.
    ''' </summary>
    Friend Shared StandardLok As Integer

    Public Function GetActionList() As String() Implements X10Interfaces.IOutput.GetActionList
        ' An upper bound of 24 gives 25 entries. The position of each name is the ActionID that
        ' CatchAddinfo and ExecuteAction switch on, so inserting an entry in the middle shifts
        ' every later ID.
        Dim ret(24) As String

        ret(00) = "StandardLok ändern"
        ret(01) = "StandardLok zur Laufzeit setzen"
        ret(02) = "SL Geschwindigkeit setzen"
        ret(03) = "SL Geschwindigkeit erhöhen"
        ret(04) = "SL Geschwindigkeit verringern"
        ret(05) = "SL Richtungswechsel"
        ret(06) = "SL Funktion schalten"
        ret(07) = "LC (der SL) zu angegebener BS fahren"
        ret(08) = "LC ChaosModus schalten"
        ret(09) = "LC SpeedControlling schalten"
        ret(10) = "LC man. Routenplanung schalten"
        ret(11) = "SCCE (der SL) Geschwindigkeit setzen"
        ret(12) = "SCCE schneller"
        ret(13) = "SCCE langsamer"
        ret(14) = "RCCE links"
        ret(15) = "RCCE rechts"
        ret(16) = "RCCE benutzerdefinierte Richtung"
        ret(17) = "RCCE letzten Schritt widerrufen"
        ret(18) = "RCCE Planung abschicken"
        ret(19) = "RCCE Planung löschen"
        ret(20) = "RCCE Planung Pause schalten"
        ret(21) = "Ausführung stoppen"
        ret(22) = "Ausführung abbrechen"

        ' These two entries ask the host for their numbers when they run instead of addressing
        ' StandardLok.
        ret(23) = "Angegebene Lok zu angegebener BS fahren"
        ret(24) = "Lok auf ang. BS zu ang. BS fahren"

        Return ret
    End Function

    ''' <summary>
    ''' Returns True once the action is configured. A cancelled or non-numeric InputBox leaves
    ''' through Exit Function, which returns the Boolean default False; an out-of-range value or a
    ''' dialog answer of 0 also returns False.
    ''' </summary>
    Public Function CatchAddinfo(ByRef TheAction As X10Interfaces.StrucAction, ByVal IsEdit As Boolean) As Boolean Implements X10Interfaces.IOutput.CatchAddinfo
        Select Case TheAction.ActionID
            Case 0
                Dim AI As String = InputBox("Bitte geben Sie die Nummer der Lok ein. Geben Sie eine Loknummer ein, die nicht existiert, um die Auswahl zu löschen.", "Standardlok setzen")
                If Not IsNumeric(AI) Then Exit Function
                ' Accepts 0 to 255 inclusive.
                If CInt(AI) > 255 Or CInt(AI) < 0 Then
                    Return False
                End If
                TheAction.Description = "Standardlok setzen: " & AI
                TheAction.AdditionalInformation = AI
                Return True
            Case 2
                Dim AI As String = InputBox("Bitte geben Sie die Geschwindigkeit als Wert zwischen 0 und 1000 ein.", "Geschwindigkeit", CInt(TheAction.AdditionalInformation))
                If Not IsNumeric(AI) Then Exit Function
                ' Accepts speeds 0 to 1000 inclusive; the same range check is repeated for case
                ' 11.
                If CInt(AI) > 1000 Or CInt(AI) < 0 Then
                    Return False
                End If
                TheAction.Description = "SL Geschwindigkeit: " & CInt(AI)
                TheAction.AdditionalInformation = CInt(AI)
                Return True
            Case 6
                ' The default shown is the function number, which is kept as the second character
                ' of the stored value.
                Dim AI As String = InputBox("Bitte geben Sie die Funktionsnummer (0-4) an.", "Funktionsnumer", Zeichen(TheAction.AdditionalInformation, 1))
                If Not IsNumeric(AI) Then Exit Function
                If CInt(AI) < 0 Or CInt(AI) > 4 Then
                    Return False
                End If
                Dim dlg As New dlgAnAus
                ' Preselects the previously stored mode, taken from the first character; a result
                ' of 0 means the dialog was cancelled.
                Dim Modus As Integer = dlg.GetModus(Val(Zeichen(TheAction.AdditionalInformation, 0)))
                dlg.Dispose()
                If Modus = 0 Then
                    Return False
                End If
                TheAction.Description = "SL Funktion " & CInt(AI) & dlgAnAus.GetDescr(Modus)
                ' This is string concatenation, not addition: mode 3 (toggle) with function 2 is
                ' stored as "32". Each part stays a single digit because of the 1-3 and 0-4
                ' ranges.
                TheAction.AdditionalInformation = Modus & CInt(AI)
                Return True
            Case 8, 9, 10
                Dim dlg As New dlgAnAus
                Dim Modus As Integer = dlg.GetModus(CInt(TheAction.AdditionalInformation))
                dlg.Dispose()
                If Modus = 0 Then
                    Return False
                End If
                ' Stores only the mode 1-3; ExecuteAction adds an offset that depends on the
                ' ActionID.
                TheAction.AdditionalInformation = Modus
                TheAction.Description = IIf(TheAction.ActionID = 8, "LC ChaosModus", _
                                        IIf(TheAction.ActionID = 9, "LC SpeedControlling", _
                                                                     "LC man. Routenplanung")) & _
                                                                     dlgAnAus.GetDescr(Modus)
                Return True
            Case 11
                Dim AI As String = InputBox("Bitte geben Sie die Geschwindigkeit als Wert zwischen 0 und 1000 ein.", "Geschwindigkeit", CInt(TheAction.AdditionalInformation))
                If Not IsNumeric(AI) Then Exit Function
                If CInt(AI) > 1000 Or CInt(AI) < 0 Then
                    Return False
                End If
                TheAction.Description = "SCCE Geschwindigkeit: " & CInt(AI)
                TheAction.AdditionalInformation = CInt(AI)
                Return True
            Case Else
                'assign Description
                TheAction.Description = GetActionList(TheAction.ActionID)
                Return True 'Kein Addinfo nötig
        End Select
    End Function

    ''' <summary>
    ''' Every parameter comes from the AdditionalInformation string that CatchAddinfo produced for
    ''' the same ActionID, so the two Select blocks must stay in step.
    ''' </summary>
    Public Sub ExecuteAction(ByRef ActionID As Integer, ByRef AdditionalInformation As String) Implements X10Interfaces.IOutput.ExecuteAction
        Select Case ActionID
            Case 0
                StandardLok = CInt(AdditionalInformation)

            Case 1
                ' SetTo is assigned before GetNumber is called. Cases 1, 16, 23 and 24 all pass
                ' the same ExSetAddress callback and differ only in the SetTo value and the prompt
                ' text.
                SetTo = 1
                X10Interfaces.modExchange.GetNumber("Loknummer", "", AddressOf ExSetAddress)

            Case 2
                Sende(5, StandardLok, CInt(AdditionalInformation)) 'Geschwindigkeit setzen

            Case 3
                ' Codes 6 to 8 follow the speed code 5 as offsets 1 to 3.
                Sende(5 + 1, StandardLok) 'SL Geschwindgikeit erhöhen
            Case 4
                Sende(5 + 2, StandardLok) 'SL Geschwindgkeit verringern
            Case 5
                Sende(5 + 3, StandardLok) 'SL Richtungswechsel

            Case 6
                ' The command code is 8 plus the mode, so on, off and toggle give 9, 10 and 11.
                ' For example, a stored "32" sends code 11 with function 2.
                Sende(5 + CInt(Zeichen(AdditionalInformation, 0)) + 3, StandardLok, CInt(Zeichen(AdditionalInformation, 1))) 'SL Funktion schalten


            Case 7
                Dim dlg As New dlgPosition
                dlg.GetPositionAndSend(15, StandardLok) 'SL LC zu BS

            Case 8
                ' Code 17 carries a sub-command in its parameter. Values 1-3 are chaos mode, 4-6
                ' speed controlling and 7-9 manual routing (the mode plus 0, 3 or 6), and the
                ' fixed values 10-19 serve the SCCE, RCCE and stop actions below. For example,
                ' ActionID 9 with mode 2 sends 5.
                Sende(17, StandardLok, CInt(AdditionalInformation)) 'LC Chaosmodus
            Case 9
                Sende(17, StandardLok, CInt(AdditionalInformation) + 3) 'Speed Controlling
            Case 10
                Sende(17, StandardLok, CInt(AdditionalInformation) + 6) 'manuelle Routenplanung

            Case 11
                ' Unlike the other SCCE actions, this one uses its own code 18, with the 0-1000
                ' speed as the parameter.
                Sende(18, StandardLok, CInt(AdditionalInformation)) 'SCCE Geschw setzen
            Case 12
                Sende(17, StandardLok, 10) 'SCCE schneller
            Case 13
                Sende(17, StandardLok, 11) 'SCCE langsamer
            Case 14
                Sende(17, StandardLok, 12) 'RCCE links
            Case 15
                Sende(17, StandardLok, 13) 'RCCE rechts

            Case 16 'RCCE benutzerdef Richtung
                SetTo = 5
                X10Interfaces.modExchange.GetNumber("ZielBS", "", AddressOf ExSetAddress)

            Case 17 'RCCE letzten Schritt widerrufen
                Sende(17, StandardLok, 14)
            Case 18 'RCCE Planung abschicken
                Sende(17, StandardLok, 15)
            Case 19 'RCCE Planung löschen
                Sende(17, StandardLok, 16)
            Case 20 'RCCE Planung Pause
                Sende(17, StandardLok, 17)
            Case 21 'Stop
                Sende(17, StandardLok, 18)
            Case 22 'Abbrechen
                Sende(17, StandardLok, 19)

            Case 23
                SetTo = 3
                X10Interfaces.modExchange.GetNumber("LokNummer", "", AddressOf ExSetAddress)
            Case 24
                SetTo = 4
                X10Interfaces.modExchange.GetNumber("BS-ID", "", AddressOf ExSetAddress)
        End Select
    End Sub

#Region "IPlugin Member"

    Public Sub ShowOptions() Implements X10Interfaces.IPluginBase.ShowOptions
        'none
    End Sub


    Public ReadOnly Property HasOptionWindow() As Boolean Implements X10Interfaces.IPluginBase.HasOptionWindow
        Get
            ' There is no option window, which is why ShowOptions does nothing.
            Return False
        End Get
    End Property

    Public ReadOnly Property PluginID() As Integer Implements X10Interfaces.IPluginBase.PluginID
        Get
            Return 58
        End Get
    End Property

    Public ReadOnly Property PluginName() As String Implements X10Interfaces.IPluginBase.PluginName
        Get
            Return "RRN LokOutput"
        End Get
    End Property

    Public ReadOnly Property PluginType() As X10Interfaces.EnumPluginType Implements X10Interfaces.IPluginBase.PluginType
        Get
            Return X10Interfaces.EnumPluginType.Output
        End Get
    End Property

    Public Sub LoadPlugin(ByRef mHost As X10Interfaces.IHost) Implements X10Interfaces.IPluginBase.LoadPlugin
        ' The parameter hides the module's mHost, which NeuErkennen reads, so it is handed on.
        modRailRoadNet.mHost = mHost
        If Handle = 0 Then
            NeuErkennen(False)
        End If
    End Sub

    Public Sub UnloadPlugin() Implements X10Interfaces.IPluginBase.UnloadPlugin

    End Sub

#End Region
End Class
