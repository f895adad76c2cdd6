' Handles bank payments for the form: a background worker stores received SWIFT statements and
' then refreshes the overview, navigation handlers move transfer rows with debit_remitt = 3
' between the Bank and Bank_erledigt tables and rebind the grids, and several routines build or
' submit DTAUS and SEPA orders through FinTS. Every submission path follows the same chain: the
' own account number or IBAN is mapped to a bank name, the FinContact with that ContactName is
' taken from fcf, and the account is looked up in that contact's UPD. dtaus_einreichen and
' dtaus_sepa both write their outcome text to fertig.txt in the folder of the input file.
Imports DevExpress.XtraCharts
Imports DevExpress.XtraGrid
Imports DevExpress.XtraBars
Imports System.IO
Imports Subsembly.FinTS
Imports Subsembly.FinTS.Win32
Imports Subsembly.Swift
Imports Subsembly.Slip
Imports Subsembly.Compat.Decimal
Imports DevExpress.XtraPrinting
Imports System.Text
Imports DevExpress.XtraNavBar
Imports Subsembly.Sepa
Imports ElviLia.Dtaus


Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm


#Region "Allgemeine Deklarationen"

#End Region

#Region "DTAUS-Auslesen"


    ''' <summary>
    ''' Runs on the worker thread and clears bgw_fertig so other code can tell a run is in progress.
    ''' e.Argument is converted to a Swift9xxBase array, and when it is Nothing nothing is written.
    ''' </summary>
    Private Sub bgw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork

        Dim swifts As Swift9xxBase()
        bgw_fertig = False
        swifts = e.Argument

        If swifts IsNot Nothing Then

            kontoauszüge_in_db_schreiben(swifts)
        End If

    End Sub

    ''' <summary>
    ''' Runs after DoWork has finished. Any exception from Übersicht is swallowed, so bgw_fertig is
    ''' set back to True whether or not the refresh succeeded.
    ''' </summary>
    Private Sub bgw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgw.RunWorkerCompleted

        Try
            Übersicht()

        Catch ex As Exception

        End Try

        bgw_fertig = True

    End Sub

#End Region

