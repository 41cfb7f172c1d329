''' <summary>
''' Shows and edits the locomotive-to-category assignments held in the LokKategorien dictionary of
''' the clsRailRoadNet passed to the constructor. Adding and deleting change that dictionary
''' immediately and keep the combo box in step with it. Because of this, both closing buttons only
''' close the form.
''' </summary>
Public Class frmEinstellungen
    Private MyCls As clsRailRoadNet

    Public Sub New(ByVal mCls As clsRailRoadNet)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        MyCls = mCls
        FillLists()
    End Sub

    Private Sub FillLists()
        ' Item text has the form "Lok <number>: Kategorie <category>", which the delete handler
        ' parses back to get the key.
        For Each kV As KeyValuePair(Of Byte, Integer) In MyCls.LokKategorien
            cboLokKategorien.Items.Add("Lok " & kV.Key & ": Kategorie " & kV.Value)
        Next
    End Sub

    Private Sub cmdSchließen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSchließen.Click
        Me.Close()
    End Sub

    Private Sub cmdAddLokKat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLokKat.Click
        ' Each locomotive may have only one category; a number that is already assigned is refused
        ' with a message.
        If MyCls.LokKategorien.ContainsKey(CByte(numLokNummer.Value)) Then
            MessageBox.Show("Diese Lok ist bereits einer Kategorie zugeordnet!")
            Exit Sub
        End If
        MyCls.LokKategorien.Add(CByte(numLokNummer.Value), CInt(numLokKategorie.Value))
        cboLokKategorien.SelectedIndex = cboLokKategorien.Items.Add("Lok " & numLokNummer.Value & ": Kategorie " & numLokKategorie.Value)
    End Sub

    Private Sub cmdDeleteLokKat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteLokKat.Click
        If cboLokKategorien.SelectedIndex < 0 Then Exit Sub
        Dim s As String = cboLokKategorien.Items(cboLokKategorien.SelectedIndex)
        ' Reads the locomotive number between position 4 and the colon, so "Lok 12: Kategorie 3"
        ' gives 12.
        Dim bKey As Byte = CByte(s.Substring(4, s.IndexOf(":") - 4))

        cboLokKategorien.Items.RemoveAt(cboLokKategorien.SelectedIndex)
        MyCls.LokKategorien.Remove(bKey)
    End Sub

    Private Sub cmdSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSpeichern.Click
        Me.Close()
    End Sub
End Class
