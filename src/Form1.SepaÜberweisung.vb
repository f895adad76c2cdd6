' Handles the statement and SEPA parts of the main form: it prints the statement text, exports the
' statement grids, switches tab pages from the navigation bar, and sends single or bulk SEPA
' credit transfers. Both transfer routines follow the same path. They read Bank rows by ID, sync
' the sender account with Bankkonto_synchro_cn, pick the matching FinContact from fcf, choose the
' normal or scheduled builder, and create the message from the first pain format that builder
' supports. The finished SepaDocument is then either written to XML by SepaSpeichern or built into
' a FinOrder and sent with _SendOrderSEPA, and on success the rows go to erledigt_umfüllen. While
' a transfer is being prepared the form is disabled, and both routines enable it again before
' returning.
Imports DevExpress.XtraEditors
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid
Imports DevExpress.XtraNavBar
Imports System.Text
Imports DevExpress.Printing
Imports DevExpress.XtraTab
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports Subsembly.FinTS
Imports Subsembly.Sepa
Imports System.Net.Mail
Imports DevExpress.Utils


Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Each print page is handed to TextDrucken.Print together with the text box contents, a
        ' red brush and 12-point Monotype Corsiva italic, and the event arguments are passed on
        ' unchanged.
        TextDrucken.Print(PrintDocument1, statementTextBox, System.Drawing.Brushes.Red, "Monotype Corsiva", 12, Drawing.FontStyle.Italic, e)

    End Sub
    ''' <summary>
    ''' Exports the statement grid gc. The format follows the ending of the chosen file name, not
    ''' the selected filter. The comparison ignores case; a name with any other ending writes
    ''' nothing.
    ''' </summary>
    Private Sub export_kontoauszug(gc As GridControl)
        Dim save_file_dialog As New SaveFileDialog
        ' Checking before the dialog opens means that without a bound data source no file name is
        ' asked for and nothing is written.
        If gc.DataSource Is Nothing Then
            MsgBox("Es liegen keine Daten vor.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        save_file_dialog.Filter = ("CSV Datei (*.csv)|*.csv|HTML Datei (*.html)|*.html|PDF Datei (*.pdf)|*.pdf|XLS Datei (*.xls)|*.xls|Text Datei (*.txt)|*.txt")
        save_file_dialog.FilterIndex = 1
        save_file_dialog.RestoreDirectory = True
        Dim von As DateTime = bei_kontoauszüge_datum_start.EditValue
        Dim bis As DateTime = bei_kontoauszüge_datum_ende.EditValue
        ' The suggested name is built from the two date range editors in the current culture's
        ' short date format and ends in .csv. That ending matches FilterIndex 1, so accepting the
        ' suggestion unchanged gives a CSV export.
        save_file_dialog.FileName = ("Kontoauszüge " & von.ToShortDateString & "-" & bis.ToShortDateString & ".csv")
        If save_file_dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The name is lowercased before each ending test, so "Auszug.XLS" becomes "auszug.xls"
            ' and takes the ExportToXls branch. The endings are tested without a leading dot, in
            ' the order csv, html, pdf, xls, txt.
            If save_file_dialog.FileName.ToLower.EndsWith("csv") Then
                gc.ExportToCsv(save_file_dialog.FileName)
            ElseIf save_file_dialog.FileName.ToLower.EndsWith("html") Then
                gc.ExportToHtml(save_file_dialog.FileName)
            ElseIf save_file_dialog.FileName.ToLower.EndsWith("pdf") Then
                gc.ExportToPdf(save_file_dialog.FileName)
            ElseIf save_file_dialog.FileName.ToLower.EndsWith("xls") Then
                gc.ExportToXls(save_file_dialog.FileName)
            ElseIf save_file_dialog.FileName.ToLower.EndsWith("txt") Then
                gc.ExportToText(save_file_dialog.FileName)

            End If
        End If

    End Sub

    Private Sub BarButtonItem7_ItemClick(sender As Object, e As EventArgs) Handles BarButtonItem7.ItemClick

        ' The export depends on the visible tab: page 0 exports MT940, page 1 exports
        ' GridControl10 and page 2 exports GridControl9. Any other page exports nothing.
        Select Case XtraTabControl1.SelectedTabPageIndex
            Case 0
                export_mt940()
            Case 1
                export_kontoauszug(GridControl10)
            Case 2
                export_kontoauszug(GridControl9)

        End Select

    End Sub

    Private Sub NavBarItem36_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub


    Private Sub NavBarItem9_LinkClicked(sender As Object, e As NavBarLinkEventArgs)
        Me.InitializeComponent()
        daten_auswählen("über")

    End Sub




    Private Sub NavBarGroup1_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs) Handles NavBarGroup1.CalcGroupClientHeight
        ' Runs whenever NavBarGroup1 recalculates its client area, so every recalculation forces
        ' XtraTabControlme back to page 3.
        XtraTabControlme.SelectedTabPageIndex = 3
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is attached with AddHandler; it selects page 4.
    ''' </summary>
    Private Sub NavBarGroup2_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 4
    End Sub


    Private Sub NavBarItem10_LinkClicked(sender As Object, e As NavBarLinkEventArgs)

    End Sub

    Private Sub sepa_überweisung_2013(id As String, Optional NurSpeichern As Boolean = False)
        Dim dt As DataTable
        Dim konto As String
        Dim emp_account As String = String.Empty
        Dim emp_Name As String = String.Empty
        Dim emp_blz As String = String.Empty
        Dim betrag As String = String.Empty
        Dim empwzweck1 As String = String.Empty
        Dim empwzweck2 As String = String.Empty

        ' Loads exactly one Bank row through a parameterised query. Rows(0) is read without a
        ' count check, so an ID with no row throws here, outside any Try block.
        dt = access.ACCESSAusführen("Select * from Bank where ID = ?", New OleDbParameter("@ID", CInt(id)))
        emp_account = dt.Rows(0)("empaccnr")
        emp_Name = dt.Rows(0)("empName")
        emp_blz = dt.Rows(0)("empblz")
        betrag = dt.Rows(0)("betrag")
        empwzweck1 = dt.Rows(0)("ueberwzweck1")
        ' Only ueberwzweck2 is checked for DBNull, because a missing second text is allowed and
        ' later means no EndToEndId is set.
        If Not IsDBNull(dt.Rows(0)("ueberwzweck2")) Then empwzweck2 = dt.Rows(0)("ueberwzweck2")
        Dim terminausführung As Boolean = dt.Rows(0)("Terminausführung")
        Dim Ausführungsdatum As Date = dt.Rows(0)("execute_date")
        ' Name limit is 70 characters and remittance text limit is 140. Answering Yes cancels
        ' before anything is locked. Answering No continues with the over-long values.
        If emp_Name.Length > 70 Or empwzweck1.Length > 140 Then
            If MsgBox("Ein oder mehrere Ihrer Felder halten die vorgeschriebene höchstlänge an Zeichen nicht ein. Wollen sie den Vorgang abbrechen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        konto = dt.Rows(0).Item("konummer")
        ' If the account sync fails, the method returns before the cursor or the enabled state is
        ' touched, so there is nothing to restore.
        If Bankkonto_synchro_cn(konto) = False Then Exit Sub

        Dim agname As String = bankname_b(konto)

        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False

        Dim ag As New FinContact
        ' The loop does not stop at the first match, so with duplicate contact names the last one
        ' wins. If no name matches, ag stays the freshly created FinContact.
        For Each fc As FinContact In fcf
            If fc.ContactName = agname Then
                ag = fc
            End If
        Next

        Dim auftraggeberaccountinfo As FinAcctInfo
        ' Any failure to find the account in the contact's UPD ends the transfer. The user may
        ' open the banking admin form, and the form is unlocked manually because this exit lies
        ' outside the later Finally block.
        Try
            auftraggeberaccountinfo = ag.UPD.FindAccount(konto)
        Catch ex As Exception
            If MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                FORM_AFSADMIN.Run()
            End If
            Me.Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End Try
        Dim auftraggeberaccount As FinAcct = auftraggeberaccountinfo.Acct
        ' The debtor IBAN and BIC come from the bank's account data and cannot be entered here, so
        ' if either is missing the transfer stops with advice to sync the contact.
        If auftraggeberaccount.IBAN Is Nothing Then
            MessageBox.Show("IBAN des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die IBAN zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
            Me.Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If
        If auftraggeberaccount.BIC Is Nothing Then
            MessageBox.Show("BIC des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die BIC zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
            Me.Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If
        Dim builder As New FinSepaSingRemittBuilder(ag)
        Dim postdatedbuilder As New FinSepaSubmitPostdatedSingRemittBuilder(ag)
        Dim supp_formats() As String
        ' The scheduled flag of the row picks which builder's format list is used. Only the first
        ' supported format is used to choose the message type.
        If terminausführung = True Then
            supp_formats = postdatedbuilder.SupportedPainFormats
        Else
            supp_formats = builder.SupportedPainFormats
        End If
        If supp_formats.Length = 0 Then
            MessageBox.Show("SEPA Überweisungen werden nicht unterstützt.")
            Me.Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If

        ' The pain format string is mapped to a well-known ZKA message info. None means the format
        ' is not recognised, and no message can be created from it.
        Dim zkamessageinfo As SepaWellKnownMessageInfos = SepaMessageInfo.GetZkaWellKnownMessageInfo(supp_formats(0))
        If zkamessageinfo = SepaWellKnownMessageInfos.None Then
            MessageBox.Show("Unbekanntes Format für SEPA Überweisungen.")
            Me.Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If
        Dim messageinfo As SepaMessageInfo = SepaMessageInfo.Create(zkamessageinfo)


        Dim sepadocument As SepaDocument

        ' From here on, any exception, including a failed IBAN, BIC or amount conversion, is shown
        ' in full, and the Finally block unlocks the form.
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Enabled = False
            Dim message As SepaCreditTransferPaymentInitiation = messageinfo.NewMessage()

            Dim payinfo As New SepaCreditTransferPaymentInformation
            Dim tx As New SepaCreditTransferTransactionInformation

            Dim auftr As String = auftraggeberaccount.HolderName.Trim()
            message.InitiatingParty.Name = auftr
            payinfo.Debtor.Name = auftr

            payinfo.DebtorAccountIBAN = New SepaIBAN(auftraggeberaccount.IBAN)
            payinfo.DebtorAgentBIC = New SepaBIC(auftraggeberaccount.BIC)
            If terminausführung = True Then
                ' A scheduled date is applied only if it lies after the current moment. A date in
                ' the past or earlier today leaves RequestedExecutionDate unset.
                If Ausführungsdatum > Date.Now Then payinfo.RequestedExecutionDate = Ausführungsdatum
            End If
            tx.Creditor.Name = emp_Name.Trim
            ' The creditor IBAN is passed through SepaIBAN.Capture before construction, unlike the
            ' debtor IBAN, which is taken from the account data as it is.
            tx.CreditorAccountIBAN = New SepaIBAN(SepaIBAN.Capture(emp_account))
            tx.CreditorAgentBIC = New SepaBIC(emp_blz.Trim)
            ' Decimal.Parse uses the current culture, so under a German culture "12,50" gives
            ' 12.50. A value that cannot be parsed throws into the Catch block.
            tx.Amount = Decimal.Parse(betrag.Trim)

            ' The second purpose field becomes the EndToEndId and the first becomes the remittance
            ' text. A blank field, after trimming, leaves the matching property unset.
            Dim endtoendId As String = empwzweck2.Trim
            If endtoendId <> String.Empty Then tx.EndToEndId = endtoendId

            Dim reminfo As String = empwzweck1.Trim
            If reminfo <> String.Empty Then tx.RemittanceInformation = reminfo

            sepadocument = New SepaDocument(messageinfo, message)

            ' Each single transfer carries exactly one payment information block holding exactly
            ' one transaction.
            payinfo.TransactionInformations.Add(tx)
            message.PaymentInformations.Add(payinfo)

            ' In save-only mode nothing is sent, and the Bank row is not passed on.
            If NurSpeichern = True Then
                Call SepaSpeichern(sepadocument)
                Exit Sub
            End If

            Dim order As FinOrder
            If terminausführung = True Then
                ' The builder must match the format list chosen above, so the scheduled flag is
                ' tested again to build with the same builder.
                order = postdatedbuilder.Build(auftraggeberaccount, sepadocument)
            Else
                order = builder.Build(auftraggeberaccount, sepadocument)
            End If

            _SendOrderSEPA(order, ag, auftraggeberaccountinfo.IBAN, auftraggeberaccountinfo)
            ' Only a successful order hands the row to erledigt_umfüllen. A failed order leaves it
            ' in place so it can be sent again.
            If order.Success Then
                ms_fehler("Auftrag erfolgreich ausgeführt")
                erledigt_umfüllen(id)
            Else
                ms_fehler("Auftrag wurde nicht erfolgreich ausgeführt")
            End If


        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "Exception")

        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Writes the document as UTF-16 XML, because UnicodeEncoding with default settings is
    ''' little-endian with a byte order mark. Cancelling writes nothing and an error is shown in a
    ''' message. Cursor and form are re-enabled in every case, since both save paths return right
    ''' after this call.
    ''' </summary>
    Private Sub SepaSpeichern(aDoc As SepaDocument)
        Try
            ' Cancelling the dialog writes nothing, and any error is shown as a message.
            Dim enc As New System.Text.UnicodeEncoding()

            Using sfd As New SaveFileDialog()
                sfd.FileName = "sepa.xml"
                sfd.RestoreDirectory = True
                sfd.Filter = "XML (*.xml)|*.xml"
                If sfd.ShowDialog() = DialogResult.OK Then
                    Using writer As New System.Xml.XmlTextWriter(sfd.FileName, enc)
                        aDoc.WriteDocumentXml(writer)
                    End Using
                End If
            End Using
        Catch ex As Exception
            MsgBox("Die SEPA-Datei konnte nicht gespeichert werden: " & ex.Message, MsgBoxStyle.Critical)
        End Try

        Me.Cursor = Cursors.Default
        Me.Enabled = True
    End Sub


    ''' <summary>
    ''' Builds one bulk SEPA transfer from several Bank rows. All rows must be valid and use the same
    ''' account and scheduled flag, scheduled ones also the same execution date, otherwise nothing is
    ''' sent. NurSpeichern only saves XML, and NichtUmfüllen keeps the records from being moved
    ''' after success.
    ''' </summary>
    Private Sub sepa_sammel_überweisung_2013(ids() As String, Optional NichtUmfüllen As Boolean = False, Optional NurSpeichern As Boolean = False)

        ' The whole batch runs inside one Try block, so every Exit Sub below still passes through
        ' Finally and re-enables the form.
        Try
            Dim ag As New FinContact
            Dim konummer As String = String.Empty
            Dim istterminauftrag As Boolean = False
            Dim execute_date As Date

            Dim sepadocument As SepaDocument
            Dim builder As FinSepaMultRemittBuilder
            Dim postdatedbuilder As FinSepaSubmitPostdatedMultRemittBuilder
            Dim auftraggeberaccountinfo As FinAcctInfo
            Dim auftraggeberaccount As FinAcct
            ' All transactions from every row are collected in this single payment information
            ' block, which shares one debtor and one execution date.
            Dim payinfo As New SepaCreditTransferPaymentInformation
            Dim messageinfo As SepaMessageInfo
            Dim message As SepaCreditTransferPaymentInitiation
            Dim auftr As String
            Dim supp_formats() As String

            ' The string IDs are converted to Integer by the loop variable. A non-numeric ID
            ' throws and is reported by the outer handler.
            For Each id As Integer In ids
                Dim dt As DataTable
                Dim konto As String
                Dim emp_account As String = String.Empty
                Dim emp_Name As String = String.Empty
                Dim emp_blz As String = String.Empty
                Dim betrag As String = String.Empty
                Dim empwzweck1 As String = String.Empty
                Dim empwzweck2 As String = String.Empty

                ' Each ID loads its own Bank row. As in the single transfer, a missing row makes
                ' Rows(0) throw.
                dt = access.ACCESSAusführen("Select * from Bank where ID = " & id)
                emp_account = dt.Rows(0)("empaccnr")
                emp_Name = dt.Rows(0)("empName")
                emp_blz = dt.Rows(0)("empblz")
                betrag = dt.Rows(0)("betrag")
                empwzweck1 = dt.Rows(0)("ueberwzweck1")
                If Not IsDBNull(dt.Rows(0)("ueberwzweck2")) Then empwzweck2 = dt.Rows(0)("ueberwzweck2")
                Dim terminausführung As Boolean = dt.Rows(0)("Terminausführung")
                Dim Ausführungsdatum As Date = dt.Rows(0)("execute_date")


                If emp_Name.Length > 70 Or empwzweck1.Length > 140 Then
                    If MsgBox("Ein oder mehrere Ihrer Felder halten die vorgeschriebene höchstlänge an Zeichen nicht ein. Wollen sie den Vorgang abbrechen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                        ' Cancelling here drops the entire batch, not just this row, because
                        ' nothing is sent until the loop has finished.
                        Exit Sub
                    End If
                End If
                konto = dt.Rows(0).Item("konummer")
                ' konummer is empty only on the first row. That row syncs the account, finds the
                ' contact, checks IBAN and BIC, creates the builders and fills in the debtor.
                ' Every later row is only compared with it.
                If konummer = String.Empty Then
                    ' The first row's execution date becomes the reference that all later
                    ' scheduled rows must match.
                    execute_date = Ausführungsdatum
                    If Bankkonto_synchro_cn(konto) = False Then Exit Sub

                    Dim agname As String = bankname_b(konto)


                    For Each fc As FinContact In fcf
                        If fc.ContactName = agname Then
                            ag = fc
                        End If
                    Next

                    konummer = konto

                    istterminauftrag = terminausführung
                    Try
                        auftraggeberaccountinfo = ag.UPD.FindAccount(konto)
                    Catch ex As Exception
                        If MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                            FORM_AFSADMIN.Run()
                        End If
                        Exit Sub
                    End Try
                    auftraggeberaccount = auftraggeberaccountinfo.Acct
                    If auftraggeberaccount.IBAN Is Nothing Then
                        MessageBox.Show("IBAN des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die IBAN zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
                        Exit Sub
                    End If
                    If auftraggeberaccount.BIC Is Nothing Then
                        MessageBox.Show("BIC des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die BIC zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
                        Exit Sub
                    End If
                    builder = New FinSepaMultRemittBuilder(ag)
                    postdatedbuilder = New FinSepaSubmitPostdatedMultRemittBuilder(ag)
                    If terminausführung = True Then
                        supp_formats = postdatedbuilder.SupportedPainFormats
                    Else
                        supp_formats = builder.SupportedPainFormats
                    End If
                    If supp_formats.Length = 0 Then
                        MessageBox.Show("SEPA Überweisungen werden nicht unterstützt.")
                        Exit Sub
                    End If

                    Dim zkamessageinfo As SepaWellKnownMessageInfos = SepaMessageInfo.GetZkaWellKnownMessageInfo(supp_formats(0))
                    If zkamessageinfo = SepaWellKnownMessageInfos.None Then
                        MessageBox.Show("Unbekanntes Format für SEPA Überweisungen.")
                        Exit Sub
                    End If
                    messageinfo = SepaMessageInfo.Create(zkamessageinfo)
                    payinfo.Debtor.Name = auftraggeberaccount.HolderName.Trim()
                    payinfo.DebtorAccountIBAN = New SepaIBAN(auftraggeberaccount.IBAN)
                    payinfo.DebtorAgentBIC = New SepaBIC(auftraggeberaccount.BIC)
                    If terminausführung = True Then
                        ' As in the single transfer, only a future execution date is set on the
                        ' shared payment information.
                        If Ausführungsdatum > Date.Now Then payinfo.RequestedExecutionDate = Ausführungsdatum
                    End If
                Else
                    ' Example: rows A and B on the same account, both scheduled, with different
                    ' execution dates. Row B fails the date check, and the batch ends before any
                    ' order is built.
                    If konto <> konummer Then
                        MsgBox("Sammelüberweisungen müssen von dem gleichen Konto ausgehen!", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                    If terminausführung <> istterminauftrag Then
                        MsgBox("Normale Überweisungen und Terminüberweisungen können nicht gemischt werden", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                    If istterminauftrag AndAlso execute_date <> Ausführungsdatum Then
                        MsgBox("Bei einer Sammelüberweisung müssen alle Terminüberweisungen das selbe Ausführungsdatum haben.", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If

                ' A conversion error in any row names that row's ID and ends the batch, so no
                ' partial order is ever built or sent.
                Try
                    Me.Enabled = False
                    Dim tx As New SepaCreditTransferTransactionInformation

                    tx.Creditor.Name = emp_Name.Trim
                    tx.CreditorAccountIBAN = New SepaIBAN(SepaIBAN.Capture(emp_account))
                    tx.CreditorAgentBIC = New SepaBIC(emp_blz.Trim)
                    tx.Amount = Decimal.Parse(betrag.Trim)

                    Dim endtoendId As String = empwzweck2.Trim
                    If endtoendId <> String.Empty Then tx.EndToEndId = endtoendId

                    Dim reminfo As String = empwzweck1.Trim
                    If reminfo <> String.Empty Then tx.RemittanceInformation = reminfo

                    payinfo.TransactionInformations.Add(tx)


                Catch ex As Exception
                    MsgBox("Die Überweisung " & id & " kann nicht ausgeführt werden: " & ex.Message, MsgBoxStyle.Critical)
                    Exit Sub
                End Try

            Next
            ' The message is created only after every row has passed. With an empty ids array the
            ' loop sets nothing, so messageinfo is Nothing here and the resulting exception is
            ' shown by the outer handler.
            message = messageinfo.NewMessage()
            auftr = auftraggeberaccount.HolderName.Trim()
            message.InitiatingParty.Name = auftr
            message.PaymentInformations.Add(payinfo)
            sepadocument = New SepaDocument(messageinfo, message)
            If NurSpeichern = True Then
                Call SepaSpeichern(sepadocument)
                Exit Sub
            End If
            Dim order As FinOrder
            ' The scheduled flag of the first row picks the builder, which is the same one whose
            ' formats were checked.
            If istterminauftrag = True Then
                order = postdatedbuilder.Build(auftraggeberaccount, sepadocument)
            Else
                order = builder.Build(auftraggeberaccount, sepadocument)
            End If
            _SendOrderSEPA(order, ag, auftraggeberaccountinfo.IBAN, auftraggeberaccountinfo)
            If order.Success Then
                ms_fehler("Auftrag erfolgreich ausgeführt")
                ' Only after a successful order are all IDs passed to erledigt_umfüllen, unless
                ' NichtUmfüllen is set. A failed order leaves every row untouched.
                If NichtUmfüllen = False Then
                    For Each id In ids
                        erledigt_umfüllen(CInt(id))
                    Next
                End If
            Else
                ms_fehler("Auftrag wurde nicht erfolgreich ausgeführt")
            End If

        Catch ex As Exception
            ' Unlike the single transfer, only the exception message is shown, without the stack
            ' trace.
            MsgBox(ex.Message)
        Finally
            ' Only the enabled state is restored here, because this routine does not change the
            ' cursor.
            Me.Enabled = True
        End Try
    End Sub

End Class
