Imports Subsembly.Sepa

' Shows the pain document at pfad_sepadoc before it is sent: the own account, each payment
' and the total. "Ausführen" sets ausführen; a file that cannot be read leaves its error text in
' hab_fehler, which the caller writes to fertig.txt.
Public Class frm_Sepadoc_anzeigen
    Public pfad_sepadoc As String = String.Empty
    Public ausführen As Boolean = False
    Public hab_fehler As String = String.Empty

    Private Sub frm_Sepadoc_anzeigen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        dt.Columns.Add("Name")
        dt.Columns.Add("IBAN")
        dt.Columns.Add("BIC")
        dt.Columns.Add("Betrag", GetType(Decimal))
        dt.Columns.Add("Verwendungszweck")
        Dim summe As Decimal = 0
        Try
            Dim doc As SepaDocument = SepaDocument.NewDocument(pfad_sepadoc)
            Dim lastschrift As Boolean = (doc.MessageInfo.MessageType = SepaMessageType.PaymentInitiationDirectDebit)
            lbl_dokument.Text = If(lastschrift, "SEPA-Lastschrift", "SEPA-Überweisung") & ": " & pfad_sepadoc
            ' Transfers are paid from the debtor's account, direct debits collected to the
            ' creditor's; the counterparty of each payment is the other side.
            Dim msg As Object = doc.Message
            For Each pi As Object In msg.PaymentInformations
                Dim eigen As Object = If(lastschrift, pi.Creditor, pi.Debtor)
                Dim eigeniban As Object = If(lastschrift, pi.CreditorAccountIBAN, pi.DebtorAccountIBAN)
                lbl_konto.Text = If(lastschrift, "Gläubigerkonto: ", "Auftraggeberkonto: ") & eigen.Name & "  " & eigeniban.IBAN
                For Each tx As Object In pi.TransactionInformations
                    Dim partei As Object = If(lastschrift, tx.Debtor, tx.Creditor)
                    Dim iban As Object = If(lastschrift, tx.DebtorAccountIBAN, tx.CreditorAccountIBAN)
                    Dim bic As Object = If(lastschrift, tx.DebtorAgentBIC, tx.CreditorAgentBIC)
                    dt.Rows.Add(partei.Name, iban.IBAN, Convert.ToString(bic), tx.Amount, tx.RemittanceInformation)
                    summe += tx.Amount
                Next
            Next
        Catch ex As Exception
            hab_fehler = ex.Message
            lbl_dokument.Text = "Die SEPA-Datei konnte nicht gelesen werden: " & ex.Message
            sb_ausführen.Enabled = False
        End Try
        GridControl1.DataSource = dt
        GridView1.Columns("Betrag").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        GridView1.Columns("Betrag").DisplayFormat.FormatString = "N2"
        GridView1.BestFitColumns()
        lbl_summe.Text = dt.Rows.Count & " Zahlung(en), Summe: " & summe.ToString("N2") & " EUR"
    End Sub

    Private Sub sb_ausführen_Click(sender As Object, e As EventArgs) Handles sb_ausführen.Click
        ausführen = True
        Me.Close()
    End Sub

    Private Sub sb_abbrechen_Click(sender As Object, e As EventArgs) Handles sb_abbrechen.Click
        Me.Close()
    End Sub
End Class
