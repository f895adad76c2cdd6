' Stand-in for the Subsembly Swift library (Subsembly.Swift): MT940/MT942 statements and MT535 holdings,
' parsed from their text, with amounts, dates and balances.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Subsembly.Swift

    Public Structure SwiftDate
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

        Public Overrides Function ToString() As String
            Return If(m_Set, m_Date.ToString("dd.MM.yyyy"), "")
        End Function

        Public Shared Operator <=(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date <= b.m_Date
        End Operator
        Public Shared Operator >=(a As SwiftDate, b As SwiftDate) As Boolean
            Return a.m_Date >= b.m_Date
        End Operator
    End Structure

    Public Class SwiftAmt
        Public Property Value As Decimal

        ' Amounts are Euro here; the currency is not used.
        Public Sub New(ByVal aValue As Decimal, ByVal sCurrency As String)
            Value = aValue
        End Sub

        ' Fixed number of decimals, the given separator, no grouping, leading "-" when negative.
        Public Shared Function Format(ByVal aValue As Decimal, ByVal chDecimalSep As Char, ByVal nDigits As Integer) As String
            Return Math.Round(aValue, nDigits, MidpointRounding.AwayFromZero).ToString("F" & nDigits, CultureInfo.InvariantCulture).Replace("."c, chDecimalSep)
        End Function

        ' Swift amount text ("1234,5") to Decimal.
        Public Shared Function Parse(ByVal s As String) As Decimal
            Return Decimal.Parse(s.Trim().Replace(","c, "."c), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture)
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
        Public Property ZkaTranCode As String
        Public Property EntryText As String
        Public Property PaymtPurpose As String() = New String() {}
        Public Property PayeePayerBankCode As String
        Public Property PayeePayerAcctNo As String
        Public Property PayeePayerName1 As String
        Public Property PayeePayerName2 As String

        ' Signed amount: + for C and RD, - for D and RC.
        Public ReadOnly Property DecValue As Decimal
            Get
                Return If(DebitCreditMark = "D" OrElse DebitCreditMark = "RC", -Amount.Value, Amount.Value)
            End Get
        End Property
    End Class

    ' One MT940 (or MT942) message.
    Public Class Swift9xxBase
        Public Property AccountIdentification As String
        Public Property OpeningBalance As SwiftBalance
        Public Property ClosingBalance As SwiftBalance
        Public ReadOnly Property StatementLines As New List(Of SwiftStatementLine)
        ' The message as read (":20:" up to the closing "-").
        Public Property Text As String

        ' All messages of the text (each ends with a line "-"); unknown tags are skipped (MT942).
        Public Shared Function ReadAllMessages(ByVal aReader As SwiftStatementReader, ByVal nMsgType As Integer) As Swift9xxBase()
            Dim aResult As New List(Of Swift9xxBase)
            For Each aFields As List(Of SwiftField) In SwiftField.SplitMessages(aReader.Text)
                Dim msg As New Swift9xxBase
                Dim sb As New StringBuilder
                Dim aLast As SwiftStatementLine = Nothing
                For Each f As SwiftField In aFields
                    sb.Append(":" & f.Tag & ":" & f.Value.Replace(vbLf, vbCrLf) & vbCrLf)
                    Select Case f.Tag
                        Case "25" : msg.AccountIdentification = f.Value
                        Case "60F", "60M" : msg.OpeningBalance = f.ToBalance()
                        Case "62F", "62M" : msg.ClosingBalance = f.ToBalance()
                        Case "61"
                            aLast = f.ToStatementLine()
                            msg.StatementLines.Add(aLast)
                        Case "86"
                            If aLast IsNot Nothing Then f.FillDetails(aLast)
                            aLast = Nothing
                    End Select
                Next
                If Not aFields.Any(Function(x) x.Tag = "20") Then Throw New SwiftException(2, aFields(0).Line, aFields(0).Value, "Feld :20: fehlt")
                msg.Text = sb.ToString() & "-"
                aResult.Add(msg)
            Next
            Return aResult.ToArray()
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ' One field ":TAG:value" of a Swift message (continuation lines joined with LF), with its line number.
    Friend Class SwiftField
        Public Tag As String
        Public Value As String
        Public Line As Integer

        ' Splits the text into messages (lists of fields); a line "-" ends a message.
        Public Shared Function SplitMessages(ByVal sText As String) As List(Of List(Of SwiftField))
            Dim aMsgs As New List(Of List(Of SwiftField))
            Dim aCur As New List(Of SwiftField)
            Dim aLines As String() = sText.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace("@@", vbLf).Split(ChrW(10))
            For i As Integer = 0 To aLines.Length - 1
                Dim sLine As String = aLines(i).TrimEnd()
                Dim m As Match = Regex.Match(sLine, "^:(\d\d[A-Z]?):(.*)$")
                If m.Success Then
                    aCur.Add(New SwiftField With {.Tag = m.Groups(1).Value, .Value = m.Groups(2).Value, .Line = i + 1})
                ElseIf sLine = "-" OrElse sLine = "-}" Then
                    If aCur.Count > 0 Then aMsgs.Add(aCur)
                    aCur = New List(Of SwiftField)
                ElseIf aCur.Count > 0 Then
                    aCur(aCur.Count - 1).Value &= vbLf & sLine
                ElseIf sLine.Trim() <> "" Then
                    Throw New SwiftException(1, i + 1, sLine, "Text außerhalb eines Feldes")
                End If
            Next
            If aCur.Count > 0 Then aMsgs.Add(aCur)
            Return aMsgs
        End Function

        Private Function Fail(ByVal sWhat As String) As SwiftException
            Return New SwiftException(3, Line, ":" & Tag & ":" & Value, "Ungültiges Feld :" & Tag & ": (" & sWhat & ")")
        End Function

        Public Function ToAmount(ByVal s As String) As Decimal
            If Not Regex.IsMatch(s, "^\d+(,\d*)?$") Then Throw Fail("Betrag")
            Return SwiftAmt.Parse(s)
        End Function

        Private Function ToDate(ByVal y As Integer, ByVal m As Integer, ByVal d As Integer) As SwiftDate
            If m < 1 OrElse m > 12 OrElse d < 1 OrElse d > Date.DaysInMonth(y, m) Then Throw Fail("Datum")
            Return New SwiftDate(New Date(y, m, d))
        End Function

        Private Shared Function Year2(ByVal s As String) As Integer
            Dim y As Integer = CInt(s)
            Return If(y < 80, 2000 + y, 1900 + y)
        End Function

        ' C/D, YYMMDD, currency, amount (:60F: :62F: :64:)
        Public Function ToBalance() As SwiftBalance
            Dim m As Match = Regex.Match(Value, "^([CD])(\d\d)(\d\d)(\d\d)([A-Z]{3})(.+)$")
            If Not m.Success Then Throw Fail("Saldo")
            Return New SwiftBalance With {.DebitCreditMark = m.Groups(1).Value, .Date = ToDate(Year2(m.Groups(2).Value), CInt(m.Groups(3).Value), CInt(m.Groups(4).Value)), .Currency = m.Groups(5).Value, .Amount = ToAmount(m.Groups(6).Value)}
        End Function

        ' :61: value date YYMMDD, [entry date MMDD], mark, [funds code], amount, type code (references are not read)
        Public Function ToStatementLine() As SwiftStatementLine
            Dim m As Match = Regex.Match(Value, "^(\d\d)(\d\d)(\d\d)(\d{4})?(RC|RD|C|D)([A-Z])?(\d[\d,]*)([A-Z][A-Z0-9]{3})")
            If Not m.Success Then Throw Fail("Umsatzzeile")
            Dim aLine As New SwiftStatementLine
            aLine.ValueDate = ToDate(Year2(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
            aLine.EntryDate = aLine.ValueDate
            If m.Groups(4).Success Then
                Dim nMonth As Integer = CInt(m.Groups(4).Value.Substring(0, 2))
                Dim nYear As Integer = aLine.ValueDate.Year
                If nMonth - aLine.ValueDate.Month > 6 Then nYear -= 1
                If aLine.ValueDate.Month - nMonth > 6 Then nYear += 1
                aLine.EntryDate = ToDate(nYear, nMonth, CInt(m.Groups(4).Value.Substring(2)))
            End If
            aLine.DebitCreditMark = m.Groups(5).Value
            aLine.Amount = New SwiftAmt(ToAmount(m.Groups(7).Value), Nothing)
            Return aLine
        End Function

        ' :86: GVC with ?NN subfields (DK), or free text as purpose lines.
        Public Sub FillDetails(ByVal aLine As SwiftStatementLine)
            Dim s As String = Value.Replace(vbLf, "")
            If Not Regex.IsMatch(s, "^\d{3}[^A-Za-z0-9 ]") Then
                aLine.PaymtPurpose = Value.Split(ChrW(10)).Where(Function(x) x.Trim() <> "").ToArray()
                Return
            End If
            aLine.ZkaTranCode = s.Substring(0, 3)
            Dim aPurpose As New List(Of String)
            For Each sSub As String In s.Substring(4).Split(s(3))
                If sSub.Length < 2 Then Continue For
                Dim sVal As String = sSub.Substring(2)
                Select Case sSub.Substring(0, 2)
                    Case "00" : aLine.EntryText = sVal
                    Case "20" To "29", "60" To "63" : If sVal <> "" Then aPurpose.Add(sVal)
                    Case "30" : aLine.PayeePayerBankCode = sVal
                    Case "31" : aLine.PayeePayerAcctNo = sVal
                    Case "32" : aLine.PayeePayerName1 = sVal
                    Case "33" : aLine.PayeePayerName2 = sVal
                End Select
            Next
            aLine.PaymtPurpose = aPurpose.ToArray()
        End Sub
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
            Dim soh As New SwiftStatementOfHoldings
            Dim fi As SwiftStatementOfHoldingsFinancialInstrument = Nothing
            Dim bUnit As Boolean
            For Each aFields As List(Of SwiftField) In SwiftField.SplitMessages(sText)
                For Each f As SwiftField In aFields
                    Dim v As String = f.Value
                    Dim sQual As String = If(v.StartsWith(":") AndAlso v.Contains("//"), v.Substring(1, v.IndexOf("//") - 1), "")
                    Dim sData As String = If(sQual = "", v, v.Substring(v.IndexOf("//") + 2))
                    Select Case f.Tag
                        Case "28E"
                            Dim a As String() = v.Split("/"c)
                            soh.PageNumber = CInt(a(0))
                            soh.ContinuationIndicator = If(a(1) = "MORE", SwiftStatementOfHoldingsContinuationIndicator.More, If(a(1) = "LAST", SwiftStatementOfHoldingsContinuationIndicator.Last, SwiftStatementOfHoldingsContinuationIndicator.Only))
                        Case "97A"
                            If sQual = "SAFE" Then
                                Dim i As Integer = sData.IndexOf("/"c)
                                soh.SecuritiesBankCode = If(i < 0, Nothing, sData.Substring(0, i))
                                soh.SecuritiesAccountNumber = sData.Substring(i + 1)
                            End If
                        Case "16R"
                            If v = "FIN" Then fi = New SwiftStatementOfHoldingsFinancialInstrument : bUnit = True
                        Case "16S"
                            If v = "FIN" AndAlso fi IsNot Nothing Then
                                If Not bUnit AndAlso fi.QuantityCurrency Is Nothing Then fi.QuantityCurrency = fi.HoldingCurrency
                                soh.m_Instruments.Add(fi)
                                fi = Nothing
                            End If
                        Case "35B"
                            If fi IsNot Nothing Then
                                For Each sLine As String In v.Split(ChrW(10))
                                    If sLine.StartsWith("ISIN ") Then
                                        fi.ISIN = sLine.Substring(5).Trim()
                                    ElseIf sLine.StartsWith("/DE/") Then
                                        fi.WKN = sLine.Substring(4).Trim()
                                    Else
                                        fi.SecurityName.Lines.Add(sLine)
                                    End If
                                Next
                            End If
                        Case "93B"
                            If fi IsNot Nothing AndAlso sQual = "AGGR" Then
                                ' UNIT/100, (pieces) or FAMT/[EUR]1000, (nominal)
                                bUnit = sData.StartsWith("UNIT")
                                Dim sQty As String = sData.Substring(5)
                                If sQty.Length > 0 AndAlso Char.IsLetter(sQty(0)) Then fi.QuantityCurrency = sQty.Substring(0, 3) : sQty = sQty.Substring(3)
                                fi.Quantity = f.ToAmount(sQty)
                            End If
                        Case "90A", "90B"
                            If fi IsNot Nothing Then
                                ' PRCT/101,5 or ACTU/EUR12,34
                                fi.PriceType = If(sData.StartsWith("PRCT") OrElse sData.StartsWith("YIEL"), SwiftPriceType.Percentage, SwiftPriceType.Amount)
                                Dim sPrice As String = sData.Substring(5)
                                If sPrice.Length > 3 AndAlso Char.IsLetter(sPrice(0)) Then fi.PriceCurrency = sPrice.Substring(0, 3) : sPrice = sPrice.Substring(3)
                                fi.Price = f.ToAmount(sPrice)
                            End If
                        Case "19A"
                            ' [N]EUR1234,56; N = negative
                            Dim bNeg As Boolean = sData.StartsWith("N")
                            If bNeg Then sData = sData.Substring(1)
                            Dim dValue As Decimal = f.ToAmount(sData.Substring(3))
                            If bNeg Then dValue = -dValue
                            If fi IsNot Nothing AndAlso sQual = "HOLD" Then
                                fi.HoldingValue = dValue
                                fi.HoldingCurrency = sData.Substring(0, 3)
                            ElseIf fi Is Nothing AndAlso (sQual = "HOLP" OrElse sQual = "HOLS") Then
                                soh.TotalValue = dValue
                                soh.TotalValueCurrency = sData.Substring(0, 3)
                            End If
                    End Select
                Next
            Next
            Return soh
        End Function

        Public Function GetEnumerator() As IEnumerator(Of SwiftStatementOfHoldingsFinancialInstrument) Implements IEnumerable(Of SwiftStatementOfHoldingsFinancialInstrument).GetEnumerator
            Return m_Instruments.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Instruments.GetEnumerator()
        End Function
    End Class

End Namespace
