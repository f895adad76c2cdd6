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
            Throw New NotImplementedException()
        End Function

        ' ISO 13616: two letters, two check digits, up to 30 alphanumerics, mod 97 = 1.
        Public Shared Function IsValid(ByVal s As String) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Overrides Function ToString() As String
            Return IBAN
        End Function
    End Class

    Public Class SepaBIC
        Public ReadOnly Property BIC As String

        ' "" (no BIC, IBAN only) or 8 / 11 characters.
        Public Sub New(ByVal sBIC As String)
            Throw New NotImplementedException()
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
        Public MustOverride ReadOnly Property NumberOfTransactions As Integer
        Public MustOverride ReadOnly Property ControlSum As Decimal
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

        Public Overrides ReadOnly Property NumberOfTransactions As Integer
            Get
                Return PaymentInformations.Sum(Function(p) p.TransactionInformations.Count)
            End Get
        End Property

        Public Overrides ReadOnly Property ControlSum As Decimal
            Get
                Return PaymentInformations.Sum(Function(p) p.TransactionInformations.Sum(Function(t) t.Amount))
            End Get
        End Property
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

        Public Overrides ReadOnly Property NumberOfTransactions As Integer
            Get
                Return PaymentInformations.Sum(Function(p) p.TransactionInformations.Count)
            End Get
        End Property

        Public Overrides ReadOnly Property ControlSum As Decimal
            Get
                Return PaymentInformations.Sum(Function(p) p.TransactionInformations.Sum(Function(t) t.Amount))
            End Get
        End Property
    End Class

    Public Class SepaMessageInfo
        Public ReadOnly Property WellKnown As SepaWellKnownMessageInfos
        ' e.g. "pain.001.001.03"
        Public ReadOnly Property PainVersion As String
        Public ReadOnly Property XmlNamespace As String
        Public ReadOnly Property MessageType As SepaMessageType

        Private Sub New(ByVal wk As SepaWellKnownMessageInfos)
            WellKnown = wk
            PainVersion = wk.ToString().Substring(5).Replace("_", ".").ToLowerInvariant()
            PainVersion = "pain." & PainVersion
            XmlNamespace = "urn:iso:std:iso:20022:tech:xsd:" & PainVersion
            MessageType = If(PainVersion.StartsWith("pain.001"), SepaMessageType.PaymentInitiationCreditTransfer, SepaMessageType.PaymentInitiationDirectDebit)
        End Sub

        ' Pain URN (also with ".xsd" or the older "sepade." form) to its message info; None when unknown.
        Public Shared Function GetZkaWellKnownMessageInfo(ByVal sUrn As String) As SepaWellKnownMessageInfos
            Throw New NotImplementedException()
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
                Throw New NotImplementedException()
            End Get
        End Property

        ' Writes the Document element.
        Public Sub WriteXml(ByVal aWriter As XmlWriter)
            Throw New NotImplementedException()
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
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