#Region "Allgemeien Dinge fur DTAuS Verarbeitung oder DTAuS erstellen"

    ''' <summary>
    ''' Switches to tab page 6 whenever this group's client height is calculated, so the switch
    ''' follows the group's layout pass rather than a click.
    ''' </summary>
    Private Sub NavBarGroup4_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 6
    End Sub

    ''' <summary>
    ''' Does the same as the handler above for tab page 7.
    ''' </summary>
    Private Sub NavBarGroup5_CalcGroupClientHeight(sender As Object, e As NavBarCalcGroupClientHeightEventArgs)
        XtraTabControlme.SelectedTabPageIndex = 7
    End Sub

    ''' <summary>
    ''' Deletes the first selected row of GridView12 from Bank after the user confirms. GridControl7
    ''' is then reloaded with the debit_remitt = 3 rows whether the answer was Yes or No.
    ''' </summary>
    Private Sub NavBarItem20_LinkClicked(sender As Object, e As NavBarLinkEventArgs)
        If GridView12.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim lRowHandles() As Integer
        lRowHandles = GridView12.GetSelectedRows()
        ' Negative handles in XtraGrid belong to group or new-item rows, which have no ID cell, so
        ' they are rejected like an empty selection.
        If lRowHandles(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim id As String
        id = GridView12.GetRowCellValue(lRowHandles(0), "ID")
        Dim antwort As MsgBoxResult
        antwort = MsgBox("Wollen sie wirklich ihre Auswahl löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal)
        If antwort = MsgBoxResult.Yes Then
            ' OleDb binds parameters by position at each ?, so the name @id only labels the value.
            access.ACCESSAusführen("delete from Bank where id = ?", New OleDb.OleDbParameter("@id", id))
        End If

        GridControl7.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank where debit_remitt = 3")

    End Sub

    ''' <summary>
    ''' Loads the sepa view, then hides the internal ID and debit_remitt columns from the user.
    ''' </summary>
    Private Sub NavBarItem22_LinkClicked(sender As Object, e As NavBarLinkEventArgs)
        daten_auswählen("sepa")
        ausblenden("ID")
        ausblenden("debit_remitt")
    End Sub

    ''' <summary>
    ''' Moves a completed transfer back into the open list. The row is read from Bank_erledigt,
    ''' copied into Bank with debit_remitt fixed at 3, and deleted from Bank_erledigt, and then both
    ''' grids are reloaded. If no row has that ID, dt.Rows(0) throws.
    ''' </summary>
    Private Sub NavBarItem23_LinkClicked(sender As Object, e As NavBarLinkEventArgs)
        If GridView13.SelectedRowsCount = 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim lRowHandles() As Integer
        lRowHandles = GridView13.GetSelectedRows()
        If lRowHandles(0) < 0 Then
            ms_fehler("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        Dim id As String
        Dim dt As DataTable
        id = GridView13.GetRowCellValue(lRowHandles(0), "ID")
        dt = access.ACCESSAusführen("select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank_erledigt where ID = ?", New OleDb.OleDbParameter("@id", id.ToString))
        ' Items 1 to 9 follow the select order empName through datum. Item 0 (the old ID) is
        ' skipped so Bank assigns a new one, and item 10 is replaced by the constant 3.
        access.ACCESSAusführen("Insert into Bank (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,debit_remitt) Values (?,?,?,?,?,?,?,?,?,3)",
                                    New OleDb.OleDbParameter("@p1", dt.Rows(0).Item(1)),
                                    New OleDb.OleDbParameter("@p2", dt.Rows(0).Item(2)),
                                    New OleDb.OleDbParameter("@p3", dt.Rows(0).Item(3)),
                                    New OleDb.OleDbParameter("@p4", dt.Rows(0).Item(4)),
                                    New OleDb.OleDbParameter("@p5", dt.Rows(0).Item(5)),
                                    New OleDb.OleDbParameter("@p6", dt.Rows(0).Item(6)),
                                    New OleDb.OleDbParameter("@p7", dt.Rows(0).Item(7)),
                                    New OleDb.OleDbParameter("@p8", dt.Rows(0).Item(8)),
                                    New OleDb.OleDbParameter("@p9", dt.Rows(0).Item(9)))

        ' The delete runs only after the insert has returned, so an exception during the insert
        ' leaves the record in Bank_erledigt.
        access.ACCESSAusführen("delete from Bank_erledigt where ID = ?", New OleDb.OleDbParameter("@id", id.ToString))

        GridControl7.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank where debit_remitt = 3")
        GridControl8.DataSource = access.ACCESSAusführen("Select ID,empName as An_Name,empaccnr as An_IBAN,empblz as An_BIC,betrag as Betrag_in_€,ueberwzweck1 as Überwzweck_1,ueberwzweck2 as Überwzweck_2,name as Von_Name,konummer as Von_Kontonummer,datum as Eintragsdatum,debit_remitt from Bank_erledigt where debit_remitt = 3")
    End Sub



#End Region

#Region "DTAUS-Creator Sepa"

    ''' <summary>
    ''' Builds a DTAUS credit transfer for the first selected row of gv_über_offen. With no
    ''' selection, arr_i(0) throws. The records go in the DTAUS order: one A header, the C payment
    ''' records, then one E trailer.
    ''' </summary>
    Public Sub dtaus_ausführen()

        Dim builder As FinDtaBuilder
        builder = New FinDtaBuilder(1600, DateTime.Now.Year, True)

        Dim vWertstellung As Date
        vWertstellung = Date.Today

        Dim i As Integer
        Dim arr_i() As Integer
        arr_i = gv_über_offen.GetSelectedRows()
        i = arr_i(0)

        Dim anKonto, anName, anBlz, betrag, zweck1, zweck2, eigenKonto As String
        anKonto = gv_über_offen.GetRowCellValue(i, "An_Kontonummer")
        anName = gv_über_offen.GetRowCellValue(i, "An_Name")
        anBlz = gv_über_offen.GetRowCellValue(i, "An_Bankleitzahl")
        betrag = gv_über_offen.GetRowCellValue(i, "Betrag_in_€")
        zweck1 = gv_über_offen.GetRowCellValue(i, "Überwzweck_1")
        ' Only zweck2 goes through ToString, so a DBNull there becomes an empty string. The other
        ' fields use an implicit String conversion, which throws on DBNull.
        zweck2 = gv_über_offen.GetRowCellValue(i, "Überwzweck_2").ToString

        eigenKonto = gv_über_offen.GetRowCellValue(i, "Von_Kontonummer")
        ' The bank name derived from the own account number selects the HBCI contact. When several
        ' contacts match, the last one wins.
        Dim bankName As String = bankname_b(eigenKonto)

        Dim contact As New FinContact
        For Each c As FinContact In fcf          'Testet ob ein Konto über HBCI angelegt wurde.
            If c.ContactName = bankName Then     'Konto über HBCI angelegt.
                contact = c
            End If
        Next

        Dim kontoinfo As FinAcctInfo
        ' If no contact matched, contact is still the empty FinContact created above. Any
        ' exception from the lookup ends the method after offering to open the banking admin.
        Try
            kontoinfo = contact.UPD.FindAccount(eigenKonto)
        Catch ex As Exception
            Dim antwort As MsgBoxResult
            antwort = MsgBox("Der Vorgang konnte nicht fortgesetzt werden. Wollen sie die Einstellungen im SYRINEX-Bankingadmin überprüfen?", MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal)
            If antwort = MsgBoxResult.Yes Then
                FORM_AFSADMIN.Run()
            End If
            Exit Sub
        End Try


        Dim konto As FinAcct = kontoinfo.Acct

        ' remitt.OrderingCustParty - Ist immer der Kontoinhaber 
        ' remitt.OrderingCustAcct - Ist das Konto von dem das Geld abgebucht wird 
        ' remitt.BeneficiaryAcct - Ist das Zielkonto 
        ' remitt.BeneficiaryParty - Ist der Empfänger 
        Dim remitt As FinRemitt
        ' The ordering account comes from the contact's UPD entry. The beneficiary account is
        ' built from the row's account number and bank code, and the amount is given in EUR.
        remitt = New FinRemitt(konto, New FinAcct(anKonto, "280", anBlz), anName, New SwiftAmt(betrag, "EUR"), "51")
        remitt.PaymtPurpose = {zweck1, zweck2}


        ' The A record carries the ordering account, the record type, today's date in both date
        ' arguments, and the reference number from remitt.
        builder.AppendRecordA(remitt.OrderingCustAcct, CType(4, FinDtaBase.DtausType), vWertstellung, remitt.DtausReferenceNumber, vWertstellung)

        Dim j As Integer
        ' One C record for the one transfer.
        For j = 0 To 0
            builder.AppendRecordC(remitt, Nothing)
        Next


        ' The E record closes the logical file after the C records. In DTAUS it carries the record
        ' count and the control sums.
        builder.AppendRecordE()

    End Sub

    ''' <summary>
    ''' Submits the file as a credit transfer (Gutschrift).
    ''' </summary>
    Private Sub dtaus_überweisung(pfad As String, cn As String)
        dtaus_einreichen(pfad, cn, FinDtaBase.DtausType.Gutschrift)
    End Sub

    ''' <summary>
    ''' Submits the file as a direct debit (Lastschrift).
    ''' </summary>
    Private Sub dtaus_lastschrift(pfad As String, cn As String)
        dtaus_einreichen(pfad, cn, FinDtaBase.DtausType.Lastschrift)
    End Sub

    ' Reicht die DTAUS-Datei pfad vom Konto cn bei dessen Bank ein; wie bei dtaus_sepa steht das
    ' Ergebnis (Erfolg und Antwort der Bank, oder der Fehler) danach in fertig.txt neben der Datei.
    Private Sub dtaus_einreichen(pfad As String, cn As String, art As FinDtaBase.DtausType)
        ' On success, ret holds order.Success as True or False on its first line, followed by the
        ' bank's trace. On any failure, including an unreadable file, ret holds only the exception
        ' message.
        Dim ret As String
        Try
            Dim thisBankname As String = bankname_b(cn)
            ' An unknown account is turned into an exception here so that its message ends up in
            ' fertig.txt.
            If thisBankname = String.Empty Then Throw New Exception("Das Konto " & cn & " wurde in keinem Bankzugang gefunden.")
            Dim cont As New FinContact
            For Each c As FinContact In fcf
                If c.ContactName = thisBankname Then cont = c
            Next
            Dim acctinfo As FinAcctInfo = cont.UPD.FindAccount(cn)
            Dim order As New FinDtaOrder(acctinfo.Acct, art, IO.File.ReadAllBytes(pfad))
            Dim sCustID As String = acctinfo.CustID
            ' An empty customer ID is passed as Nothing rather than as an empty string.
            If (sCustID = String.Empty) Then sCustID = Nothing
            Dim antwort As String = Subsembly.FinTS.Forms.FinScriptSendOrder.Execute(Me, cont, order, sCustID).Trace
            ret = order.Success.ToString & vbNewLine & antwort
        Catch ex As Exception
            ret = ex.Message
        End Try
        ' This write sits outside the Try, so fertig.txt is replaced on every call. An error while
        ' writing it propagates to the caller.
        IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetDirectoryName(pfad), "fertig.txt"), ret, Encoding.Default)
    End Sub


    ''' <summary>
    ''' Submits a SEPA XML file. Only the first PaymentInformation is read: its debtor IBAN for
    ''' transfers, or its creditor IBAN for direct debits. The result text is written to fertig.txt
    ''' and also returned.
    ''' </summary>
    Private Function dtaus_sepa(pfad As String) As String


        Dim ret As String = String.Empty        'Das ist der Rückgabewert

        Try
            Dim sepadoc As SepaDocument      'Die Ausgewählte Datei wird als SepaDokument gespeichert
            sepadoc = SepaDocument.NewDocument(pfad)

            ' For any other message type thisIBAN stays empty and goes through the same account
            ' check as an unknown IBAN.
            Dim thisIBAN As String = String.Empty          'Die Variable wird als IBAN gespeichert
            If sepadoc.MessageInfo.MessageType = SepaMessageType.PaymentInitiationCreditTransfer Then     'Wenn der Dokumententyp Überweisung ist
                Dim transfer_msg As SepaCreditTransferPaymentInitiation = sepadoc.Message
                Dim payminfo As SepaCreditTransferPaymentInformation = transfer_msg.PaymentInformations(0)
                thisIBAN = payminfo.DebtorAccountIBAN.IBAN

            ElseIf sepadoc.MessageInfo.MessageType = SepaMessageType.PaymentInitiationDirectDebit Then  'Wenn der Dokumententyp Lastschrift ist
                Dim directdebit_msg As SepaDirectDebitPaymentInitiation = sepadoc.Message
                Dim payminfo As SepaDirectDebitPaymentInformation = directdebit_msg.PaymentInformations(0)
                thisIBAN = payminfo.CreditorAccountIBAN.IBAN

            End If

            If bankname_sepa_bool(thisIBAN) = False Then        'Prüfen ob diese IBAN von irgendeinem Konto in SYRINEX-Sepa übereinstimmt -> Nein

                'es wird gefragt ob das Konto nun angelegt werden soll  

                If MsgBox("Das verwendete Konto für die Dtaus-Datei konnte nicht gefunden werden." & vbNewLine &
                               "Wollen sie dies jetzt anlegen oder Synchronisieren?", vbYesNo Or vbSystemModal) = vbYes Then


                    ' After a first Yes, the same question is asked again before the admin form
                    ' opens, and it is asked again after each run until the IBAN is known.
                    ' Declining closes the form and leaves through Exit Function, which skips
                    ' fertig.txt and returns Nothing, not ret.
                    Do While bankname_sepa_bool(thisIBAN) = False


                        If MsgBox("Das verwendete Konto für die Dtaus-Datei konnte nicht gefunden werden." & vbNewLine &
                                       "Wollen sie dies jetzt anlegen oder Synchronisieren?",
                                       vbYesNo Or vbSystemModal) = vbYes Then
                            FORM_AFSADMIN.Run()

                        Else
                            MsgBox("Die Dtaus-Datei wurde nicht bearbeitet.", vbSystemModal)
                            Me.Close()
                            Exit Function
                        End If
                    Loop

                    ' This continues at jump1, the same place execution reaches when the first
                    ' question is declined.
                    GoTo jump1
                End If
            End If

jump1:

            Dim thisBankname As String = bankname_iban(thisIBAN)       'Bankname aus der IBAN finden lassen

            Dim cont As New FinContact
            ' The last contact whose name matches the bank name is the one used.
            For Each c As FinContact In fcf                            'Durch alle Konten im FCF gehen
                If c.ContactName = thisBankname Then                   'Die mit dem aus der IBAN ermittelten Banknamen übereinstimmt
                    cont = c                                                        'In das Contact-Objekt schreiben
                End If
            Next

            Dim i, i2 As Integer
            i = 0
            Dim acctinfo As FinAcctInfo                                             'Das AcctInfo Objekt wird benötigt, um die Accout zu finden, welche zu den IBAN aus der DTAus gehört
            ' The UPD entries are searched by exact IBAN. If none matches, acctinfo stays Nothing,
            ' and the Build call below throws into the inner Catch.
            i2 = cont.UPD.Count - 1
            Do Until i > i2
                If cont.UPD.Item(i).IBAN = thisIBAN Then
                    acctinfo = cont.UPD.Item(i)
                    Exit Do
                End If
                i = i + 1
            Loop

            Try

                Dim builder As FinSepaOrderBuilder = Nothing            'Aus Builder wird ein Befehl, je nach _
                                                                        ' Dokumentensorte
                Dim order As FinOrder = Nothing
                ' Each HBCI segment code selects the builder of the same kind: single or multiple,
                ' immediate or postdated, and standard, COR1 or business direct debit. For any
                ' other code, order stays Nothing when it is passed to _SendOrderSEPA.
                Select Case sepadoc.HbciSegmentType


                    Case "HKCCS"
                        builder = New FinSepaSingRemittBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKCSE"
                        builder = New FinSepaSubmitPostdatedSingRemittBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKCCM"
                        builder = New FinSepaMultRemittBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKCME"
                        builder = New FinSepaSubmitPostdatedMultRemittBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKDSE"
                        builder = New FinSepaSubmitPostdatedSingDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKDSC"
                        builder = New FinSepaSubmitPostdatedCor1SingDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKBSE"
                        builder = New FinSepaSubmitPostdatedBusinessSingDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKDME"
                        builder = New FinSepaSubmitPostdatedMultDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKDMC"
                        builder = New FinSepaSubmitPostdatedCor1MultDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                    Case "HKBME"
                        builder = New FinSepaSubmitPostdatedBusinessMultDirDebBuilder(cont)
                        order = builder.Build(acctinfo.Acct, sepadoc)

                End Select


                ret = _SendOrderSEPA(order, cont, thisIBAN, acctinfo)           'Senden des Befehls 

            Catch ex As Exception                                   'Fehlermeldung sendet befehl nicht
                ret = ex.Message
                ' The comparison is against the German default message of
                ' InvalidOperationException, so the extra hint only appears under a German UI
                ' culture.
                If ret = "Der Vorgang ist aufgrund des aktuellen Zustands des Objekts ungültig." Then        'Erweiterung der Fehlermeldung
                    ret = ret & vbNewLine & "Möglicherweise haben Sie keine Berechtigung, diesen Vorgang auszuführen."
                End If

            End Try

        Catch ex As Exception
            ' This catches failures while loading the document, checking the account and looking
            ' up the contact.
            ret = ex.Message
        End Try

        ' Hier wird eine Fatei erstellt und dort das Ergebniss des Befehls reingeschrieben

        Dim dirpath As String
        dirpath = IO.Path.GetDirectoryName(pfad)
        dirpath = System.IO.Path.Combine(dirpath, "fertig.txt")

        ' FileMode.Create truncates an existing fertig.txt. Encoding.Default writes in the system
        ' ANSI code page, the same encoding dtaus_einreichen uses.
        Dim stream As FileStream = New FileStream(dirpath, IO.FileMode.Create)
        Dim writer As StreamWriter = New StreamWriter(stream, Encoding.Default)
        writer.Write(ret)
        writer.Close()
        stream.Close()

        Return ret
    End Function

#End Region

End Class
