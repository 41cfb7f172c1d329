' One test for each task of clsLokOutput, through the plug-in as the host joins it.
Public Class LokOutputTests

    ''' <summary>
    ''' Running action 0 with 3 sets the standard loco that later actions send as wParam, so action
    ''' 3 gives code 6 wParam 3; a typed 256 is refused.
    ''' </summary>
    <Fact> Sub StandardLokIsSetWithinItsRange()
        OnUI(Sub()
                 Run(Lok, NewAction(Lok, 0, Typing("3")), 0)
                 Dim Faster As StrucAction? = NewAction(Lok, 3)
                 Assert.Equal({"code 6 wParam 3 lParam 0"}, Run(Lok, Faster))
                 Assert.Null(NewAction(Lok, 0, Typing("256")))
                 Dim AtRunTime As StrucAction? = NewAction(Lok, 1)
                 ' Action 1 asks for the number only when run; after the answers 4, 0 and 300, the
                 ' last assertion expects wParam 4, so 0 and 300 leave the loco unchanged.
                 For Each Number As Integer In {4, 0, 300}
                     Lok.ExecuteAction(AtRunTime.Value.ActionID, AtRunTime.Value.AdditionalInformation)
                     AskedNumber(Number)
                 Next
                 Assert.Equal({"code 6 wParam 4 lParam 0"}, Run(Lok, Faster))
             End Sub)
    End Sub

    <Fact> Sub SpeedAndDrivingActionsGoToTheStandardLok()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 ' Action 2 sends the typed speed as lParam of code 5, and 1500 is refused;
                 ' actions 3 to 5 map to codes 6 to 8, so action 4 gives code 7.
                 Assert.Equal({"code 5 wParam 3 lParam 500"}, Run(Lok, NewAction(Lok, 2, Typing("500"))))
                 Assert.Null(NewAction(Lok, 2, Typing("1500")))
                 For ActionID As Integer = 3 To 5
                     Assert.Equal({"code " & (ActionID + 3) & " wParam 3 lParam 0"}, Run(Lok, NewAction(Lok, ActionID)))
                 Next
             End Sub)
    End Sub

    <Fact> Sub FunctionIsStoredAfterItsModeAndSentAsModeCommand()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 ' The stored text puts the mode digit before the function number, so OK with
                 ' function 2 is "32" and goes out as code 11; the keys E and 2 give codes 9 and
                 ' 10 instead.
                 Dim Toggle As StrucAction? = NewAction(Lok, 6, Typing("2"), Clicking("OK"))
                 Assert.Equal("32", Toggle.Value.AdditionalInformation)
                 Assert.Equal({"code 11 wParam 3 lParam 2"}, Run(Lok, Toggle))
                 Assert.Equal({"code 9 wParam 3 lParam 2"}, Run(Lok, NewAction(Lok, 6, Typing("2"), Pressing(Keys.E))))
                 Assert.Equal({"code 10 wParam 3 lParam 2"}, Run(Lok, NewAction(Lok, 6, Typing("2"), Pressing(Keys.D2))))
                 Assert.Equal("31", NewAction(Lok, 6, Typing("1"), Pressing(Keys.U)).Value.AdditionalInformation)
                 ' Function 7 and a click on Abbrechen are both refused.
                 Assert.Null(NewAction(Lok, 6, Typing("7")))
                 Assert.Null(NewAction(Lok, 6, Typing("2"), Clicking("Abbrechen")))
             End Sub)
    End Sub

    <Fact> Sub ModesOfTheLocoControllerAreOffsetByAction()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 ' Each action sends the key as a sub-code of message 17 that grows with the
                 ' action: 8 with key 1 gives 1, 9 with key 2 gives 5, and 10 with key 3 gives 9.
                 Assert.Equal({"code 17 wParam 3 lParam 1"}, Run(Lok, NewAction(Lok, 8, Pressing(Keys.D1))))
                 Assert.Equal({"code 17 wParam 3 lParam 5"}, Run(Lok, NewAction(Lok, 9, Pressing(Keys.D2))))
                 Assert.Equal({"code 17 wParam 3 lParam 9"}, Run(Lok, NewAction(Lok, 10, Pressing(Keys.D3))))
             End Sub)
    End Sub

    <Fact> Sub SpeedControlAndRoutePlanningCommands()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 Assert.Equal({"code 18 wParam 3 lParam 300"}, Run(Lok, NewAction(Lok, 11, Typing("300"))))
                 Assert.Null(NewAction(Lok, 11, Typing("1001")))
                 ' These actions take no dialog and give sub-codes 10 to 19 in ActionID order, so
                 ' action 17 gives 14; action 16 is left out because it asks for a block when run.
                 Dim SubCode As Integer = 10
                 For Each ActionID As Integer In {12, 13, 14, 15, 17, 18, 19, 20, 21, 22}
                     Assert.Equal({"code 17 wParam 3 lParam " & SubCode}, Run(Lok, NewAction(Lok, ActionID)))
                     SubCode += 1
                 Next
             End Sub)
    End Sub

    <Fact> Sub TargetBlockIsAskedAtRunTime()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 Run(Lok, NewAction(Lok, 16), 0)
                 ' After Run returns, the number request waits in AskedNumber; answering 9 sends
                 ' code 19 with lParam 9.
                 AskedNumber(9)
                 Assert.Equal({"code 19 wParam 3 lParam 9"}, Arrived(1))
             End Sub)
    End Sub

    <Fact> Sub PositionDialogTakesRemoteKeys()
        OnUI(Sub()
                 Lok.ExecuteAction(0, "3")
                 Dim ToBlock As StrucAction? = NewAction(Lok, 7)
                 ' Action 7 opens the Blockstreckenwahl dialog without blocking Run, and Press
                 ' hands key codes straight to the controller the dialog installs; the first two
                 ' key sequences each send code 15 for loco 3.
                 Run(Lok, ToBlock, 0)
                 Assert.Equal("Blockstreckenwahl", Application.OpenForms.OfType(Of dlgPosition).Single.Text)
                 Press(27, 15)
                 Assert.Equal({"code 15 wParam 3 lParam 5"}, Arrived(1))
                 Run(Lok, ToBlock, 0)
                 Press(44, 47, 12, 19, 19, 98, 97, 15)
                 Assert.Equal({"code 15 wParam 3 lParam -2"}, Arrived(1))
                 ' Sending a position hands the remote keys back.
                 Assert.Equal(EnumFBMode.Standard, FBMode)
                 Run(Lok, ToBlock, 0)
                 ' Key 15 as the first key only shows this error and sends nothing; after the next
                 ' keys the dialog has let go of the remote keys.
                 Assert.Contains("Fehler: Bitte eine Zahl eingeben oder Delete drücken", Shown(Sub() Press(15)))
                 Press(19, 19, 98, 98)
                 Assert.Empty(Arrived(0))
                 Assert.Null(AlternativeFBModeController)
                 Run(Lok, ToBlock, 0)
                 ' Closed as the title bar's close box closes it.
                 Application.OpenForms.OfType(Of dlgPosition).Single.Close()
                 ' Closing the dialog directly hands the keys back as well.
                 Assert.Equal(EnumFBMode.Standard, FBMode)
                 Assert.Null(AlternativeFBModeController)
             End Sub)
    End Sub

    ''' <summary>
    ''' Actions 23 and 24 ask for the loco or block number, which becomes wParam of code 15 or 16;
    ''' an answer of 256 is refused before any dialog takes the keys.
    ''' </summary>
    <Fact> Sub GivenLocoOrBlockGoesToAPosition()
        OnUI(Sub()
                 Run(Lok, NewAction(Lok, 23), 0)
                 AskedNumber(8)
                 Press(22, 15)
                 Assert.Equal({"code 15 wParam 8 lParam 4"}, Arrived(1))
                 Run(Lok, NewAction(Lok, 24), 0)
                 AskedNumber(33)
                 Press(21, 97, 15)
                 Assert.Equal({"code 16 wParam 33 lParam -10"}, Arrived(1))
                 Run(Lok, NewAction(Lok, 23), 0)
                 AskedNumber(256)
                 Assert.Null(AlternativeFBModeController)
             End Sub)
    End Sub
End Class
