' Stand-in for the Subsembly SEPA library (Subsembly.Sepa): IBAN/BIC, pain.001 credit transfers and
' pain.008 direct debits, written as and read back from ISO 20022 XML.
Imports System.Globalization
Imports System.Xml

Namespace Subsembly.Sepa

    Public Enum SepaWellKnownMessageInfos
        None = 0
        Pain_001_001_03
        Pain_001_002_03
        Pain_001_003_03
        Pain_008_001_02
        Pain_008_002_02
        Pain_008_003_02
    End Enum

    Public Enum SepaMessageType
        None = 0
        PaymentInitiationCreditTransfer
        PaymentInitiationDirectDebit
    End Enum

    Public Enum SepaTriState
        [Default] = 0
        [True] = 1
        [On] = 1
        [False] = 2
        [Off] = 2
    End Enum

    Public Class SepaIBAN
        Public ReadOnly Property IBAN As String

        Public Sub New(ByVal sIBAN As String)
            If Not IsValid(sIBAN) Then Throw New ArgumentException("Ungültige IBAN: " & sIBAN)
            IBAN = sIBAN
        End Sub

        ' Electronic form: no blanks or separators, upper case.
        Public Shared Function Capture(ByVal s As String) As String
            Return New String((If(s, "")).Where(Function(c) Char.IsLetterOrDigit(c)).ToArray()).ToUpperInvariant()
        End Function

        ' ISO 13616: two letters, two check digits, up to 30 alphanumerics, mod 97 = 1.
        Public Shared Function IsValid(ByVal s As String) As Boolean
            If s Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(s, "^[A-Z]{2}[0-9]{2}[A-Z0-9]{11,30}$") Then Return False
            Dim nRest As Integer = 0
            For Each c As Char In s.Substring(4) & s.Substring(0, 4)
                Dim sDigits As String = If(Char.IsDigit(c), c, CStr(AscW(c) - 55))
                For Each d As Char In sDigits
                    nRest = (nRest * 10 + AscW(d) - 48) Mod 97
                Next
            Next
            Return nRest = 1
        End Function

        Public Overrides Function ToString() As String
            Return IBAN
        End Function
    End Class

    Public Class SepaBIC
        Public ReadOnly Property BIC As String

        ' "" (no BIC, IBAN only) or 8 / 11 characters.
        Public Sub New(ByVal sBIC As String)
            BIC = If(sBIC, "").Trim().ToUpperInvariant()
            If BIC <> "" AndAlso Not Text.RegularExpressions.Regex.IsMatch(BIC, "^[A-Z]{6}[A-Z0-9]{2}([A-Z0-9]{3})?$") Then Throw New ArgumentException("Ungültige BIC: " & sBIC)
        End Sub

        Public Overrides Function ToString() As String
            Return BIC
        End Function
    End Class

    Public Class SepaParty
        Public Property Name As String
    End Class

    Public MustInherit Class SepaPaymentInitiation
        Public Property MessageIdentification As String = "M" & Guid.NewGuid().ToString("N").Substring(0, 30)
        Public Property CreationDateTime As DateTime = DateTime.Now
        Public ReadOnly Property InitiatingParty As New SepaParty

        ' The amounts of all transactions of all payment informations.
        Friend MustOverride Function Amounts() As IEnumerable(Of Decimal)

        Public ReadOnly Property NumberOfTransactions As Integer
            Get
                Return Amounts().Count()
            End Get
        End Property

        Public ReadOnly Property ControlSum As Decimal
            Get
                Return Amounts().Sum()
            End Get
        End Property
    End Class

    Public Class SepaCreditTransferTransactionInformation
        Public Property EndToEndId As String = "NOTPROVIDED"
        Public Property Amount As Decimal
        Public Property CreditorAgentBIC As SepaBIC
        Public ReadOnly Property Creditor As New SepaParty
        Public Property CreditorAccountIBAN As SepaIBAN
        Public Property RemittanceInformation As String
    End Class

    Public Class SepaCreditTransferPaymentInformation
        Public Property PaymentInformationId As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 30)
        Public Property BatchBooking As SepaTriState
        ' Date.MinValue (not set) means as soon as possible.
        Public Property RequestedExecutionDate As Date
        Public ReadOnly Property Debtor As New SepaParty
        Public Property DebtorAccountIBAN As SepaIBAN
        Public Property DebtorAgentBIC As SepaBIC
        Public ReadOnly Property TransactionInformations As New List(Of SepaCreditTransferTransactionInformation)
    End Class

    Public Class SepaCreditTransferPaymentInitiation
        Inherits SepaPaymentInitiation
        Public ReadOnly Property PaymentInformations As New List(Of SepaCreditTransferPaymentInformation)

        Friend Overrides Function Amounts() As IEnumerable(Of Decimal)
            Return PaymentInformations.SelectMany(Function(p) p.TransactionInformations).Select(Function(t) t.Amount)
        End Function
    End Class

    Public Class SepaDirectDebitTransactionInformation
        Public Property EndToEndId As String = "NOTPROVIDED"
        Public Property Amount As Decimal
        Public Property MandateIdentification As String
        Public Property MandateDateOfSignature As Date
        Public Property CreditorSchemeIdentification As String
        Public Property DebtorAgentBIC As SepaBIC
        Public ReadOnly Property Debtor As New SepaParty
        Public Property DebtorAccountIBAN As SepaIBAN
        Public Property RemittanceInformation As String
    End Class

    Public Class SepaDirectDebitPaymentInformation
        Public Property PaymentInformationId As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 30)
        Public Property BatchBooking As SepaTriState
        Public Property LocalInstrumentCode As String = "CORE"
        Public Property SequenceType As String = "OOFF"
        Public Property RequestedCollectionDate As Date
        Public ReadOnly Property Creditor As New SepaParty
        Public Property CreditorAccountIBAN As SepaIBAN
        Public Property CreditorAgentBIC As SepaBIC
        Public ReadOnly Property TransactionInformations As New List(Of SepaDirectDebitTransactionInformation)
    End Class

    Public Class SepaDirectDebitPaymentInitiation
        Inherits SepaPaymentInitiation
        Public ReadOnly Property PaymentInformations As New List(Of SepaDirectDebitPaymentInformation)

        Friend Overrides Function Amounts() As IEnumerable(Of Decimal)
            Return PaymentInformations.SelectMany(Function(p) p.TransactionInformations).Select(Function(t) t.Amount)
        End Function
    End Class

    Public Class SepaMessageInfo
        ' e.g. "pain.001.001.03"
        Public ReadOnly Property PainVersion As String
        Public ReadOnly Property XmlNamespace As String
        Public ReadOnly Property MessageType As SepaMessageType

        Private Sub New(ByVal wk As SepaWellKnownMessageInfos)
            PainVersion = VersionOf(wk)
            XmlNamespace = "urn:iso:std:iso:20022:tech:xsd:" & PainVersion
            MessageType = If(PainVersion.StartsWith("pain.001"), SepaMessageType.PaymentInitiationCreditTransfer, SepaMessageType.PaymentInitiationDirectDebit)
        End Sub

        ' Pain URN (also with ".xsd" or the older "sepade." form) to its message info; None when unknown.
        Public Shared Function GetZkaWellKnownMessageInfo(ByVal sUrn As String) As SepaWellKnownMessageInfos
            Dim s As String = If(sUrn, "").Trim()
            If s.EndsWith(".xsd") Then s = s.Substring(0, s.Length - 4)
            If s.Contains("pain.") Then s = s.Substring(s.IndexOf("pain."))
            For Each wk As SepaWellKnownMessageInfos In [Enum].GetValues(GetType(SepaWellKnownMessageInfos))
                If wk <> SepaWellKnownMessageInfos.None AndAlso VersionOf(wk) = s Then Return wk
            Next
            Return SepaWellKnownMessageInfos.None
        End Function

        Private Shared Function VersionOf(ByVal wk As SepaWellKnownMessageInfos) As String
            Return wk.ToString().Replace("_", ".").ToLowerInvariant()
        End Function

        Public Shared Function Create(ByVal wk As SepaWellKnownMessageInfos) As SepaMessageInfo
            If wk = SepaWellKnownMessageInfos.None Then Throw New ArgumentException("Unbekanntes SEPA-Format")
            Return New SepaMessageInfo(wk)
        End Function

        Public Function NewMessage() As SepaPaymentInitiation
            If MessageType = SepaMessageType.PaymentInitiationCreditTransfer Then Return New SepaCreditTransferPaymentInitiation
            Return New SepaDirectDebitPaymentInitiation
        End Function
    End Class

    Public Class SepaDocument
        Public ReadOnly Property MessageInfo As SepaMessageInfo
        Public ReadOnly Property Message As SepaPaymentInitiation

        Public Sub New(ByVal aMessageInfo As SepaMessageInfo, ByVal aMessage As SepaPaymentInitiation)
            MessageInfo = aMessageInfo
            Message = aMessage
        End Sub

        ' FinTS business transaction fitting the content (single/bulk, dated or not, CORE/COR1/B2B).
        Public ReadOnly Property HbciSegmentType As String
            Get
                Dim bSingle As Boolean = Message.NumberOfTransactions = 1
                If TypeOf Message Is SepaCreditTransferPaymentInitiation Then
                    Dim bDated As Boolean = DirectCast(Message, SepaCreditTransferPaymentInitiation).PaymentInformations.Any(Function(p) p.RequestedExecutionDate.Date > Date.Today)
                    Return If(bSingle, If(bDated, "HKCSE", "HKCCS"), If(bDated, "HKCME", "HKCCM"))
                End If
                Dim aPis = DirectCast(Message, SepaDirectDebitPaymentInitiation).PaymentInformations
                Select Case If(aPis.Count = 0, "CORE", aPis(0).LocalInstrumentCode)
                    Case "COR1" : Return If(bSingle, "HKDSC", "HKDMC")
                    Case "B2B" : Return If(bSingle, "HKBSE", "HKBME")
                    Case Else : Return If(bSingle, "HKDSE", "HKDME")
                End Select
            End Get
        End Property

        ' Writes the pain document (with an XML declaration when the writer is still empty).
        Public Sub WriteXml(ByVal aWriter As XmlWriter)
            Dim w As New SepaXmlOut With {.W = aWriter, .Ns = MessageInfo.XmlNamespace}
            If aWriter.WriteState = WriteState.Start Then aWriter.WriteStartDocument()
            w.Open("Document")
            Dim bCT As Boolean = TypeOf Message Is SepaCreditTransferPaymentInitiation
            w.Open(If(bCT, "CstmrCdtTrfInitn", "CstmrDrctDbtInitn"))
            w.Open("GrpHdr")
            w.Elem("MsgId", Message.MessageIdentification)
            w.Elem("CreDtTm", Message.CreationDateTime.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture))
            w.Elem("NbOfTxs", Message.NumberOfTransactions.ToString())
            w.Elem("CtrlSum", SepaXmlOut.Amt(Message.ControlSum))
            w.Path("InitgPty/Nm", Message.InitiatingParty.Name)
            w.Close(1)
            If bCT Then
                For Each pi As SepaCreditTransferPaymentInformation In DirectCast(Message, SepaCreditTransferPaymentInitiation).PaymentInformations
                    w.Open("PmtInf")
                    w.PmtInfHead(pi.PaymentInformationId, "TRF", pi.BatchBooking, pi.TransactionInformations.Count, pi.TransactionInformations.Sum(Function(t) t.Amount))
                    w.Path("PmtTpInf/SvcLvl/Cd", "SEPA")
                    w.Elem("ReqdExctnDt", If(pi.RequestedExecutionDate = Date.MinValue, "1999-01-01", pi.RequestedExecutionDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)))
                    w.Path("Dbtr/Nm", pi.Debtor.Name)
                    w.Path("DbtrAcct/Id/IBAN", pi.DebtorAccountIBAN.IBAN)
                    w.Agent("DbtrAgt", pi.DebtorAgentBIC, True)
                    w.Elem("ChrgBr", "SLEV")
                    For Each tx As SepaCreditTransferTransactionInformation In pi.TransactionInformations
                        w.Open("CdtTrfTxInf")
                        w.Path("PmtId/EndToEndId", tx.EndToEndId)
                        w.Open("Amt")
                        w.Amount("InstdAmt", tx.Amount)
                        w.Close(1)
                        w.Agent("CdtrAgt", tx.CreditorAgentBIC, False)
                        w.Path("Cdtr/Nm", tx.Creditor.Name)
                        w.Path("CdtrAcct/Id/IBAN", tx.CreditorAccountIBAN.IBAN)
                        w.Path("RmtInf/Ustrd", tx.RemittanceInformation)
                        w.Close(1)
                    Next
                    w.Close(1)
                Next
            Else
                For Each pi As SepaDirectDebitPaymentInformation In DirectCast(Message, SepaDirectDebitPaymentInitiation).PaymentInformations
                    ' One creditor id for all transactions goes to PmtInf, otherwise to each transaction.
                    Dim aIds = pi.TransactionInformations.Select(Function(t) t.CreditorSchemeIdentification).Distinct().ToList()
                    Dim sCommonId As String = If(aIds.Count = 1, aIds(0), Nothing)
                    w.Open("PmtInf")
                    w.PmtInfHead(pi.PaymentInformationId, "DD", pi.BatchBooking, pi.TransactionInformations.Count, pi.TransactionInformations.Sum(Function(t) t.Amount))
                    w.Open("PmtTpInf")
                    w.Path("SvcLvl/Cd", "SEPA")
                    w.Path("LclInstrm/Cd", pi.LocalInstrumentCode)
                    w.Elem("SeqTp", pi.SequenceType)
                    w.Close(1)
                    w.Elem("ReqdColltnDt", If(pi.RequestedCollectionDate = Date.MinValue, "1999-01-01", pi.RequestedCollectionDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)))
                    w.Path("Cdtr/Nm", pi.Creditor.Name)
                    w.Path("CdtrAcct/Id/IBAN", pi.CreditorAccountIBAN.IBAN)
                    w.Agent("CdtrAgt", pi.CreditorAgentBIC, True)
                    w.Elem("ChrgBr", "SLEV")
                    w.CreditorId(sCommonId)
                    For Each tx As SepaDirectDebitTransactionInformation In pi.TransactionInformations
                        w.Open("DrctDbtTxInf")
                        w.Path("PmtId/EndToEndId", tx.EndToEndId)
                        w.Amount("InstdAmt", tx.Amount)
                        w.Open("DrctDbtTx")
                        w.Open("MndtRltdInf")
                        w.Elem("MndtId", tx.MandateIdentification)
                        w.Elem("DtOfSgntr", tx.MandateDateOfSignature.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
                        w.Close(1)
                        If sCommonId Is Nothing Then w.CreditorId(tx.CreditorSchemeIdentification)
                        w.Close(1)
                        w.Agent("DbtrAgt", tx.DebtorAgentBIC, True)
                        w.Path("Dbtr/Nm", tx.Debtor.Name)
                        w.Path("DbtrAcct/Id/IBAN", tx.DebtorAccountIBAN.IBAN)
                        w.Path("RmtInf/Ustrd", tx.RemittanceInformation)
                        w.Close(1)
                    Next
                    w.Close(1)
                Next
            End If
            w.Close(2)
            aWriter.Flush()
        End Sub

        ' Writes the whole XML document (declaration and Document element).
        Public Sub WriteDocumentXml(ByVal aWriter As XmlWriter)
            aWriter.WriteStartDocument()
            WriteXml(aWriter)
            aWriter.WriteEndDocument()
            aWriter.Flush()
        End Sub

        ' Reads a pain.001 or pain.008 file.
        Public Shared Function NewDocument(ByVal sPath As String) As SepaDocument
            Dim xd As New XmlDocument
            xd.Load(sPath)
            Dim xInit As XmlElement = SepaXmlIn.Kids(xd.DocumentElement, "*").FirstOrDefault()
            If xd.DocumentElement.LocalName <> "Document" OrElse xInit Is Nothing Then Throw New FormatException("Keine SEPA-Datei: " & sPath)
            Dim wk As SepaWellKnownMessageInfos = SepaMessageInfo.GetZkaWellKnownMessageInfo(xd.DocumentElement.NamespaceURI)
            If wk = SepaWellKnownMessageInfos.None Then wk = If(xInit.LocalName = "CstmrCdtTrfInitn", SepaWellKnownMessageInfos.Pain_001_001_03, If(xInit.LocalName = "CstmrDrctDbtInitn", SepaWellKnownMessageInfos.Pain_008_001_02, SepaWellKnownMessageInfos.None))
            Dim mi As SepaMessageInfo = SepaMessageInfo.Create(wk)
            Dim msg As SepaPaymentInitiation = mi.NewMessage()
            msg.MessageIdentification = SepaXmlIn.Txt(xInit, "GrpHdr/MsgId")
            Dim sCre As String = SepaXmlIn.Txt(xInit, "GrpHdr/CreDtTm")
            If sCre IsNot Nothing Then msg.CreationDateTime = XmlConvert.ToDateTime(sCre, XmlDateTimeSerializationMode.Unspecified)
            msg.InitiatingParty.Name = SepaXmlIn.Txt(xInit, "GrpHdr/InitgPty/Nm")
            For Each xPi As XmlElement In SepaXmlIn.Kids(xInit, "PmtInf")
                If TypeOf msg Is SepaCreditTransferPaymentInitiation Then
                    Dim pi As New SepaCreditTransferPaymentInformation
                    pi.PaymentInformationId = SepaXmlIn.Txt(xPi, "PmtInfId")
                    pi.BatchBooking = SepaXmlIn.Tri(xPi)
                    Dim dExec As Date = SepaXmlIn.Dat(xPi, "ReqdExctnDt")
                    If dExec <> New Date(1999, 1, 1) Then pi.RequestedExecutionDate = dExec
                    pi.Debtor.Name = SepaXmlIn.Txt(xPi, "Dbtr/Nm")
                    pi.DebtorAccountIBAN = New SepaIBAN(SepaXmlIn.Txt(xPi, "DbtrAcct/Id/IBAN"))
                    pi.DebtorAgentBIC = SepaXmlIn.Bic(xPi, "DbtrAgt")
                    For Each xTx As XmlElement In SepaXmlIn.Kids(xPi, "CdtTrfTxInf")
                        Dim tx As New SepaCreditTransferTransactionInformation
                        tx.EndToEndId = SepaXmlIn.Txt(xTx, "PmtId/EndToEndId")
                        tx.Amount = SepaXmlIn.Amt(xTx, "Amt/InstdAmt")
                        tx.CreditorAgentBIC = SepaXmlIn.Bic(xTx, "CdtrAgt")
                        tx.Creditor.Name = SepaXmlIn.Txt(xTx, "Cdtr/Nm")
                        tx.CreditorAccountIBAN = New SepaIBAN(SepaXmlIn.Txt(xTx, "CdtrAcct/Id/IBAN"))
                        tx.RemittanceInformation = SepaXmlIn.Txt(xTx, "RmtInf/Ustrd")
                        pi.TransactionInformations.Add(tx)
                    Next
                    DirectCast(msg, SepaCreditTransferPaymentInitiation).PaymentInformations.Add(pi)
                Else
                    Dim pi As New SepaDirectDebitPaymentInformation
                    pi.PaymentInformationId = SepaXmlIn.Txt(xPi, "PmtInfId")
                    pi.BatchBooking = SepaXmlIn.Tri(xPi)
                    pi.LocalInstrumentCode = If(SepaXmlIn.Txt(xPi, "PmtTpInf/LclInstrm/Cd"), "CORE")
                    pi.SequenceType = If(SepaXmlIn.Txt(xPi, "PmtTpInf/SeqTp"), "OOFF")
                    pi.RequestedCollectionDate = SepaXmlIn.Dat(xPi, "ReqdColltnDt")
                    pi.Creditor.Name = SepaXmlIn.Txt(xPi, "Cdtr/Nm")
                    pi.CreditorAccountIBAN = New SepaIBAN(SepaXmlIn.Txt(xPi, "CdtrAcct/Id/IBAN"))
                    pi.CreditorAgentBIC = SepaXmlIn.Bic(xPi, "CdtrAgt")
                    Dim sPiId As String = SepaXmlIn.Txt(xPi, "CdtrSchmeId/Id/PrvtId/Othr/Id")
                    For Each xTx As XmlElement In SepaXmlIn.Kids(xPi, "DrctDbtTxInf")
                        Dim tx As New SepaDirectDebitTransactionInformation
                        tx.EndToEndId = SepaXmlIn.Txt(xTx, "PmtId/EndToEndId")
                        tx.Amount = SepaXmlIn.Amt(xTx, "InstdAmt")
                        tx.MandateIdentification = SepaXmlIn.Txt(xTx, "DrctDbtTx/MndtRltdInf/MndtId")
                        tx.MandateDateOfSignature = SepaXmlIn.Dat(xTx, "DrctDbtTx/MndtRltdInf/DtOfSgntr")
                        tx.CreditorSchemeIdentification = If(SepaXmlIn.Txt(xTx, "DrctDbtTx/CdtrSchmeId/Id/PrvtId/Othr/Id"), sPiId)
                        tx.DebtorAgentBIC = SepaXmlIn.Bic(xTx, "DbtrAgt")
                        tx.Debtor.Name = SepaXmlIn.Txt(xTx, "Dbtr/Nm")
                        tx.DebtorAccountIBAN = New SepaIBAN(SepaXmlIn.Txt(xTx, "DbtrAcct/Id/IBAN"))
                        tx.RemittanceInformation = SepaXmlIn.Txt(xTx, "RmtInf/Ustrd")
                        pi.TransactionInformations.Add(tx)
                    Next
                    DirectCast(msg, SepaDirectDebitPaymentInitiation).PaymentInformations.Add(pi)
                End If
            Next
            Return New SepaDocument(mi, msg)
        End Function
    End Class

    ' Writes pain elements in the document's namespace.
    Friend Class SepaXmlOut
        Public W As XmlWriter
        Public Ns As String

        Public Shared Function Amt(ByVal d As Decimal) As String
            Return d.ToString("0.00", CultureInfo.InvariantCulture)
        End Function

        Public Sub Open(ByVal sName As String)
            W.WriteStartElement(sName, Ns)
        End Sub

        Public Sub Close(ByVal n As Integer)
            For i As Integer = 1 To n
                W.WriteEndElement()
            Next
        End Sub

        Public Sub Elem(ByVal sName As String, ByVal sValue As String)
            W.WriteElementString(sName, Ns, sValue)
        End Sub

        ' "A/B/C" nested elements; nothing when the value is empty.
        Public Sub Path(ByVal sPath As String, ByVal sValue As String)
            If String.IsNullOrEmpty(sValue) Then Return
            Dim a As String() = sPath.Split("/"c)
            For i As Integer = 0 To a.Length - 2
                Open(a(i))
            Next
            Elem(a(a.Length - 1), sValue)
            Close(a.Length - 1)
        End Sub

        Public Sub Amount(ByVal sName As String, ByVal d As Decimal)
            Open(sName)
            W.WriteAttributeString("Ccy", "EUR")
            W.WriteString(Amt(d))
            Close(1)
        End Sub

        ' An empty BIC is left out, or written as NOTPROVIDED where the agent is required.
        Public Sub Agent(ByVal sName As String, ByVal aBIC As SepaBIC, ByVal bRequired As Boolean)
            Dim sBIC As String = If(aBIC Is Nothing, "", aBIC.BIC)
            If sBIC <> "" Then
                Path(sName & "/FinInstnId/BIC", sBIC)
            ElseIf bRequired Then
                Path(sName & "/FinInstnId/Othr/Id", "NOTPROVIDED")
            End If
        End Sub

        Public Sub PmtInfHead(ByVal sId As String, ByVal sMethod As String, ByVal bb As SepaTriState, ByVal nTxs As Integer, ByVal dSum As Decimal)
            Elem("PmtInfId", sId)
            Elem("PmtMtd", sMethod)
            If bb <> SepaTriState.Default Then Elem("BtchBookg", If(bb = SepaTriState.True, "true", "false"))
            Elem("NbOfTxs", nTxs.ToString())
            Elem("CtrlSum", Amt(dSum))
        End Sub

        Public Sub CreditorId(ByVal sId As String)
            If String.IsNullOrEmpty(sId) Then Return
            Open("CdtrSchmeId")
            Open("Id")
            Open("PrvtId")
            Open("Othr")
            Elem("Id", sId)
            Path("SchmeNm/Prtry", "SEPA")
            Close(4)
        End Sub
    End Class

    ' Reads pain elements by local name (any namespace).
    Friend Class SepaXmlIn
        Public Shared Function Kids(ByVal x As XmlElement, ByVal sName As String) As IEnumerable(Of XmlElement)
            Return x.ChildNodes.OfType(Of XmlElement)().Where(Function(e) sName = "*" OrElse e.LocalName = sName)
        End Function

        Public Shared Function Txt(ByVal x As XmlElement, ByVal sPath As String) As String
            For Each sName As String In sPath.Split("/"c)
                x = Kids(x, sName).FirstOrDefault()
                If x Is Nothing Then Return Nothing
            Next
            Return x.InnerText.Trim()
        End Function

        Public Shared Function Dat(ByVal x As XmlElement, ByVal sPath As String) As Date
            Dim s As String = Txt(x, sPath)
            Return If(s Is Nothing, Date.MinValue, Date.ParseExact(s, "yyyy-MM-dd", CultureInfo.InvariantCulture))
        End Function

        Public Shared Function Amt(ByVal x As XmlElement, ByVal sPath As String) As Decimal
            Return Decimal.Parse(Txt(x, sPath), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture)
        End Function

        Public Shared Function Bic(ByVal x As XmlElement, ByVal sAgent As String) As SepaBIC
            Return New SepaBIC(If(If(Txt(x, sAgent & "/FinInstnId/BIC"), Txt(x, sAgent & "/FinInstnId/BICFI")), ""))
        End Function

        Public Shared Function Tri(ByVal x As XmlElement) As SepaTriState
            Select Case Txt(x, "BtchBookg")
                Case "true", "1" : Return SepaTriState.True
                Case "false", "0" : Return SepaTriState.False
                Case Else : Return SepaTriState.Default
            End Select
        End Function
    End Class

End Namespace
