' Collects a single SEPA direct debit, core or business, from one row of the Bank table and
' submits it to the bank through a Subsembly FinTS contact. The row's account number selects the
' FinTS contact by bank name and the sending account, and the first pain format that contact
' supports defines the message. The message is built, written to an XML file, sent with
' _SendOrderSEPA, and on success erledigt_umfüllen receives the same id. From the point the form
' is disabled and the wait cursor is shown, every exit path restores both before returning.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Imports System.IO.Ports

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars

Imports Subsembly.FinTS
Imports Subsembly.Sepa
Imports System.Windows.Forms

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' The id must parse as an integer and match an existing Bank row, because CInt and Rows(0)
    ''' throw otherwise. The thrown exception is not caught here.
    ''' </summary>
    Private Sub sepa_lastschrift_2013(ByVal id As String)
        Dim tabelle As DataTable

        Dim empaccnr As String
        Dim empName As String
        Dim empblz As String
        Dim betrag As String
        Dim ueberwzweck1 As String
        Dim ueberwzweck2 As String
        Dim executedate As DateTime
        Dim art As Integer
        Dim Glaeubiger_ID As String
        Dim kontonummer As String
        Dim mandats_referenz As String
        Dim mandats_datum As String
        Dim Lastschriftart As String


        ' Every column except ueberwzweck2 is assigned without a DBNull check, so a null in any of
        ' them throws on conversion.
        tabelle = access.ACCESSAusführen("Select * from Bank where ID = ?", New OleDbParameter("@ID", CInt(id)))
        empaccnr = tabelle.Rows(0).Item("empaccnr")
        empName = tabelle.Rows(0).Item("empName")
        empblz = tabelle.Rows(0).Item("empblz")
        betrag = tabelle.Rows(0).Item("betrag")
        ueberwzweck1 = tabelle.Rows(0).Item("ueberwzweck1")
        ' ueberwzweck2 may be null and falls back to an empty string, which later means that no
        ' end-to-end id is set.
        ueberwzweck2 = String.Empty
        If Not IsDBNull(tabelle.Rows(0).Item("ueberwzweck2")) Then
            ueberwzweck2 = tabelle.Rows(0).Item("ueberwzweck2")

        End If
        executedate = tabelle.Rows(0).Item("execute_date")
        art = tabelle.Rows(0).Item("Art")

        mandats_referenz = tabelle.Rows(0).Item("Mandat")
        ' The mandate date is kept as text until CDate converts it at build time, using the
        ' current culture's date format.
        mandats_datum = tabelle.Rows(0).Item("Mandat_Datum")

        Glaeubiger_ID = tabelle.Rows(0).Item("GläubigerID")

        Lastschriftart = tabelle.Rows(0).Item("Lastschriftart")

        kontonummer = tabelle.Rows(0).Item("konummer")

        ' This exit happens before the cursor and Enabled state change, so there is nothing to
        ' restore here.
        If Not Bankkonto_synchro_cn(kontonummer) Then
            Exit Sub
        End If

        Dim bankname As String
        bankname = bankname_b(kontonummer)
        ' From here on, each early return resets the cursor and re-enables the form.
        Cursor = Cursors.WaitCursor
        Me.Enabled = False


        ' Find the contact whose name matches the bank name of the account.
        Dim hausbank As Subsembly.FinTS.FinContact = New Subsembly.FinTS.FinContact
        ' Every contact is checked and the last one whose name matches wins; with no match,
        ' hausbank stays a new, empty FinContact.
        For Each contact As Subsembly.FinTS.FinContact In fcf
            If contact.ContactName = bankname Then
                hausbank = contact
            End If
        Next

        ' Find the account we want to use
        Dim accountInfo As Subsembly.FinTS.FinAcctInfo
        Try

            ' Any exception from the lookup offers to open FORM_AFSADMIN and then aborts with the
            ' UI restored.
            accountInfo = hausbank.UPD.FindAccount(kontonummer)
        Catch ex As Exception
            If MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                FORM_AFSADMIN.Run()

            End If
            Cursor = Cursors.Default : Me.Enabled = True
            Return
        End Try
        ' Mind you that you can also specify account numbers that aren't listed in the
        '	user parameter data. (Use FinAcct.Parse() to create the account parameter.)
        Dim account As Subsembly.FinTS.FinAcct = accountInfo.Acct

        ' The sending account's IBAN and BIC become the creditor's account and agent, so both must
        ' be known before building.
        If account.IBAN Is Nothing Then
            MessageBox.Show("IBAN des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die IBAN zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
            Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If

        If account.BIC Is Nothing Then
            MessageBox.Show("BIC des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die BIC zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
            Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If

        ' We first create the appropriate FinSepaOrderBuilder instance.
        Dim core_builder As New Subsembly.FinTS.FinSepaSubmitPostdatedMultDirDebBuilder(hausbank)
        Dim b2b_builder As New Subsembly.FinTS.FinSepaSubmitPostdatedBusinessMultDirDebBuilder(hausbank)
        ' With the builder, we can query if the bank and the account support the message formats.
        ' Now, we just use the first message format reported to be supported by both the
        '	bank and the account.
        Dim supportedFormats As String()
        If art = 0 Then
            supportedFormats = core_builder.SupportedPainFormats
        Else
            supportedFormats = b2b_builder.SupportedPainFormats
        End If

        If supportedFormats.Length = 0 Then
            MessageBox.Show("SEPA Lastschriften werden nicht unterstützt.")
            Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If

        Dim messageInfo As SepaMessageInfo
        ' Only the first format the builder reports is tried; if the library does not recognise
        ' it, the debit is aborted rather than trying the next one.
        Dim messageType As SepaWellKnownMessageInfos = SepaMessageInfo.GetZkaWellKnownMessageInfo(supportedFormats(0))
        If messageType = SepaWellKnownMessageInfos.None Then
            MessageBox.Show("Unbekanntes Format für SEPA Lastschriften.")
            Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End If

        messageInfo = SepaMessageInfo.Create(messageType)
        Cursor = Cursors.WaitCursor
        Me.Enabled = False

        ' Now, we need to build the SEPA XML document.
        Dim sepadoc As SepaDocument = Nothing

        ' If any step here throws, the error is shown and nothing is saved or sent.
        Try

            ' If the created message is not a direct debit initiation, the DirectCast throws and
            ' the catch below reports it.
            Dim painmsg As SepaDirectDebitPaymentInitiation =
                    DirectCast(messageInfo.NewMessage(), SepaDirectDebitPaymentInitiation)
            Dim payinf As SepaDirectDebitPaymentInformation = New SepaDirectDebitPaymentInformation
            Dim txnfo As SepaDirectDebitTransactionInformation = New SepaDirectDebitTransactionInformation

            ' The account holder's trimmed name serves as both the initiating party and the
            ' creditor name.
            Dim initiatorName As String = account.HolderName.Trim()
            painmsg.InitiatingParty.Name = initiatorName
            painmsg.CreationDateTime = DateTime.Now
            payinf.Creditor.Name = initiatorName
            payinf.CreditorAccountIBAN = New SepaIBAN(account.IBAN)
            payinf.CreditorAgentBIC = New SepaBIC(account.BIC)
            payinf.RequestedCollectionDate = executedate
            payinf.BatchBooking = SepaTriState.True

            If art = 0 Then
                payinf.LocalInstrumentCode = "CORE"
            Else
                payinf.LocalInstrumentCode = "B2B"
            End If


            ' German labels and ISO codes are both accepted, so "Serien - Erstlastschrift" and
            ' "FRST" both give FRST. Any other text leaves SequenceType unset.
            Select Case Lastschriftart
                Case "Einmal- Lastschrift"
                    payinf.SequenceType = "OOFF"
                Case "Serien - Erstlastschrift"
                    payinf.SequenceType = "FRST"
                Case "Serien - Folgelastschrift"
                    payinf.SequenceType = "RCUR"
                Case "Serien - Letztlastschrift"
                    payinf.SequenceType = "FNAL"
                Case "OOFF"
                    payinf.SequenceType = "OOFF"
                Case "FRST"
                    payinf.SequenceType = "FRST"
                Case "RCUR"
                    payinf.SequenceType = "RCUR"
                Case "FNAL"
                    payinf.SequenceType = "FNAL"

            End Select


            txnfo.CreditorSchemeIdentification = Glaeubiger_ID
            txnfo.Debtor.Name = empName.Trim()
            ' The empaccnr column supplies the debtor IBAN, and empblz supplies the debtor BIC.
            txnfo.DebtorAccountIBAN = New SepaIBAN(SepaIBAN.Capture(empaccnr))
            txnfo.DebtorAgentBIC = New SepaBIC(empblz.Trim())
            ' Decimal.Parse uses the current culture: "12,50" gives 12.5 under German settings,
            ' but 1250 under English ones, where the comma is a group separator.
            txnfo.Amount = Decimal.Parse(betrag.Trim())
            txnfo.MandateIdentification = mandats_referenz
            txnfo.MandateDateOfSignature = CDate(mandats_datum)

            ' ueberwzweck2 becomes the end-to-end id and ueberwzweck1 becomes the remittance text;
            ' each is set only if it is non-blank after trimming.
            Dim endToEndId As String = ueberwzweck2.Trim()
            If (endToEndId <> String.Empty) Then
                txnfo.EndToEndId = endToEndId
            End If

            Dim remittanceInformation As String = ueberwzweck1.Trim()
            If (remittanceInformation <> String.Empty) Then
                txnfo.RemittanceInformation = remittanceInformation
            End If
            ' The document always carries exactly one payment information block holding one
            ' transaction.
            payinf.TransactionInformations.Add(txnfo)
            painmsg.PaymentInformations.Add(payinf)

            ' sepadoc is assigned only when every step above succeeds; any failure exits in the
            ' catch, so the code below always has a document.
            sepadoc = New SepaDocument(messageInfo, painmsg)
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Exception")
            Cursor = Cursors.Default : Me.Enabled = True
            Exit Sub
        End Try


        ' Save the SEPA document to disk.

        Try
            ' UnicodeEncoding writes UTF-16 little-endian with a byte order mark.
            Dim coding As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()

            ' The same path is used on every call, so each run replaces the previous file. A
            ' failure while writing is swallowed, and the order is still sent.
            Using writer As System.Xml.XmlTextWriter = _
                New System.Xml.XmlTextWriter("C:\Temp\lastsch2014.xml", coding)

                sepadoc.WriteXml(writer)
            End Using
        Catch exc As Exception
        End Try


        ' Create and send the order to the bank.
        Try


            Dim order As FinOrder
            ' Art 0 builds a core order; every other value builds a business order, like the
            ' formats and the instrument code above.
            If art <> 0 Then
                order = b2b_builder.Build(account, sepadoc)
            Else
                order = core_builder.Build(account, sepadoc)
            End If

            ' The order's Success flag is read after this call returns, and that flag alone
            ' decides which message is shown.
            Me._SendOrderSEPA(order, hausbank, accountInfo.IBAN, accountInfo)


            If order.Success = True Then
                ms_fehler("Auftrag erfolgreich ausgeführt")
                ' erledigt_umfüllen runs only for a successful order.
                erledigt_umfüllen(id)
            Else
                ms_fehler("Auftrag wurde nicht erfolgreich ausgeführt")
            End If

        Catch exc As Exception
            ' ToString includes the stack trace, unlike the earlier build-error dialog, which
            ' shows only the message.
            MessageBox.Show(exc.ToString(), "Exception")

        Finally
            ' Finally re-enables the form whether sending succeeded, failed, or threw.
            Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Sub

End Class
