''' <summary>
''' Modal dialog that asks whether something is switched on, off or toggled and reports the choice
''' as a mode number: 1 on, 2 off, 3 toggle, and 0 for a cancel or no selection. GetModus preselects
''' a choice and shows the dialog. GetDescr turns a mode into the text suffix used in action
''' descriptions.
''' </summary>
Public Class dlgAnAus

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' A DefaultValue outside 1-3 preselects nothing and leaves the radio buttons as they are.
    ''' </summary>
    Public Function GetModus(ByVal DefaultValue As Integer) As Integer
        Select Case DefaultValue
            Case 1
                optEinschalten.Checked = True
            Case 2
                optAusschalten.Checked = True
            Case 3
                optUmschalten.Checked = True
        End Select
        Return GetModus()
    End Function

    Public Function GetModus() As Integer
        ' A cancel returns 0 before the radio buttons are read, so callers treat 0 as an abort.
        If ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return 0
        If optEinschalten.Checked Then Return 1
        If optAusschalten.Checked Then Return 2
        If optUmschalten.Checked Then Return 3
        Return 0
    End Function

    ''' <summary>
    ''' Digit keys on either keypad row, or the initials E, A and U, pick a mode and confirm at
    ''' once, just like OK.
    ''' </summary>
    Private Sub dlgAnAus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.NumPad1, Keys.D1, Keys.E
                optEinschalten.Checked = True
                OK_Button.PerformClick()
            Case Keys.NumPad2, Keys.D2, Keys.A
                optAusschalten.Checked = True
                OK_Button.PerformClick()
            Case Keys.NumPad3, Keys.D3, Keys.U
                optUmschalten.Checked = True
                OK_Button.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' The leading space lets callers append the result directly to a name; unknown modes,
    ''' including 0, add nothing.
    ''' </summary>
    Public Shared Function GetDescr(ByVal FromModus As Integer) As String
        Select Case FromModus
            Case 1
                Return " an"
            Case 2
                Return " aus"
            Case 3
                Return " an/aus"
            Case Else
                Return ""
        End Select
    End Function
End Class
