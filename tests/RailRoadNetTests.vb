' One test for each task of clsRailRoadNet, through the plug-in as the host joins it.
Public Class RailRoadNetTests

    <Fact> Sub DetectsAndRegistersAtLoadOrSaysItIsMissing()
        OnUI(Sub()
                 ' While the window is renamed it is not found, so ExecuteAction shows a critical
                 ' error; Arrived(0) pumps for half a second after each rename.
                 Railway.Text = "closed"
                 Arrived(0)
                 Assert.Contains("KritischerFehler: RailRoad.NET konnte nicht erkannt werden.", Shown(Sub() Rail.ExecuteAction(0, "")))
                 Railway.Text = "RRNSMInput"
                 Arrived(0)
                 ' A plug-in loaded while the window can be found registers the receiver's handle
                 ' as code 14 with wParam 1. It is unloaded at once, so it does not keep listening
                 ' beside Rail.
                 Dim Loaded As New clsRailRoadNet
                 Loaded.LoadPlugin(Host)
                 Loaded.UnloadPlugin()
                 Assert.Equal({"code 14 wParam 1 lParam " & clsSendmessageReceiver.hWnd.ToInt64}, Arrived(1))
             End Sub)
    End Sub

    <Fact> Sub EmergencyStopAndQuitActionsSendTheirCodes()
        OnUI(Sub()
                 For ActionID As Integer = 1 To 4
                     ' Actions 1 to 4 take no dialog and send their own ID as the code, with both
                     ' parameters 0.
                     Assert.Equal({"code " & ActionID & " wParam 0 lParam 0"}, Run(Rail, NewAction(Rail, ActionID)))
                 Next
             End Sub)
    End Sub

    <Fact> Sub TurnoutActionSendsItsNumberAndCancelRejects()
        OnUI(Sub()
                 ' The typed turnout number goes out as wParam of code 13; Typing(Nothing) clicks
                 ' Cancel, and that refuses the action.
                 Assert.Equal({"code 13 wParam 12 lParam 0"}, Run(Rail, NewAction(Rail, 5, Typing("12"))))
                 Assert.Null(NewAction(Rail, 5, Typing(Nothing)))
             End Sub)
    End Sub

    <Fact> Sub TurnoutDirectionIsStoredBeforeTheNumber()
        OnUI(Sub()
                 ' The direction, 1 for Yes and 2 for No, is stored ahead of the number, so Yes
                 ' with 12 is "112", and the direction goes out as lParam of code 12.
                 Dim Straight As StrucAction? = NewAction(Rail, 6, Typing("12"), Clicking("Yes"))
                 Assert.Equal("112", Straight.Value.AdditionalInformation)
                 Assert.Equal({"code 12 wParam 12 lParam 1"}, Run(Rail, Straight))
                 Assert.Equal({"code 12 wParam 12 lParam 2"}, Run(Rail, NewAction(Rail, 6, Typing("12"), Clicking("No"))))
                 Assert.Null(NewAction(Rail, 6, Typing("12"), Clicking("Cancel")))
             End Sub)
    End Sub

    <Fact> Sub StartWeicheIsAddedToTheOffset()
        OnUI(Sub()
                 ' Action 7 with 15 sets a start turnout that actions 9 and 10 add to the typed
                 ' number, so 15 + 2 gives 17. Action 8 asks for the start turnout when run, and
                 ' after 20, the same 2 gives 22. Actions 5 and 6 above expect the typed number
                 ' unchanged.
                 Run(Rail, NewAction(Rail, 7, Typing("15")), 0)
                 Assert.Equal({"code 13 wParam 17 lParam 0"}, Run(Rail, NewAction(Rail, 9, Typing("2"))))
                 Assert.Equal({"code 12 wParam 17 lParam 2"}, Run(Rail, NewAction(Rail, 10, Typing("2"), Clicking("No"))))
                 Run(Rail, NewAction(Rail, 8), 0)
                 AskedNumber(20)
                 Assert.Equal({"code 13 wParam 22 lParam 0"}, Run(Rail, NewAction(Rail, 9, Typing("2"))))
             End Sub)
    End Sub

    <Fact> Sub ManagementWindowsAreAskedFor()
        OnUI(Sub()
                 ' The management windows are asked for with code 14, the same code as
                 ' registration, using wParam 6 and 7.
                 Assert.Equal({"code 14 wParam 6 lParam 0"}, Run(Rail, NewAction(Rail, 11)))
                 Assert.Equal({"code 14 wParam 7 lParam 0"}, Run(Rail, NewAction(Rail, 12)))
             End Sub)
    End Sub

    <Fact> Sub EventDefinitionsAreStoredAndAnnounced()
        OnUI(Sub()
                 ' Event 0 stores the sensor number as AdditionalInformation along with a
                 ' description; 300 is outside 1 to 255, so a warning box comes up and the event
                 ' is refused.
                 Dim Sensor As StrucEvent? = NewEvent(0, Typing("5"))
                 Assert.Equal("Rückmelder 5 aus [5]", Sensor.Value.Description & " [" & Sensor.Value.AdditionalInformation & "]")
                 Dim Warned As Boolean
                 Assert.Null(NewEvent(0, Typing("300"), Sub(Box)
                                                            Warned = Says(Box, "Der Wert muss zwischen 1 und 255 liegen!")
                                                            Click(Box, "OK")
                                                        End Sub))
                 Assert.True(Warned)
                 Dim LokEvent As StrucEvent? = NewEvent(2, Typing("1"))
                 Assert.Equal("1", LokEvent.Value.AdditionalInformation)
                 ' Events 3 and 4 ask twice and join both answers with &.
                 Assert.Equal("7&3", NewEvent(3, Typing("7"), Typing("3")).Value.AdditionalInformation)
                 Assert.Equal("42&1", NewEvent(4, Typing("42"), Typing("1")).Value.AdditionalInformation)
                 Rail.EventLoadedToDefinitionList(Sensor.Value)
                 Rail.EventLoadedToDefinitionList(LokEvent.Value)
                 Rail.DefinitionListCleared()
                 ' Defining a sensor event sends code 14 wParam 2 and a loco event sends wParam 4,
                 ' while clearing sends 3 and then 5; OnUI emptied Received beforehand, so these
                 ' four arrive alone.
                 Assert.Equal({"code 14 wParam 2 lParam 0", "code 14 wParam 4 lParam 0", "code 14 wParam 3 lParam 0", "code 14 wParam 5 lParam 0"}, Arrived(4))
             End Sub)
    End Sub

    <Fact> Sub SensorReportsRaiseEventsOnlyWhileDefined()
        OnUI(Sub()
                 ' OnUI cleared Rail's definitions, so sensor 5 raises nothing yet; once events 0
                 ' and 1 are defined for it, lParam 1 raises event 0 and lParam 2 raises event 1.
                 Assert.Empty(Report(2259, 5, 1))
                 Rail.EventLoadedToDefinitionList(New StrucEvent(55, 0, "5"))
                 Rail.EventLoadedToDefinitionList(New StrucEvent(55, 1, "5"))
                 Assert.Equal({"0 [5]"}, Report(2259, 5, 1))
                 Assert.Equal({"1 [5]"}, Report(2259, 5, 2))
             End Sub)
    End Sub

    <Fact> Sub ErrorReportsAreShown()
        OnUI(Sub()
                 For Each Expected As String In {"1 KritischerFehler: Konnte nicht ausgeführt werden!", "2 KritischerFehler: Die angegebene Lok wurde nicht gefunden",
                                                 "3 Info: Als Auftrag hinzugefügt", "4 KritischerFehler: Kein passender LokController gefunden",
                                                 "5 KritischerFehler: Falscher Executing-Mode", "9 KritischerFehler: Unbekannter Fehler bei RRN!"}
                     ' The digit that opens each expected line is converted from its string and
                     ' passed as wParam; Substring(2) drops the digit and the space, and Trim
                     ' drops the newline that Info.Show writes. Code 3 comes as Info, the others
                     ' as KritischerFehler.
                     Assert.Equal(Expected.Substring(2), Shown(Sub() Report(2260, Expected(0).ToString, 0)).Trim)
                 Next
             End Sub)
    End Sub

    <Fact> Sub LocomotiveEventsMatchTheDefinitions()
        OnUI(Sub()
                 Rail.LokKategorien(42) = 7
                 ' Loco 42 is put into category 7 by hand; before any definition exists, a loco
                 ' report raises nothing.
                 Assert.Empty(Report(2261, 42, 1))
                 For Each Definition As StrucEvent In {New StrucEvent(55, 2, "1"), New StrucEvent(55, 3, "7&1"), New StrucEvent(55, 4, "42&1")}
                     Rail.EventLoadedToDefinitionList(Definition)
                 Next
                 ' The expected order is event 2 with the bare lParam, then event 4 with the loco
                 ' and lParam joined by &, then event 3 for the loco's category. Loco 43 has no
                 ' category, so event 3 is missing, yet event 4 carries 43 even though its
                 ' definition names 42.
                 Assert.Equal({"2 [1]", "4 [42&1]", "3 [7&1]"}, Report(2261, 42, 1))
                 Assert.Equal({"2 [1]", "4 [43&1]"}, Report(2261, 43, 1))
                 ' Rail is shared by all tests, so the entry is taken out.
                 Rail.LokKategorien.Remove(42)
             End Sub)
    End Sub

    <Fact> Sub OptionsWindowKeepsCategoriesAcrossARestart()
        OnUI(Sub()
                 Dim Plugin As New clsRailRoadNet
                 WhenShown(Sub(Options)
                               ' The two NumericUpDown boxes are told apart by Maximum: 255 for
                               ' the loco and 1000 for the category.
                               Dim Loco As NumericUpDown = Controls(Options).OfType(Of NumericUpDown).First(Function(n) n.Maximum = 255)
                               Dim Category As NumericUpDown = Controls(Options).OfType(Of NumericUpDown).First(Function(n) n.Maximum = 1000)
                               Loco.Value = 42
                               Category.Value = 7
                               Click(Options, "+")
                               ' Adding 42 a second time brings up a modal box, so its answer is
                               ' set up before the second + is clicked.
                               WhenShown(Sub(Box)
                                             Assert.True(Says(Box, "Diese Lok ist bereits einer Kategorie zugeordnet!"))
                                             Click(Box, "OK")
                                         End Sub)
                               Click(Options, "+")
                               Loco.Value = 43
                               Click(Options, "+")
                               ' The restarted plug-in reads back only 42 with 7, so - took off 43
                               ' before Speichern saved.
                               Click(Options, "-")
                               Click(Options, "Speichern")
                           End Sub)
                 Plugin.ShowOptions()
                 ' A plug-in loaded after saving reads the pair back from Settings.
                 Dim Restarted As New clsRailRoadNet
                 Restarted.LoadPlugin(Host)
                 Restarted.UnloadPlugin()
                 Assert.Equal({New KeyValuePair(Of Byte, Integer)(42, 7)}, Restarted.LokKategorien)
                 Dim Listed As New frmEinstellungen(Restarted)
                 Assert.Equal({"Lok 42: Kategorie 7"}, Controls(Listed).OfType(Of ComboBox).Single.Items.Cast(Of String))
                 Listed.Dispose()
                 ' Emptying the setting keeps the saved pair out of plug-ins loaded later.
                 Settings.Setting("LokKategorien") = ""
             End Sub)
    End Sub

    <Fact> Sub UnloadedPluginNoLongerListens()
        OnUI(Sub()
                 Dim Plugin As New clsRailRoadNet
                 Plugin.LoadPlugin(Host)
                 Plugin.EventLoadedToDefinitionList(New StrucEvent(55, 2, "1"))
                 ' OnUI leaves Rail with no definitions, so only the new plug-in raises event 2;
                 ' once it is unloaded, it raises nothing for the same report.
                 Assert.Equal({"2 [1]"}, Report(2261, 42, 1))
                 Plugin.UnloadPlugin()
                 Assert.Empty(Report(2261, 42, 1))
             End Sub)
    End Sub
End Class
