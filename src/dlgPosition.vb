' Collects a block distance and a direction for a position command and sends it over the rail
' network. The value can be typed into the text box or entered with remote-control keys.
' GetPositionAndSend stores the message and first parameter, sets the shared remote mode to
' Position and registers this dialog as the key receiver, so key presses reach TasteGedrückt.
' TasteGedrückt edits the box or clicks the buttons. OK, Cancel and any other way of closing set
' the mode back to Standard and clear the receiver.
Imports X10Fernbedienung.modPublic
Imports X10Interfaces.modInfo

Public Class dlgPosition
    Inherits System.Windows.Forms.Form
    Implements IAlternativeFBModeController

    ''' <summary>
    ''' Maps remote command codes to the digits 0 to 9 that TasteGedrückt appends.
    ''' AddBuchstabenIndexe fills it.
    ''' </summary>
    Private BuchstabenIndexFinder As New Dictionary(Of Integer, Integer)(10)
    ''' <summary>
    ''' Kept from GetPositionAndSend until OK passes them to Sende.
    ''' </summary>
    Private mErsterParameter, mMsg As Integer

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Invalid input clears the box and returns with the dialog still open and the remote still
        ' in Position mode.
        If Not IsNumeric(txtBlockstrecke.Text) OrElse txtBlockstrecke.Text < 0 Then
            Info.Show(X10Interfaces.EnumInfowichtigkeit.Fehler, "Bitte eine Zahl eingeben oder Delete drücken")
            txtBlockstrecke.Text = ""
            Exit Sub
        End If
        FBMode = EnumFBMode.Standard
        AlternativeFBModeController = Nothing
        Dim Param2 As Integer = txtBlockstrecke.Text
        ' The second direction is sent as -(distance + 1), so 0 becomes -1 and 3 becomes -4. A
        ' distance of 0 in this direction therefore still gives a negative value.
        If optRichtung2.Checked = True Then
            Param2 = (Param2 + 1) * -1
        End If
        modRailRoadNet.Sende(mMsg, mErsterParameter, CType(Param2, IntPtr))
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        FBMode = EnumFBMode.Standard
        AlternativeFBModeController = Nothing
        Me.Close()
    End Sub

    Private Sub dlgPosition_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing by the title bar's close box or Alt+F4 hands the remote keys back as well.
        FBMode = EnumFBMode.Standard
        AlternativeFBModeController = Nothing
    End Sub

    ''' <summary>
    ''' Stores the parameters that OK later sends and routes remote keys to this instance until the
    ''' dialog closes.
    ''' </summary>
    Public Sub GetPositionAndSend(Msg As Integer, ErsterParameter As Integer)
        Me.AddBuchstabenIndexe()
        FBMode = EnumFBMode.Position
        AlternativeFBModeController = Me
        mErsterParameter = ErsterParameter
        mMsg = Msg
        Me.Show()
        Me.BringToFront()
        Me.Activate()


    End Sub

    Public Sub TasteGedrückt(ByVal bszCommand As String, ByVal eCommand As Integer, ByVal lAddress As Integer, ByVal EKeyState As Integer) Implements X10Fernbedienung.modPublic.IAlternativeFBModeController.TasteGedrückt
        ' Keys with any other state value are ignored.
        If EKeyState <> 1 Then Exit Sub
        Select Case eCommand
            Case 15 '#
                OK_Button.PerformClick()
                Exit Select
            Case 98 'Clear
                ' Clear on an empty box cancels the dialog; otherwise it removes the last
                ' character.
                If txtBlockstrecke.TextLength = 0 Then
                    Cancel_Button.PerformClick()
                Else
                    txtBlockstrecke.Text = txtBlockstrecke.Text.Substring(0, txtBlockstrecke.TextLength - 1)
                End If
                Exit Select
            Case 11, 12 '* und hoch
                If txtBlockstrecke.Text = "" Then txtBlockstrecke.Text = 1
                If IsNumeric(txtBlockstrecke.Text) Then
                    ' The numeric string is converted for the addition, so "4" becomes 5.
                    txtBlockstrecke.Text += 1
                End If
                Exit Select
            Case 13, 19 '* und runter
                If txtBlockstrecke.Text = "" Then txtBlockstrecke.Text = 1
                ' The down keys never lower the value below 1.
                If IsNumeric(txtBlockstrecke.Text) AndAlso txtBlockstrecke.Text > 1 Then
                    txtBlockstrecke.Text -= 1
                End If
                Exit Select
            Case 97 'Start
                ' The Start key switches between the two direction options.
                If optRichtung1.Checked = True Then
                    optRichtung2.Checked = True
                Else
                    optRichtung1.Checked = True
                End If
            Case Else
                ' Codes found in BuchstabenIndexFinder append their digit, so mapped 1 then 2
                ' gives "12". Unmapped codes do nothing.
                If BuchstabenIndexFinder.ContainsKey(eCommand) Then
                    txtBlockstrecke.Text &= BuchstabenIndexFinder(eCommand)
                End If
        End Select
    End Sub
    Private Sub AddBuchstabenIndexe()
        BuchstabenIndexFinder.Add(20, 0)
        BuchstabenIndexFinder.Add(44, 1)
        BuchstabenIndexFinder.Add(47, 2)
        BuchstabenIndexFinder.Add(42, 3)
        BuchstabenIndexFinder.Add(22, 4)
        BuchstabenIndexFinder.Add(27, 5)
        BuchstabenIndexFinder.Add(25, 6)
        BuchstabenIndexFinder.Add(23, 7)
        BuchstabenIndexFinder.Add(26, 8)
        BuchstabenIndexFinder.Add(21, 9)
    End Sub

End Class
