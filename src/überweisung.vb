Imports System.Data.OleDb
Imports Subsembly.Sepa

' Entry form for one open SEPA order in Bank: "über" is a transfer (debit_remitt 4), "abbu" a
' direct debit (debit_remitt 5). It is used through its default instance and shown non-modal.
Public Class überweisung
    ''' <summary>
    ''' Only "abbu" selects a direct debit, and ansicht, prüfen and sb_speichern compare against it.
    ''' prüfen's date check for scheduled orders needs exactly "über".
    ''' </summary>
    Private art As String = "über"
    ' ID of the Bank row being edited; empty while a new order is entered.
    Private id As String = String.Empty
    ' The ordering account as FinTS AcctNo (Bank.konummer) and its holder (Bank.name).
    Private kontonummer As String = String.Empty
    ''' <summary>
    ''' Written to Bank.name on save; konto_setzen always sets it together with kontonummer.
    ''' </summary>
    Private von_name As String = String.Empty

    ''' <summary>
    ''' Clears id before leeren and ansicht, so the title reads " erfassen" and sb_speichern inserts
    ''' a new row instead of updating one.
    ''' </summary>
    Public Sub starten(ByVal auftragsart As String)
        art = auftragsart
        id = String.Empty
        leeren()
        ansicht()
    End Sub

    ' Transfers pass 12 values, direct debits 16 (Form1.überweisung_bearbeiten and
    ' lastschrift_bearbeiten). For debits index 10 is the entry date, so the collection date is
    ' read again from the row.
    Public Sub startebearbeiten(ByVal werte() As String)
        ' More than 12 values means a direct debit; otherwise werte(9) decides, so 12 values with
        ' "abbu" at index 9 also give "abbu". With 12 or fewer values the array needs at least 10
        ' entries, or werte(9) throws.
        art = If(werte.Length > 12 OrElse werte(9) = "abbu", "abbu", "über")
        leeren()
        id = werte(0)
        te_iban.Text = werte(1)
        te_name.Text = werte(2)
        te_bic.Text = werte(3)
        te_betrag.Text = werte(4)
        te_zweck.Text = werte(5)
        te_referenz.Text = werte(6)
        ' The row is fetched again by ID for the holder name and the collection date. A
        ' non-numeric id makes CInt throw, and a missing row or a failed query (an empty table)
        ' makes Rows(0) throw.
        Dim zeile As DataRow = access.ACCESSAusführen("Select * from Bank where ID = ?", New OleDbParameter("@ID", CInt(id))).Rows(0)
        ' No IBAN is passed here, so the label shows "Konto " with the account number until
        ' another account is picked.
        konto_setzen(werte(7), zeile("name").ToString)
        If art = "abbu" Then
            If Not IsDBNull(zeile("execute_date")) Then dtp_ausführung.Value = zeile("execute_date")
            ' Only "1" selects the second entry; any other value falls back to the first.
            cb_art.SelectedIndex = If(werte(11) = "1", 1, 0)
            te_gläubiger.Text = werte(12)
            te_mandat.Text = werte(13)
            ' Stored either as the German label or as the ISO code.
            Dim i As Integer = Array.IndexOf(New String() {"OOFF", "FRST", "RCUR", "FNAL"}, werte(14))
            If i < 0 Then i = Math.Max(0, cb_lastschriftart.Items.IndexOf(werte(14)))
            cb_lastschriftart.SelectedIndex = i
            If IsDate(werte(15)) Then dtp_mandat.Value = CDate(werte(15))
        Else
            ' "00:00:00" or nothing means no execution date; the picker then keeps today.
            If IsDate(werte(10)) AndAlso CDate(werte(10)).Year > 1 Then dtp_ausführung.Value = CDate(werte(10))
            ' The flag is stored as the text "True", so any other value leaves the box unchecked.
            ce_termin.Checked = (werte(11) = "True")
        End If
        ' Runs after the fields are filled, so the title shows " bearbeiten" and the date picker's
        ' enabled state matches ce_termin.
        ansicht()
    End Sub

    Private Sub leeren()
        For Each te As DevExpress.XtraEditors.TextEdit In {te_name, te_iban, te_bic, te_betrag, te_zweck, te_referenz, te_gläubiger, te_mandat}
            te.Text = String.Empty
        Next
        konto_setzen(String.Empty, String.Empty)
        dtp_ausführung.Value = Date.Today
        dtp_mandat.Value = Date.Today
        ce_termin.Checked = False
        cb_art.SelectedIndex = 0
        cb_lastschriftart.SelectedIndex = 0
    End Sub

    Private Sub ansicht()
        Dim lastschrift As Boolean = (art = "abbu")
        Me.Text = If(lastschrift, "SEPA-Lastschrift", "SEPA-Überweisung") & If(id = String.Empty, " erfassen", " bearbeiten")
        lbl_name.Text = If(lastschrift, "Zahlungspflichtiger:", "Empfänger:")
        lbl_datum.Text = If(lastschrift, "Einzugsdatum:", "Ausführungsdatum:")
        ce_termin.Visible = Not lastschrift
        ' ce_termin_CheckedChanged repeats this rule whenever the box changes; a direct debit
        ' always takes a collection date.
        dtp_ausführung.Enabled = lastschrift OrElse ce_termin.Checked
        gc_lastschrift.Visible = lastschrift
        ' The buttons are anchored to the bottom and follow the height.
        Me.ClientSize = New Size(Me.ClientSize.Width, If(lastschrift, gc_lastschrift.Bottom, ce_termin.Bottom) + sb_speichern.Height + 20)
        Me.Show()
        Me.Activate()
    End Sub

    Private Sub konto_setzen(ByVal konto As String, ByVal inhaber As String, Optional ByVal iban As String = "")
        kontonummer = konto
        von_name = inhaber
        If konto = String.Empty Then
            lbl_konto.Text = "(kein Konto gewählt)"
        Else
            ' With an IBAN, as from sb_konto, the label shows the holder and the IBAN; without
            ' one, as from startebearbeiten, it shows e.g. "Muster  Konto 1234".
            lbl_konto.Text = inhaber & "  " & If(iban = String.Empty, "Konto " & konto, iban)
        End If
    End Sub

    Private Sub sb_konto_Click(sender As Object, e As EventArgs) Handles sb_konto.Click
        ' PIN_hinterlegen lists the accounts of the synchronised contacts; a double click picks one.
        Dim auswahl As New PIN_hinterlegen
        auswahl.Text = "Auftraggeberkonto wählen (Doppelklick auf das Konto)"
        auswahl.ShowDialog()
        ' An empty konummer leaves the previously chosen account in place.
        If auswahl.konummer <> String.Empty Then konto_setzen(auswahl.konummer, auswahl.acc_Name, auswahl.iban)
    End Sub

    Private Sub ce_termin_CheckedChanged(sender As Object, e As EventArgs) Handles ce_termin.CheckedChanged
        dtp_ausführung.Enabled = (art = "abbu") OrElse ce_termin.Checked
    End Sub

    ''' <summary>
    ''' Returns the message of the first failed check, or an empty string when all pass. The order
    ''' of the checks decides which message the user sees, and sb_speichern parses values that
    ''' passed here.
    ''' </summary>
    Private Function prüfen() As String
        Dim wer As String = If(art = "abbu", "Zahlungspflichtigen", "Empfängers")
        If kontonummer = String.Empty Then Return "Bitte wählen Sie das Auftraggeberkonto."
        If te_name.Text.Trim = String.Empty OrElse te_name.Text.Trim.Length > 70 Then Return "Bitte geben Sie den Namen des " & wer & " ein (höchstens 70 Zeichen)."
        ' SepaIBAN and SepaBIC refuse what the SEPA code could not send later.
        Try
            ' Only whether the constructors throw counts; the objects are discarded.
            Dim iban As New SepaIBAN(SepaIBAN.Capture(te_iban.Text))
        Catch ex As Exception
            Return "Die IBAN des " & wer & " ist ungültig."
        End Try
        Try
            Dim bic As New SepaBIC(te_bic.Text)
        Catch ex As Exception
            Return "Die BIC ist ungültig (8 oder 11 Zeichen)."
        End Try
        Dim betrag As Decimal
        ' Parsed with the current culture; the amount must be positive with at most two decimals.
        ' For example, "12,50" passes, while "12,505" and "0" fail.
        If Not Decimal.TryParse(te_betrag.Text.Trim, betrag) OrElse betrag <= 0 OrElse Decimal.Round(betrag, 2) <> betrag Then Return "Bitte geben Sie einen gültigen Betrag ein (z.B. 12,50)."
        If te_zweck.Text.Trim.Length > 140 Then Return "Der Verwendungszweck darf höchstens 140 Zeichen lang sein."
        If te_referenz.Text.Trim.Length > 35 Then Return "Die End-to-End-Referenz darf höchstens 35 Zeichen lang sein."
        ' A scheduled transfer needs a date after today; today itself is refused.
        If art = "über" AndAlso ce_termin.Checked AndAlso dtp_ausführung.Value.Date <= Date.Today Then Return "Das Ausführungsdatum einer Terminüberweisung muss in der Zukunft liegen."
        If art = "abbu" Then
            If te_gläubiger.Text.Trim = String.Empty Then Return "Bitte geben Sie die Gläubiger-ID ein."
            If te_mandat.Text.Trim = String.Empty Then Return "Bitte geben Sie die Mandatsreferenz ein."
            If dtp_mandat.Value.Date > Date.Today Then Return "Das Mandatsdatum darf nicht in der Zukunft liegen."
        End If
        Return String.Empty
    End Function

    Private Sub sb_speichern_Click(sender As Object, e As EventArgs) Handles sb_speichern.Click
        Dim fehler As String = prüfen()
        If fehler <> String.Empty Then
            MsgBox(fehler, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim lastschrift As Boolean = (art = "abbu")
        ' Every column the SEPA code reads without a NULL check gets a value; Mandat_Datum only
        ' matters for direct debits.
        Dim werte As New List(Of OleDbParameter) From {
            New OleDbParameter("@empName", te_name.Text.Trim),
            New OleDbParameter("@empaccnr", SepaIBAN.Capture(te_iban.Text)),
            New OleDbParameter("@empblz", te_bic.Text.Trim.ToUpper),
            New OleDbParameter("@betrag", Decimal.Parse(te_betrag.Text.Trim)),
            New OleDbParameter("@ueberwzweck1", te_zweck.Text.Trim),
            New OleDbParameter("@ueberwzweck2", te_referenz.Text.Trim),
            New OleDbParameter("@name", von_name),
            New OleDbParameter("@konummer", kontonummer),
            New OleDbParameter("@execute_date", dtp_ausführung.Value.Date),
            New OleDbParameter("@Terminausführung", Not lastschrift AndAlso ce_termin.Checked),
            New OleDbParameter("@Art", If(lastschrift, cb_art.SelectedIndex, 0)),
            New OleDbParameter("@GläubigerID", If(lastschrift, te_gläubiger.Text.Trim, String.Empty)),
            New OleDbParameter("@Mandat", If(lastschrift, te_mandat.Text.Trim, String.Empty)),
            New OleDbParameter("@Mandat_Datum", If(lastschrift, CObj(dtp_mandat.Value.Date), DBNull.Value)),
            New OleDbParameter("@Lastschriftart", If(lastschrift, cb_lastschriftart.Text, String.Empty))}
        ' The ? marks bind by position, so these names must stay in the order of the parameters in
        ' werte.
        Const spalten As String = "empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,execute_date,Terminausführung,Art,GläubigerID,Mandat,Mandat_Datum,Lastschriftart"
        If id = String.Empty Then
            ' Only a new row gets its type (5 direct debit, 4 transfer) and an entry date; an
            ' update leaves both as stored. The INSERT has 17 markers: the 15 columns plus these
            ' two.
            werte.Add(New OleDbParameter("@debit_remitt", If(lastschrift, 5, 4)))
            werte.Add(New OleDbParameter("@datum", Date.Now.Date))
            access.ACCESSAusführen("INSERT INTO Bank (" & spalten & ",debit_remitt,datum) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)", werte.ToArray)
        Else
            werte.Add(New OleDbParameter("@ID", CInt(id)))
            ' Replace turns "a,b,c" into "a=?,b=?,c", and the appended "=?" completes the last
            ' pair, giving 15 assignments. The ID added above binds to the final ? after WHERE.
            access.ACCESSAusführen("UPDATE Bank SET " & spalten.Replace(",", "=?,") & "=? WHERE ID = ?", werte.ToArray)
        End If
        ' The list in Form1 is reloaded before this form closes, so the saved row shows at once.
        Form1.laden()
        Me.Close()
    End Sub

    Private Sub sb_abbrechen_Click(sender As Object, e As EventArgs) Handles sb_abbrechen.Click
        Me.Close()
    End Sub
End Class
