' Stand-in for the Subsembly FinTS orders (Subsembly.FinTS): global configuration (FinLicense, FinDialog),
' the order builders and the orders they build. Each order carries what the program gave it and is
' answered by the plain bank stand-in (FinTSBank.vb) from the bank data folder.
Imports System.Text
Imports System.Xml
Imports Subsembly.Sepa
Imports Subsembly.Swift

Namespace Subsembly.FinTS

    Public NotInheritable Class FinLicense
        ' The plain bank asks for no library licence.
        Public Shared Sub SetLicenseToken(ByVal sToken As String)
        End Sub
    End Class

    Public NotInheritable Class FinDialog
        ' The bank refuses every order while no product register number is set.
        Public Shared Property ProductRegisterNo As String
        Public Shared Property ProductVersion As String
        ' PIN handed to the bank instead of asking the user (Nothing: none given).
        Public Shared Property Pin As String
    End Class

    Public Class FinByteBuffer
        Private m_aBytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(ByVal aBytes As Byte())
            m_aBytes = aBytes
        End Sub

        Public ReadOnly Property Bytes As Byte()
            Get
                Return m_aBytes
            End Get
        End Property

        Public ReadOnly Property Offset As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return m_aBytes.Length
            End Get
        End Property

        Public Sub AppendString(ByVal s As String)
            m_aBytes = m_aBytes.Concat(Encoding.GetEncoding(28591).GetBytes(s)).ToArray()
        End Sub
    End Class

    ' Base of every order. The bank sets Executed once it answered, Success when it accepted.
    Public MustInherit Class FinOrder
        Friend ReadOnly Acct As FinAcct
        Friend ReadOnly Segment As String
        Friend m_bExecuted, m_bSuccess As Boolean

        Friend Sub New(ByVal aAcct As FinAcct, ByVal sSegment As String)
            Acct = aAcct
            Segment = sSegment
        End Sub

        Public ReadOnly Property Executed As Boolean
            Get
                Return m_bExecuted
            End Get
        End Property

        Public ReadOnly Property Success As Boolean
            Get
                Return m_bSuccess
            End Get
        End Property

        ' Fills the results from the bank's data; False (with the reason in the trace) refuses the order.
        Friend MustOverride Function Answer(ByVal aBank As FinBank) As Boolean
    End Class

    Public MustInherit Class FinOrderBuilder
        Protected ReadOnly m_aContact As FinContact

        Protected Sub New(ByVal aContact As FinContact)
            m_aContact = aContact
        End Sub
    End Class

    ' HKKAZ: booked (and pending) movements of a period.
    Public Class FinAcctMvmtsSpecifiedPeriodBuilder
        Inherits FinOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact)
        End Sub

        ' An empty SwiftDate (New SwiftDate) leaves that end of the period open.
        Public Function Build(ByVal aAcct As FinAcct, ByVal bAllAccounts As Boolean, ByVal aFrom As SwiftDate, ByVal aTo As SwiftDate, ByVal nMaxEntries As Integer, ByVal sContinuation As String) As FinAcctMvmtsSpecifiedPeriod
            ' bAllAccounts, nMaxEntries and sContinuation are ignored here, so the answer always
            ' covers aAcct alone and comes in one piece. The library's builder puts these values
            ' into the HKKAZ order it sends to the bank.
            Return New FinAcctMvmtsSpecifiedPeriod(aAcct, aFrom, aTo)
        End Function
    End Class

    Public Class FinAcctMvmtsSpecifiedPeriod
        Inherits FinOrder
        Private ReadOnly m_aFrom, m_aTo As SwiftDate
        Public Property BookedTrans As SwiftStatementReader
        Public Property NonbookedTrans As SwiftStatementReader

        Friend Sub New(ByVal aAcct As FinAcct, ByVal aFrom As SwiftDate, ByVal aTo As SwiftDate)
            MyBase.New(aAcct, "HKKAZ")
            m_aFrom = aFrom
            m_aTo = aTo
        End Sub

        ' <AcctNo>.sta holds the booked, <AcctNo>.942 the pending movements.
        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            aBank.Log("Zeitraum: " & If(m_aFrom.HasValue, m_aFrom.ToString(), "offen") & " bis " & If(m_aTo.HasValue, m_aTo.ToString(), "offen"))
            Dim sFile As String = aBank.AcctFile(Acct, ".sta")
            If sFile Is Nothing Then
                aBank.Log("Keine Umsätze für das Konto vorhanden.")
                Return True
            End If
            Dim n As Integer
            BookedTrans = New SwiftStatementReader(Mt940Period.Filter(sFile.ReadBankText(), m_aFrom, m_aTo, n))
            aBank.Log(n & " gebuchte Umsätze aus " & Path.GetFileName(sFile))
            sFile = aBank.AcctFile(Acct, ".942")
            If sFile IsNot Nothing Then
                NonbookedTrans = New SwiftStatementReader(Mt940Period.Filter(sFile.ReadBankText(), m_aFrom, m_aTo, n))
                aBank.Log(n & " vorgemerkte Umsätze aus " & Path.GetFileName(sFile))
            End If
            Return True
        End Function
    End Class

    ' HKSAL: balance of one account or of all accounts of the customer.
    Public Class FinAcctBalBuilder
        Inherits FinOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact)
        End Sub

        Public Function Build(ByVal aAcct As FinAcct, ByVal bAllAccounts As Boolean) As FinAcctBal
            Return New FinAcctBal(aAcct, bAllAccounts)
        End Function
    End Class

    Public Class FinAcctBalResp
        Public Property Account As FinAcct
        Public Property CurrentBal As SwiftBalance
    End Class

    Public Class FinAcctBal
        Inherits FinOrder
        Private ReadOnly m_bAllAccounts As Boolean
        Public Property AcctBals As FinAcctBalResp()

        Friend Sub New(ByVal aAcct As FinAcct, ByVal bAllAccounts As Boolean)
            MyBase.New(aAcct, "HKSAL")
            m_bAllAccounts = bAllAccounts
        End Sub

        ' The current balance is the closing balance of the newest statement in <AcctNo>.sta.
        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            Dim aAccts As IEnumerable(Of FinAcct) = If(m_bAllAccounts, aBank.Contact.UPD.Where(Function(a) a.AcctNo <> "").Select(Function(a) a.Acct), {Acct})
            Dim aResps As New List(Of FinAcctBalResp)
            For Each aAcct As FinAcct In aAccts
                Dim aBal As SwiftBalance = Nothing
                Dim sFile As String = aBank.AcctFile(aAcct, ".sta")
                If sFile IsNot Nothing Then
                    For Each msg As Swift9xxBase In Swift9xxBase.ReadAllMessages(New SwiftStatementReader(sFile.ReadBankText()), 940)
                        If msg.ClosingBalance IsNot Nothing AndAlso (aBal Is Nothing OrElse msg.ClosingBalance.Date >= aBal.Date) Then aBal = msg.ClosingBalance
                    Next
                End If
                aBank.Log("Saldo " & aAcct.AcctNo & ": " & If(aBal Is Nothing, "keiner vorhanden", aBal.Date.ToString() & " " & SwiftAmt.Format(aBal.DecValue, ","c, 2) & " " & aBal.Currency))
                If aBal IsNot Nothing OrElse Not m_bAllAccounts Then aResps.Add(New FinAcctBalResp With {.Account = aAcct, .CurrentBal = aBal})
            Next
            AcctBals = aResps.ToArray()
            Return True
        End Function
    End Class

    Public Enum FinAcctStmtFormat
        Unspecified = 0
        Pdf = 1
        Mt940 = 2
        Iso8583 = 3
    End Enum

    Public Class FinAcctStmt
        Public Property StmtNo As Integer
        Public Property StmtYear As Integer
        Public Property FromDate As SwiftDate
        Public Property ToDate As SwiftDate
        Public Property StmtFormat As FinAcctStmtFormat
        Public Property StmtBuffer As FinByteBuffer
    End Class

    ' HKEKA: electronic statements.
    Public Class FinAcctStmtBuilder
        Inherits FinOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact)
        End Sub

        Public ReadOnly Property IsSupported As Boolean
            Get
                ' This is fixed True in this stub, so a bank without electronic statements cannot
                ' be imitated. In the library it reflects whether the bank offers HKEKA to the
                ' contact.
                Return True
            End Get
        End Property

        ' nStmtNo and nStmtYear 0: all statements not fetched yet; otherwise that one statement.
        Public Function Build(ByVal aAcct As FinAcct, ByVal nFormat As FinAcctStmtFormat, ByVal nStmtNo As Integer, ByVal nStmtYear As Integer, ByVal nMaxEntries As Integer, ByVal sContinuation As String) As FinAcctStmtOrder
            ' nMaxEntries and sContinuation are ignored here, and every matching statement comes
            ' back in one answer. The library passes these values on to the bank.
            Return New FinAcctStmtOrder(aAcct, nFormat, nStmtNo, nStmtYear)
        End Function
    End Class

    Public Class FinAcctStmtOrder
        Inherits FinOrder
        Private ReadOnly m_nFormat As FinAcctStmtFormat
        Private ReadOnly m_nStmtNo, m_nStmtYear As Integer
        Public ReadOnly Property AcctStmts As New List(Of FinAcctStmt)

        Friend Sub New(ByVal aAcct As FinAcct, ByVal nFormat As FinAcctStmtFormat, ByVal nStmtNo As Integer, ByVal nStmtYear As Integer)
            MyBase.New(aAcct, "HKEKA")
            m_nFormat = nFormat
            m_nStmtNo = nStmtNo
            m_nStmtYear = nStmtYear
        End Sub

        ' Statement files: <AcctNo>_<Jahr>_<Nr>[_<yyyyMMdd>_<yyyyMMdd>].<pdf|mt940|iso8583>; the names
        ' of the delivered ones are kept in abgeholt.txt of the bank folder.
        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            Dim sDone As String = Path.Combine(aBank.Folder, "abgeholt.txt")
            Dim aDone As New List(Of String)
            If File.Exists(sDone) Then aDone.AddRange(File.ReadAllLines(sDone))
            For Each sFile As String In aBank.AcctFiles(Acct, "_")
                Dim aStmt As FinAcctStmt = StmtFile.Read(sFile)
                If aStmt Is Nothing OrElse (m_nFormat <> FinAcctStmtFormat.Unspecified AndAlso aStmt.StmtFormat <> m_nFormat) Then Continue For
                If If(m_nStmtNo = 0 AndAlso m_nStmtYear = 0, aDone.Contains(Path.GetFileName(sFile)), aStmt.StmtNo <> m_nStmtNo OrElse aStmt.StmtYear <> m_nStmtYear) Then Continue For
                AcctStmts.Add(aStmt)
                aDone.Add(Path.GetFileName(sFile))
                aBank.Log("Kontoauszug " & aStmt.StmtNo & "/" & aStmt.StmtYear & " (" & aStmt.StmtFormat.ToString() & ", " & aStmt.FromDate.ToString() & " - " & aStmt.ToDate.ToString() & ") aus " & Path.GetFileName(sFile))
            Next
            If AcctStmts.Count = 0 Then aBank.Log("Keine Kontoauszüge vorhanden.")
            File.WriteAllLines(sDone, aDone.Distinct())
            Return True
        End Function
    End Class

    ' HKWPD: statement of holdings from <AcctNo>.535.
    Public Class FinPortfListBuilder
        Inherits FinOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact)
        End Sub

        Public Function Build(ByVal aAcct As FinAcct) As FinPortfListOrder
            Return New FinPortfListOrder(aAcct)
        End Function
    End Class

    Public Class FinPortfListOrder
        Inherits FinOrder
        Public Property PortfSecuritiesList As SwiftStatementOfHoldings

        Friend Sub New(ByVal aAcct As FinAcct)
            MyBase.New(aAcct, "HKWPD")
        End Sub

        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            Dim sFile As String = aBank.AcctFile(Acct, ".535")
            If sFile Is Nothing Then Return aBank.Refuse("Das Konto " & Acct.AcctNo & " ist kein Depot (keine Depotaufstellung vorhanden).")
            PortfSecuritiesList = SwiftStatementOfHoldings.Parse(sFile.ReadBankText())
            aBank.Log("Depotaufstellung mit " & PortfSecuritiesList.NumberOfFinancialInstruments & " Wertpapieren aus " & Path.GetFileName(sFile))
            Return True
        End Function
    End Class

    ' HKCDB: all SEPA standing orders of the account, from <AcctNo>_sto*.xml (pain.001).
    Public Class FinSepaAllStoBuilder
        Inherits FinOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact)
        End Sub

        Public Function Build(ByVal aAcct As FinAcct, ByVal sPainFormat As String, ByVal sOrderId As String, ByVal nMaxEntries As Integer, ByVal sContinuation As String) As FinSepaAllSto
            ' sPainFormat, sOrderId, nMaxEntries and sContinuation are ignored, and every standing
            ' order file of the account is returned. The library sends these values to the bank to
            ' pick the format, a single order and the paging.
            Return New FinSepaAllSto(aAcct)
        End Function
    End Class

    Public Class FinSepaSto
        Public Property SepaDocument As SepaDocument
    End Class

    Public Class FinSepaAllSto
        Inherits FinOrder
        Public Property AllSepaStos As FinSepaSto() = New FinSepaSto() {}

        Friend Sub New(ByVal aAcct As FinAcct)
            MyBase.New(aAcct, "HKCDB")
        End Sub

        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            AllSepaStos = aBank.AcctFiles(Acct, "_sto").Where(Function(f) f.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)).
                Select(Function(f) New FinSepaSto With {.SepaDocument = SepaDocument.NewDocument(f)}).ToArray()
            aBank.Log(AllSepaStos.Length & " Daueraufträge")
            Return True
        End Function
    End Class

    ' SEPA submissions: each builder names its FinTS business transaction; Build wraps the document.
    Public MustInherit Class FinSepaOrderBuilder
        Inherits FinOrderBuilder
        Private ReadOnly m_sSegment As String
        Private ReadOnly m_bDirDeb As Boolean

        Protected Sub New(ByVal aContact As FinContact, ByVal sSegment As String, ByVal bDirDeb As Boolean)
            MyBase.New(aContact)
            m_sSegment = sSegment
            m_bDirDeb = bDirDeb
        End Sub

        ' The pain formats the bank accepts for this transaction, preferred first.
        Public ReadOnly Property SupportedPainFormats As String()
            Get
                ' This is a fixed list in this stub, the same for every bank and contact. The
                ' library takes the supported pain formats from the bank's parameter data.
                Return If(m_bDirDeb, {"pain.008.001.02", "pain.008.003.02", "pain.008.002.02"},
                    {"pain.001.001.03", "pain.001.003.03", "pain.001.002.03"}).Select(Function(s) "urn:iso:std:iso:20022:tech:xsd:" & s).ToArray()
            End Get
        End Property

        Public Function Build(ByVal aAcct As FinAcct, ByVal aDocument As SepaDocument) As FinOrder
            Return New FinSepaOrder(aAcct, m_sSegment, m_bDirDeb, aDocument, SupportedPainFormats)
        End Function
    End Class

    Public Class FinSepaSingRemittBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKCCS", False)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedSingRemittBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKCSE", False)
        End Sub
    End Class

    Public Class FinSepaMultRemittBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKCCM", False)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedMultRemittBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKCME", False)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedMultDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKDME", True)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedSingDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKDSE", True)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedBusinessMultDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKBME", True)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedCor1SingDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKDSC", True)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedBusinessSingDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKBSE", True)
        End Sub
    End Class

    Public Class FinSepaSubmitPostdatedCor1MultDirDebBuilder
        Inherits FinSepaOrderBuilder
        Public Sub New(ByVal aContact As FinContact)
            MyBase.New(aContact, "HKDMC", True)
        End Sub
    End Class

    Public Class FinSepaOrder
        Inherits FinOrder
        Private ReadOnly m_bDirDeb As Boolean
        Private ReadOnly m_aFormats As String()
        Public ReadOnly Property SepaDocument As SepaDocument

        Friend Sub New(ByVal aAcct As FinAcct, ByVal sSegment As String, ByVal bDirDeb As Boolean, ByVal aDocument As SepaDocument, ByVal aFormats As String())
            MyBase.New(aAcct, sSegment)
            m_bDirDeb = bDirDeb
            SepaDocument = aDocument
            m_aFormats = aFormats
        End Sub

        ' The document's own account (debtor of a transfer, creditor of a direct debit) must be the
        ' ordering account; the accepted document is filed as XML into Ausgang.
        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            If SepaDocument Is Nothing Then Return aBank.Refuse("Kein SEPA-Dokument übergeben.")
            If Not m_aFormats.Contains(SepaDocument.MessageInfo.XmlNamespace) Then Return aBank.Refuse("SEPA-Format " & SepaDocument.MessageInfo.PainVersion & " wird für " & Segment & " nicht unterstützt.")
            Dim aIBANs As List(Of SepaIBAN)
            If m_bDirDeb AndAlso TypeOf SepaDocument.Message Is SepaDirectDebitPaymentInitiation Then
                aIBANs = DirectCast(SepaDocument.Message, SepaDirectDebitPaymentInitiation).PaymentInformations.Select(Function(p) p.CreditorAccountIBAN).ToList()
            ElseIf Not m_bDirDeb AndAlso TypeOf SepaDocument.Message Is SepaCreditTransferPaymentInitiation Then
                aIBANs = DirectCast(SepaDocument.Message, SepaCreditTransferPaymentInitiation).PaymentInformations.Select(Function(p) p.DebtorAccountIBAN).ToList()
            Else
                Return aBank.Refuse("Das SEPA-Dokument passt nicht zum Auftrag " & Segment & ".")
            End If
            If SepaDocument.Message.NumberOfTransactions = 0 Then Return aBank.Refuse("Das SEPA-Dokument enthält keine Zahlungen.")
            If Acct.IBAN Is Nothing Then Return aBank.Refuse("Das Konto " & Acct.AcctNo & " hat keine IBAN.")
            For Each aIBAN As SepaIBAN In aIBANs
                If aIBAN Is Nothing OrElse FinUtil.CompareAcctNo(aIBAN.IBAN, Acct.IBAN) <> 0 Then
                    Return aBank.Refuse("Die IBAN " & If(aIBAN Is Nothing, "(keine)", aIBAN.IBAN) & " im SEPA-Dokument ist nicht die des Auftraggeberkontos " & Acct.IBAN & ".")
                End If
            Next
            Dim sFile As String = aBank.OutboxFile(Segment & ".xml")
            Using w As XmlWriter = XmlWriter.Create(sFile, New XmlWriterSettings With {.Indent = True, .Encoding = New UTF8Encoding(False)})
                SepaDocument.WriteDocumentXml(w)
            End Using
            aBank.Log(SepaDocument.MessageInfo.PainVersion & ": " & SepaDocument.Message.NumberOfTransactions & " Zahlungen, Summe " &
                SwiftAmt.Format(SepaDocument.Message.ControlSum, ","c, 2) & " EUR, abgelegt als " & sFile)
            Return True
        End Function
    End Class

End Namespace
