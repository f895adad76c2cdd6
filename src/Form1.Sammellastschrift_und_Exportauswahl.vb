' Builds and sends one SEPA batch direct debit through the FinTS library from rows of the Bank
' table, and moves rows between a selection table and an export table for the export screen.
' sepa_sammel_lastschrift_2013 takes the ordering account, bank contact, pain format, sequence
' type and date from the first row and checks every later row against them. It adds one
' transaction per row to a single payment information block and writes the message to an XML file
' for a preview dialog. Only after the preview is confirmed does it build and send the order.
' daten_auswählen fills the fields dt_auswahl and dt_export, and Button12 and Button11 then move
' single rows between them by ID.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

Imports System.Net.NetworkInformation

Imports Subsembly.FinTS
Imports Subsembly.Sepa
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports DevExpress.XtraTab


Imports System.Text

Imports System.Text.RegularExpressions
Imports DevExpress.XtraCharts
Imports System.Drawing.Drawing2D
Imports Subsembly.Sepa.Camt
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ''' <summary>
    ''' ids holds Bank IDs as text. Every validation failure ends with Exit Sub before anything is
    ''' sent. Errors outside the inner Try blocks, such as a non-numeric ID, an ID with no row
    ''' (Rows(0) throws), or a DBNull in any read column except ueberwzweck2, reach the outer Catch
    ''' and only show the message. When NichtUmfüllen is True, a successful send leaves the rows
    ''' where they are.
    ''' </summary>
    Private Sub sepa_sammel_lastschrift_2013(ids() As String, Optional NichtUmfüllen As Boolean = False)

        Try
            ' This stays the new, empty contact if no entry of fcf has the bank name found below.
            Dim fc As New FinContact
            ' This holds the ordering account number from the first row, so its emptiness also
            ' marks whether the first row has been handled.
            Dim sammelkonto As String = String.Empty
            ' An art of 0 selects the CORE builder at 203, and any other value selects the
            ' business builder. Every row must carry the same art.
            Dim sammel_art As Integer = 0
            Dim sequencetype As String = String.Empty
            Dim requestedexecutiondate As DateTime = New DateTime
            Dim sepadebmultbuilder As FinSepaSubmitPostdatedMultDirDebBuilder = Nothing
            Dim sepadebmultbusinessbuilder As FinSepaSubmitPostdatedBusinessMultDirDebBuilder = Nothing
            Dim finacctfrom As FinAcctInfo = Nothing
            Dim acctfrom As FinAcct = Nothing
            Dim messageinfo As SepaMessageInfo = Nothing
            ' A single payment information block receives every transaction. That is why account,
            ' sequence type and collection date must agree across rows.
            Dim creditorinfoforpayment As New SepaDirectDebitPaymentInformation
            ' With an empty ids array the loop body never runs and messageinfo stays Nothing. The
            ' NewMessage call after the loop then throws, and the outer Catch shows the message.
            For Each i In ids
                Dim id = CInt(i)
                Dim command = "Select * from Bank where ID = " & id
                Dim tb1 As DataTable = access.ACCESSAusführen(command)
                Dim schuldner_iban As String = tb1.Rows(0).Item("empaccnr")
                Dim name As String = tb1.Rows(0).Item("empName")
                Dim BLZ As String = tb1.Rows(0).Item("empblz")
                Dim betrag As String = tb1.Rows(0).Item("betrag")
                Dim vz1 As String = tb1.Rows(0).Item("ueberwzweck1")
                Dim vz2 As String = String.Empty
                If IsDBNull(tb1.Rows(0).Item("ueberwzweck2")) = False Then vz2 = tb1.Rows(0).Item("ueberwzweck2")
                Dim executedate As Date = tb1.Rows(0).Item("execute_date")
                Dim art As Integer = tb1.Rows(0).Item("Art")
                Dim mandat As String = tb1.Rows(0).Item("Mandat")
                Dim mandat_date As String = tb1.Rows(0).Item("Mandat_Datum")
                Dim glaeubigerid As String = tb1.Rows(0).Item("GläubigerID")
                Dim lastschriftart As String = tb1.Rows(0).Item("Lastschriftart")
                Dim von_kontonummer As String = tb1.Rows(0).Item("konummer")
                ' sammelkonto is empty only while the first row is handled. The setup below runs once,
                ' and the later rows are checked against the values it stores.
                If sammelkonto = String.Empty Then
                    ' The raw Lastschriftart text is stored, so later rows are compared as text.
                    ' For example, a row with "FRST" after a first row with "Serien -
                    ' Erstlastschrift" is rejected at 137, although both map to FRST.
                    sequencetype = lastschriftart
                    requestedexecutiondate = executedate

                    ' A False result from the synchronisation ends the run before any contact or
                    ' builder is set up.
                    If Bankkonto_synchro_cn(von_kontonummer) = False Then Exit Sub
                    Dim bank As String = bankname_b(von_kontonummer)

                    ' The loop does not stop at the first match, so if several contacts share the
                    ' bank name, the last one in fcf is used.
                    For Each fc_ As FinContact In fcf
                        If fc_.ContactName = bank Then fc = fc_
                    Next

                    Try
                        ' FindAccount throwing means the account is not known to the contact. The
                        ' user may open the banking admin, and the run ends either way.
                        finacctfrom = fc.UPD.FindAccount(von_kontonummer)
                    Catch ex As Exception
                        Dim result = MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal)
                        If result = MsgBoxResult.Yes Then FORM_AFSADMIN.Run()
                        Exit Sub
                    End Try

                    acctfrom = finacctfrom.Acct

                    ' IBAN and BIC of the ordering account are required because they become the
                    ' creditor account and creditor agent at 115 and 116.
                    If acctfrom.IBAN Is Nothing Then
                        MessageBox.Show("IBAN des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die IBAN zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
                        Exit Sub
                    End If

                    If acctfrom.BIC Is Nothing Then
                        MessageBox.Show("BIC des Auftraggeberkontos ist nicht vorhanden. Versuchen Sie den Bankkontakt zu synchronisieren um die BIC zu erhalten. Besteht das Problem weiterhin, dann ist das Konto möglicherweise nicht für SEPA Zahlungen geeignet.")
                        Exit Sub
                    End If


                    sammelkonto = von_kontonummer
                    sammel_art = art
                    ' Both builders are created from the same contact, but only the one chosen by
                    ' art supplies the pain formats and later builds the order at 203.
                    sepadebmultbuilder = New FinSepaSubmitPostdatedMultDirDebBuilder(fc)
                    sepadebmultbusinessbuilder = New FinSepaSubmitPostdatedBusinessMultDirDebBuilder(fc)
                    Dim supformat() As String
                    If art = 0 Then supformat = sepadebmultbuilder.SupportedPainFormats Else supformat = sepadebmultbusinessbuilder.SupportedPainFormats

                    ' An empty format list means the bank contact offers no direct debit format of
                    ' the chosen kind.
                    If supformat.Length = 0 Then
                        MessageBox.Show("SEPA Lastschriften werden nicht unterstützt.")
                        Exit Sub
                    End If

                    ' Only the first supported format is tried. A format string the library does
                    ' not map to a well-known message info gives None.
                    Dim painversion = SepaMessageInfo.GetZkaWellKnownMessageInfo(supformat(0))

                    If painversion = SepaWellKnownMessageInfos.None Then
                        MessageBox.Show("Unbekanntes Format für SEPA Lastschriften.")
                        Exit Sub
                    End If

                    ' The message info created here decides the type of document that NewMessage
                    ' returns after the loop.
                    messageinfo = SepaMessageInfo.Create(painversion)

                    creditorinfoforpayment.Creditor.Name = acctfrom.HolderName.Trim
                    creditorinfoforpayment.CreditorAccountIBAN = New SepaIBAN(acctfrom.IBAN)
                    creditorinfoforpayment.CreditorAgentBIC = New SepaBIC(acctfrom.BIC)
                    creditorinfoforpayment.RequestedCollectionDate = executedate
                    creditorinfoforpayment.BatchBooking = SepaTriState.On
                    ' Both the German labels and the plain codes map to the four SEPA sequence
                    ' types. Any other text leaves SequenceType at whatever the new payment
                    ' information holds by default.
                    Select Case lastschriftart
                        Case "Einmal- Lastschrift" : creditorinfoforpayment.SequenceType = "OOFF"
                        Case "Serien - Erstlastschrift" : creditorinfoforpayment.SequenceType = "FRST"
                        Case "Serien - Folgelastschrift" : creditorinfoforpayment.SequenceType = "RCUR"
                        Case "Serien - Letztlastschrift" : creditorinfoforpayment.SequenceType = "FNAL"

                        Case "OOFF" : creditorinfoforpayment.SequenceType = "OOFF"
                        Case "FRST" : creditorinfoforpayment.SequenceType = "FRST"
                        Case "RCUR" : creditorinfoforpayment.SequenceType = "RCUR"
                        Case "FNAL" : creditorinfoforpayment.SequenceType = "FNAL"
                    End Select
                Else
                    ' The checks run in a fixed order: account, then art, then sequence text, then
                    ' date. Only the first mismatch is reported.
                    If sammelkonto <> von_kontonummer Then
                        MsgBox("Sammellastschriften müssen von dem gleichen Konto ausgehen!", vbCritical)
                        Exit Sub
                    ElseIf art <> sammel_art Then
                        MsgBox("CORE und B2B Lastschriften können nicht gemischt werden", vbCritical)
                        Exit Sub
                    ElseIf sequencetype <> lastschriftart Then
                        MsgBox("Bei Sammellastschriften kann der SequenceType nicht unterscheidlich sein.", vbCritical)
                        Exit Sub
                    ElseIf requestedexecutiondate <> executedate Then
                        MsgBox("Das Ausführungsdatum muss für alle Lastschriften gleich sein.", vbCritical)
                        Exit Sub
                    End If

                End If
                ' A row that throws while its transaction is built, such as one with an invalid
                ' IBAN, is reported and ends the whole batch before anything is sent.
                Try
                    Dim txninfo As New SepaDirectDebitTransactionInformation
                    txninfo.CreditorSchemeIdentification = glaeubigerid
                    txninfo.Debtor.Name = name.Trim
                    ' The stored IBAN is passed through SepaIBAN.Capture before the SepaIBAN is
                    ' built. For SEPA rows the empblz column holds the BIC, matching the An_BIC
                    ' alias in daten_auswählen.
                    txninfo.DebtorAccountIBAN = New SepaIBAN(SepaIBAN.Capture(schuldner_iban))
                    txninfo.DebtorAgentBIC = New SepaBIC(BLZ.Trim)
                    ' Decimal.Parse uses the current culture, so under a German culture "12,50"
                    ' parses as 12.50.
                    txninfo.Amount = Decimal.Parse(betrag.Trim)
                    txninfo.MandateIdentification = mandat
                    txninfo.MandateDateOfSignature = mandat_date

                    ' ueberwzweck2 feeds the end-to-end id and ueberwzweck1 the remittance text.
                    ' Blank values after trimming leave these properties unset.
                    Dim eteid As String = vz2.Trim
                    If eteid <> String.Empty Then txninfo.EndToEndId = eteid

                    Dim informationTxt As String = vz1.Trim
                    If informationTxt <> String.Empty Then txninfo.RemittanceInformation = informationTxt

                    creditorinfoforpayment.TransactionInformations.Add(txninfo)
                Catch ex As Exception
                    MsgBox("Die Lastschrift an " & name & " ist fehlerhaft, die Sammellastschrift wurde nicht ausgeführt: " & ex.Message, vbCritical)
                    Exit Sub
                End Try

            Next
            Dim sepa_paymentdoc = messageinfo.NewMessage()


            ' The cast holds because messageinfo was created from a direct debit pain format.
            Dim sepa_lastscheinzug = DirectCast(sepa_paymentdoc, SepaDirectDebitPaymentInitiation)


            ' The holder name of the ordering account serves both as creditor name (114) and as
            ' initiating party.
            Dim initparty As String = acctfrom.HolderName.Trim       ' Pflichtfeld!
            sepa_lastscheinzug.InitiatingParty.Name = initparty

            sepa_paymentdoc.CreationDateTime = DateTime.Now
            ' The payment block is attached only after all rows passed, so a rejected row never
            ' leaves a partial document.
            sepa_lastscheinzug.PaymentInformations.Add(creditorinfoforpayment)
            Dim sepadoc As New SepaDocument(messageinfo, sepa_paymentdoc)

            'Userdokumentation sichern
            Try
                Dim encoding As New UnicodeEncoding
                ' UnicodeEncoding writes the file as UTF-16. If C:\Temp cannot be written, the
                ' Catch below reports it and nothing is sent.
                Dim writer As New System.Xml.XmlTextWriter("C:\Temp\lastsch2014.xml", encoding)
                sepadoc.WriteXml(writer)
                writer.Close()

                Dim form As New frm_Sepadoc_anzeigen
                form.pfad_sepadoc = "C:\Temp\lastsch2014.xml"
                form.ShowDialog()
                ' The preview dialog sets ausführen, and only a True value lets the order be built
                ' and sent.
                If form.ausführen = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Die Vorschau der Sammellastschrift konnte nicht angezeigt werden, die Sammellastschrift wurde nicht ausgeführt: " & ex.Message, vbCritical)
                Exit Sub
            End Try

            Try
                Dim order As FinOrder

                ' The same art decision as at 98 picks the builder, so the order uses the builder
                ' whose pain format shaped the document.
                If sammel_art = 0 Then
                    order = sepadebmultbuilder.Build(acctfrom, sepadoc)
                Else
                    order = sepadebmultbusinessbuilder.Build(acctfrom, sepadoc)


                End If
                ' The send step is expected to set order.Success, which decides whether the rows
                ' are moved on.
                _SendOrderSEPA(order, fc, finacctfrom.IBAN, finacctfrom)

                If order.Success = True Then
                    ms_fehler("Auftrag erfolgreich ausgeführt")
                    ' erledigt_umfüllen is called once per ID, and only after a successful order.
                    If NichtUmfüllen = False Then
                        For Each i In ids
                            Dim id = CInt(i)
                            erledigt_umfüllen(id)
                        Next
                    End If
                Else
                    ms_fehler("Auftrag wurde nicht erfolgreich ausgeführt")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "Exception")
            Finally
                ' This Finally covers only the build-and-send block. The earlier Exit Sub paths do
                ' not pass through it.
                Me.Cursor = Cursors.Default
                Enabled = True
            End Try

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub NavBarItem12_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
    End Sub
    Private Sub NavBarItem11_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub
    Private Sub NavBarItem13_LinkClicked(sender As Object, e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        ' Copies the first selected row of GridView6 from Bank_erledigt back into Bank as a new
        ' open entry with debit_remitt 2 and today's date.
        If GridView6.SelectedRowsCount = 0 Then ms_fehler("Bitte einen Datensatz auswählen") : Exit Sub
        Dim selectedrows = GridView6.GetSelectedRows
        ' DevExpress gives group rows negative handles, so a selected group row is refused here.
        If selectedrows(0) < 0 Then ms_fehler("Bitte einen Datensatz auswählen") : Exit Sub
        Dim id As String = GridView6.GetRowCellValue(selectedrows(0), "ID")
        Dim getvalues As DataTable
        Dim command As String = "select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank_erledigt where ID =" & id.ToString
        getvalues = access.ACCESSAusführen(command)
        ' OleDb binds the ? placeholders by position, not by parameter name, so the parameter
        ' order must follow the column list. debit_remitt is fixed at 2 in the statement itself.
        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values (?,?,?,?,?,?,?,?,?,2)",
                               New OleDbParameter("@empName", getvalues.Rows(0).Item(1)),
                               New OleDbParameter("@empaccnr", getvalues.Rows(0).Item(2)),
                               New OleDbParameter("@empblz", getvalues.Rows(0).Item(3)),
                               New OleDbParameter("@betrag", getvalues.Rows(0).Item(4)),
                               New OleDbParameter("@ueberwzweck1", getvalues.Rows(0).Item(5)),
                               New OleDbParameter("@ueberwzweck2", getvalues.Rows(0).Item(6)),
                               New OleDbParameter("@name", getvalues.Rows(0).Item(7)),
                               New OleDbParameter("@konummer", getvalues.Rows(0).Item(8)),
                               New OleDbParameter("@datum", Date.Now.Date))
        ' laden is called after the insert so the new Bank row can appear.
        laden()
    End Sub
    ''' <summary>
    ''' von selects the source: "über" and "abbu" read open rows from Bank with debit_remitt 1 or 2,
    ''' the "_f" variants read the same from Bank_erledigt, and "sepa" reads debit_remitt 3 with
    ''' IBAN and BIC aliases. Any other value keeps the previous dt_auswahl.
    ''' </summary>
    Private Sub daten_auswählen(ByVal von As Object)
        XtraTabControlme.SelectedTabPageIndex = 5
        exportart = CType(von, String)

        ' The id = -1 query returns no rows. It only gives dt_export the same columns as the
        ' selection, so rows can later be moved with Rows.Add.
        dt_export = access.ACCESSAusführen("select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from bank where id = -1")


        Select Case exportart
            Case "über"
                dt_auswahl = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank where debit_remitt = 1")
            Case "über_f"
                dt_auswahl = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank_erledigt where debit_remitt = 1")
            Case "abbu"
                dt_auswahl = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank where debit_remitt = 2")
            Case "abbu_f"
                dt_auswahl = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_Kontonummer,empblz as An_Bankleitzahl,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank_erledigt where debit_remitt = 2")
            Case "sepa"
                dt_auswahl = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank where debit_remitt = 3")
                ' For "sepa" the empty export table is rebuilt with the An_IBAN and An_BIC
                ' aliases, so its columns match dt_auswahl again.
                dt_export = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from bank where id = -1")
        End Select

        GridControl5.DataSource = dt_auswahl
        ' The export grid starts empty, and the ribbon stays disabled while rows are being chosen.
        GridControl6.DataSource = New DataTable
        RibbonControl1.Enabled = False

    End Sub
    ''' <summary>
    ''' Moves the first selected row of GridView8 into dt_export and removes it from dt_auswahl. The
    ''' eleven values follow the column order of the selection queries.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click, PictureBox6.Click
        If GridView8.SelectedRowsCount = 0 Then ms_fehler("Bitte einen Datensatz auswählen") : Exit Sub

        Dim selectedrows = GridView8.GetSelectedRows

        If selectedrows(0) < 0 Then ms_fehler("Bitte einen Datensatz auswählen!") : Exit Sub

        Dim values(10) As String

        values(0) = GridView8.GetRowCellValue(selectedrows(0), "ID")
        values(1) = GridView8.GetRowCellValue(selectedrows(0), "An_Name")
        values(2) = GridView8.GetRowCellValue(selectedrows(0), "An_Kontonummer")
        values(3) = GridView8.GetRowCellValue(selectedrows(0), "An_Bankleitzahl")
        ' On SEPA data the An_Kontonummer and An_Bankleitzahl columns do not exist, so both values
        ' come back empty. VB treats Nothing = String.Empty as True, so the IBAN and BIC columns
        ' are read instead.
        If values(2) = String.Empty And values(3) = String.Empty Then
            values(2) = GridView8.GetRowCellValue(selectedrows(0), "An_IBAN")
            values(3) = GridView8.GetRowCellValue(selectedrows(0), "An_BIC")
        End If

        values(4) = GridView8.GetRowCellValue(selectedrows(0), "Betrag_in_€")
        values(5) = GridView8.GetRowCellValue(selectedrows(0), "Überwzweck_1")
        ' ToString lets a DBNull purpose line through as an empty string, while the other columns
        ' are assigned directly.
        values(6) = GridView8.GetRowCellValue(selectedrows(0), "Überwzweck_2").ToString
        values(7) = GridView8.GetRowCellValue(selectedrows(0), "Von_Name")
        values(8) = GridView8.GetRowCellValue(selectedrows(0), "Von_Kontonummer")
        values(9) = GridView8.GetRowCellValue(selectedrows(0), "Eintragsdatum")
        values(10) = GridView8.GetRowCellValue(selectedrows(0), "debit_remitt")

        ' Rows.Add fills columns by position, so the values must stay in the order ID …
        ' debit_remitt of the export query.
        dt_export.Rows.Add(values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7), values(8), values(9), values(10))
        GridControl6.DataSource = dt_export

        ' The row is found by its ID, because the view's row handle is no DataTable index once the
        ' grid is sorted, grouped or filtered.
        dt_auswahl.Rows.Remove(dt_auswahl.Select("ID = " & values(0))(0))
        GridControl5.DataSource = dt_auswahl

        ' The same two columns are passed to ausblenden after every move.
        ausblenden("ID")
        ausblenden("debit_remitt")

    End Sub
    ''' <summary>
    ''' Moves the first selected row of GridView10 back from dt_export into dt_auswahl. Unlike
    ''' Button12 there is no check for a negative row handle.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click, PictureBox7.Click
        If GridView10.SelectedRowsCount = 0 Then ms_fehler("Bitte einen Datensatz auswählen") : Exit Sub
        Dim selectedrows = GridView10.GetSelectedRows
        Dim values(10) As String
        values(0) = GridView10.GetRowCellValue(selectedrows(0), "ID")
        values(1) = GridView10.GetRowCellValue(selectedrows(0), "An_Name")
        values(2) = GridView10.GetRowCellValue(selectedrows(0), "An_Kontonummer")
        values(3) = GridView10.GetRowCellValue(selectedrows(0), "An_Bankleitzahl")
        If values(2) = String.Empty And values(3) = String.Empty Then
            values(2) = GridView10.GetRowCellValue(selectedrows(0), "An_IBAN")
            values(3) = GridView10.GetRowCellValue(selectedrows(0), "An_BIC")
        End If

        values(4) = GridView10.GetRowCellValue(selectedrows(0), "Betrag_in_€")
        values(5) = GridView10.GetRowCellValue(selectedrows(0), "Überwzweck_1")
        ' Rows that came from Button12 already carry a string here, because 311 turned DBNull into
        ' an empty text.
        values(6) = GridView10.GetRowCellValue(selectedrows(0), "Überwzweck_2")
        values(7) = GridView10.GetRowCellValue(selectedrows(0), "Von_Name")
        values(8) = GridView10.GetRowCellValue(selectedrows(0), "Von_Kontonummer")
        values(9) = GridView10.GetRowCellValue(selectedrows(0), "Eintragsdatum")
        values(10) = GridView10.GetRowCellValue(selectedrows(0), "debit_remitt")

        ' The row is appended at the end of dt_auswahl, not at its former position.
        dt_auswahl.Rows.Add(values(0), values(1), values(2), values(3), values(4), values(5), values(6), values(7), values(8), values(9), values(10))
        GridControl5.DataSource = dt_auswahl

        ' The row is found by its ID, as for the removal from dt_auswahl.
        dt_export.Rows.Remove(dt_export.Select("ID = " & values(0))(0))
        GridControl6.DataSource = dt_export

    End Sub

End Class
