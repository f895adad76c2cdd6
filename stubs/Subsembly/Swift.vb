' Stand-in for the Subsembly Swift library (Subsembly.Swift): MT940/MT942 statements and MT535 holdings,
' parsed from their text, with amounts, dates and balances.
Imports System.Globalization
Imports System.Text

Namespace Subsembly.Swift

    Public Structure SwiftDate
        Implements IComparable(Of SwiftDate)
        Private m_Date As Date
        Private m_Set As Boolean

        Public Sub New(ByVal aDate As Date)
            m_Date = aDate.Date
            m_Set = True
        End Sub

        ' False for New SwiftDate (no date given).
        Public ReadOnly Property HasValue As Boolean
            Get
                Return m_Set
            End Get
        End Property

        Public ReadOnly Property Day As Integer
            Get
                Return m_Date.Day
            End Get
        End Property

        Public ReadOnly Property Month As Integer
            Get
                Return m_Date.Month
            End Get
        End Property

        Public ReadOnly Property Year As Integer
            Get
                Return m_Date.Year
            End Get
        End Property

        Public Function ToDateTime() As Date
            Return m_Date
        End Function

        Public Function CompareTo(ByVal other As SwiftDate) As Integer Implements IComparable(Of SwiftDate).CompareTo
            Return m_Date.CompareTo(other.m_Date)
        End Function

        Public Overrides Function ToString() As String
            Return If(m_Set, m_Date.ToString("dd.MM.yyyy"), "")
        End Function

        Public Shared Operator =(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Set = b.m_Set AndAlso a.m_Date = b.m_Date
        End Operator
        Public Shared Operator <>(a As SwiftDate, b As SwiftDate) As Boolean
            Return Not a = b
        End Operator
        Public Shared Operator <(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date < b.m_Date
        End Operator
        Public Shared Operator >(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date > b.m_Date
        End Operator
        Public Shared Operator <=(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date <= b.m_Date
        End Operator
        Public Shared Operator >=(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date >= b.m_Date
        End Operator
    End Structure

    Public Class SwiftAmt
        Public Property Value As Decimal
        Public Property Currency As String

        Public Sub New(ByVal aValue As Decimal, ByVal sCurrency As String)
            Value = aValue
            Currency = sCurrency
        End Sub

        ' Fixed number of decimals, the given separator, no grouping, leading "-" when negative.
        Public Shared Function Format(ByVal aValue As Decimal, ByVal chDecimalSep As Char, ByVal nDigits As Integer) As String
            Return Math.Round(aValue, nDigits, MidpointRounding.AwayFromZero).ToString("F" & nDigits, CultureInfo.InvariantCulture).Replace("."c, chDecimalSep)
        End Function

        ' Swift amount text ("1234,5") to Decimal.
        Public Shared Function Parse(ByVal s As String) As Decimal
            Return Decimal.Parse(s.Trim().Replace(","c, "."c), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture)
        End Function

        Public Overrides Function ToString() As String
            Return Format(Value, ","c, 2) & " " & Currency
        End Function
    End Class

    Public Class SwiftBalance
        Public Property DebitCreditMark As String = "C"
        Public Property [Date] As SwiftDate
        Public Property Currency As String
        Public Property Amount As Decimal

        Public ReadOnly Property IsDebit As Boolean
            Get
                Return DebitCreditMark = "D"
            End Get
        End Property

        ' Signed amount.
        Public ReadOnly Property DecValue As Decimal
            Get
                Return If(IsDebit, -Amount, Amount)
            End Get
        End Property
    End Class

    Public Class SwiftException
        Inherits Exception
        Public ReadOnly Property Code As Integer
        Public ReadOnly Property Line As Integer
        Public ReadOnly Property Field As String

        Public Sub New(ByVal nCode As Integer, ByVal nLine As Integer, ByVal sField As String, ByVal sMessage As String)
            MyBase.New(sMessage)
            Code = nCode
            Line = nLine
            Field = sField
        End Sub
    End Class

    ' Raw MT940/MT942/MT535 text as delivered by the bank.
    Public Class SwiftStatementReader
        Public ReadOnly Property Text As String

        Public Sub New(ByVal sText As String)
            Text = If(sText, "")
        End Sub
    End Class

    Public Class SwiftStatementLine
        Public Property ValueDate As SwiftDate
        Public Property EntryDate As SwiftDate
        Public Property DebitCreditMark As String
        Public Property Amount As SwiftAmt
        Public Property TransactionTypeId As String
        Public Property CustomerReference As String
        Public Property BankReference As String
        Public Property ZkaTranCode As String
        Public Property EntryText As String
        Public Property PrimaNota As String
        Public Property PaymtPurpose As String() = New String() {}
        Public Property PayeePayerBankCode As String
        Public Property PayeePayerAcctNo As String
        Public Property PayeePayerName1 As String
        Public Property PayeePayerName2 As String
        Public Property TextKeyExt As String

        ' Signed amount: + for C and RD, - for D and RC.
        Public ReadOnly Property DecValue As Decimal
            Get
                Return If(DebitCreditMark = "D" OrElse DebitCreditMark = "RC", -Amount.Value, Amount.Value)
            End Get
        End Property
    End Class

    ' One MT940 (or MT942) message.
    Public Class Swift9xxBase
        Public Property MessageType As Integer
        Public Property TransactionReference As String
        Public Property RelatedReference As String
        Public Property AccountIdentification As String
        Public Property StatementNumber As String
        Public Property OpeningBalance As SwiftBalance
        Public Property ClosingBalance As SwiftBalance
        Public Property ClosingAvailableBalance As SwiftBalance
        Public ReadOnly Property StatementLines As New List(Of SwiftStatementLine)
        ' The message as read (":20:" up to the closing "-").
        Public Property Text As String

        Public Shared Function ReadAllMessages(ByVal aReader As SwiftStatementReader, ByVal nMsgType As Integer) As Swift9xxBase()
            Throw New NotImplementedException()
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Enum SwiftStatementOfHoldingsContinuationIndicator
        Only
        More
        Last
    End Enum

    Public Enum SwiftPriceType
        Amount
        Percentage
    End Enum

    ' Lines of a narrative field (e.g. the security name of :35B:).
    Public Class SwiftNarrative
        Public ReadOnly Property Lines As New List(Of String)

        Public Function Pack() As String
            Return String.Join(" ", Lines.Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
        End Function

        Public Overrides Function ToString() As String
            Return Pack()
        End Function
    End Class

    Public Class SwiftStatementOfHoldingsFinancialInstrument
        Public Property ISIN As String
        Public Property WKN As String
        Public ReadOnly Property SecurityName As New SwiftNarrative
        Public Property Quantity As Decimal
        Public Property QuantityCurrency As String
        Public Property Price As Decimal
        Public Property PriceType As SwiftPriceType
        Public Property PriceCurrency As String
        Public Property HoldingValue As Decimal
        Public Property HoldingCurrency As String
    End Class

    ' MT535 statement of holdings.
    Public Class SwiftStatementOfHoldings
        Implements IEnumerable(Of SwiftStatementOfHoldingsFinancialInstrument)
        Private ReadOnly m_Instruments As New List(Of SwiftStatementOfHoldingsFinancialInstrument)
        Public Property PageNumber As Integer
        Public Property ContinuationIndicator As SwiftStatementOfHoldingsContinuationIndicator
        Public Property SecuritiesBankCode As String
        Public Property SecuritiesAccountNumber As String
        Public Property TotalValue As Decimal
        Public Property TotalValueCurrency As String

        Public ReadOnly Property NumberOfFinancialInstruments As Integer
            Get
                Return m_Instruments.Count
            End Get
        End Property

        ' Parses the text of one MT535 message.
        Public Shared Function Parse(ByVal sText As String) As SwiftStatementOfHoldings
            Throw New NotImplementedException()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of SwiftStatementOfHoldingsFinancialInstrument) Implements IEnumerable(Of SwiftStatementOfHoldingsFinancialInstrument).GetEnumerator
            Return m_Instruments.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Instruments.GetEnumerator()
        End Function
    End Class

End Namespace
