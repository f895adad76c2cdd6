' Stand-in for the Subsembly FinTS DTAUS support (Subsembly.FinTS): FinDtaBuilder writes the A, C and E
' records of the public DTAUS layout into a FinByteBuffer, FinRemitt is one payment, FinDtaOrder submits a
' DTAUS file to the bank, which checks it (DtausCheck) and files it into Ausgang.
Imports System.Text
Imports Subsembly.Swift

Namespace Subsembly.FinTS

    Public MustInherit Class FinDtaBase
        Public Enum DtausType
            Gutschrift = 1
            Lastschrift = 2
        End Enum

        Protected Shared Function Num(ByVal v As Object, ByVal n As Integer) As String
            Dim s As String = New String(CStr(If(v, "")).Where(AddressOf Char.IsDigit).ToArray()).PadLeft(n, "0"c)
            Return s.Substring(s.Length - n)
        End Function

        Protected Shared Function Alpha(ByVal s As String, ByVal n As Integer) As String
            Return If(s, "").ToUpperInvariant().PadRight(n).Substring(0, n)
        End Function
    End Class

    Public Class FinRemitt
        Public Property OrderingCustAcct As FinAcct
        Public Property BeneficiaryAcct As FinAcct
        Public Property BeneficiaryName As String
        Public Property Amount As SwiftAmt
        Public Property TextKey As String
        Public Property PaymtPurpose As String()
        Public Property DtausReferenceNumber As Integer

        Public Sub New(ByVal aOrderingAcct As FinAcct, ByVal aBeneficiaryAcct As FinAcct, ByVal sBeneficiaryName As String, ByVal aAmount As SwiftAmt, ByVal sTextKey As String)
            OrderingCustAcct = aOrderingAcct
            BeneficiaryAcct = aBeneficiaryAcct
            BeneficiaryName = sBeneficiaryName
            Amount = aAmount
            TextKey = sTextKey
        End Sub
    End Class

    Public Class FinDtaBuilder
        Inherits FinDtaBase
        Private ReadOnly m_nMaxRecords As Integer
        Private m_nCount As Integer
        Private m_nCents, m_nAcctSum, m_nBlzSum As Long
        Public ReadOnly Property Buffer As New FinByteBuffer

        ' nMaxRecords: most C records the file may take.
        Public Sub New(ByVal nMaxRecords As Integer, ByVal nYear As Integer, ByVal bEuro As Boolean)
            ' nYear and bEuro are ignored in this stub, and every A record ends in the Euro mark
            ' "1". The library's builder takes bEuro into account for the currency of the file.
            m_nMaxRecords = nMaxRecords
        End Sub

        Public Sub AppendRecordA(ByVal aAcct As FinAcct, ByVal nType As DtausType, ByVal dCreation As Date, ByVal nReference As Integer, ByVal dExecution As Date)
            Buffer.AppendString("0128A" & If(nType = DtausType.Lastschrift, "LK", "GK") & Num(aAcct.BankCode, 8) & Num(0, 8) & Alpha(aAcct.HolderName, 27) &
                dCreation.ToString("ddMMyy") & Space(4) & Num(aAcct.AcctNo, 10) & Num(nReference, 10) & Space(15) & dExecution.ToString("ddMMyyyy") & Space(24) & "1")
        End Sub

        ' A C record with its extension parts (purpose lines after the first).
        Public Sub AppendRecordC(ByVal aRemitt As FinRemitt, ByVal aMorePurpose As String())
            If m_nCount >= m_nMaxRecords Then Throw New InvalidOperationException("Zu viele C-Sätze.")
            Dim aPurpose As List(Of String) = If(aRemitt.PaymtPurpose, New String() {}).Concat(If(aMorePurpose, New String() {})).Where(Function(p) Not String.IsNullOrEmpty(p)).ToList()
            Dim aExt As List(Of String) = aPurpose.Skip(1).Select(Function(p) "02" & Alpha(p, 27)).ToList()
            Dim o As FinAcct = aRemitt.OrderingCustAcct, b As FinAcct = aRemitt.BeneficiaryAcct
            Dim nCents As Long = CLng(aRemitt.Amount.Value * 100)
            Dim s As String = Num(187 + 29 * aExt.Count, 4) & "C" & Num(o.BankCode, 8) & Num(b.BankCode, 8) & Num(b.AcctNo, 10) & Num(0, 13) &
                Num(aRemitt.TextKey, 2) & "000 " & Num(0, 11) & Num(o.BankCode, 8) & Num(o.AcctNo, 10) & Num(nCents, 11) & Space(3) &
                Alpha(aRemitt.BeneficiaryName, 27) & Space(8) & Alpha(o.HolderName, 27) & Alpha(aPurpose.FirstOrDefault(), 27) & "1  " & Num(aExt.Count, 2) &
                String.Concat(aExt.Take(2))
            s = s.PadRight(256)
            For i As Integer = 2 To aExt.Count - 1 Step 4
                s &= String.Concat(aExt.Skip(i).Take(4)).PadRight(128)
            Next
            Buffer.AppendString(s)
            m_nCount += 1
            m_nCents += nCents
            m_nAcctSum += CLng(Num(b.AcctNo, 10))
            m_nBlzSum += CLng(Num(b.BankCode, 8))
        End Sub

        ' The E record: number of C records, check sums of account numbers and bank codes, sum in cents.
        Public Sub AppendRecordE()
            Buffer.AppendString("0128E" & Space(5) & Num(m_nCount, 7) & Num(0, 13) & Num(m_nAcctSum, 17) & Num(m_nBlzSum, 17) & Num(m_nCents, 13) & Space(51))
        End Sub
    End Class

    ' Submits a DTAUS file (transfers: Gutschrift, direct debits: Lastschrift) from the ordering account.
    Public Class FinDtaOrder
        Inherits FinOrder
        Private ReadOnly m_nType As FinDtaBase.DtausType
        Public ReadOnly Property DtausBytes As Byte()

        Public Sub New(ByVal aAcct As FinAcct, ByVal nType As FinDtaBase.DtausType, ByVal aDtaus As Byte())
            MyBase.New(aAcct, "DTAUS")
            m_nType = nType
            DtausBytes = aDtaus
        End Sub

        Friend Overrides Function Answer(ByVal aBank As FinBank) As Boolean
            Dim sSummary As String = Nothing
            Dim sReason As String = DtausCheck.Check(DtausBytes, Acct, m_nType, sSummary)
            If sReason IsNot Nothing Then Return aBank.Refuse("DTAUS-Datei fehlerhaft: " & sReason)
            Dim sFile As String = aBank.OutboxFile("DTAUS_" & If(m_nType = FinDtaBase.DtausType.Lastschrift, "LK", "GK") & ".txt")
            File.WriteAllBytes(sFile, DtausBytes)
            aBank.Log(sSummary & ", abgelegt als " & sFile)
            Return True
        End Function
    End Class

    Friend Module DtausCheck
        ' Nothing when the bytes are a well-formed DTAUS file of the kind and ordering account given;
        ' otherwise the reason.
        Function Check(ByVal aBytes As Byte(), ByVal aAcct As FinAcct, ByVal nType As FinDtaBase.DtausType, ByRef sSummary As String) As String
            Dim s As String = Encoding.GetEncoding(28591).GetString(If(aBytes, New Byte() {})).TrimEnd(ChrW(13), ChrW(10), ChrW(26))
            Dim sKind As String = If(nType = FinDtaBase.DtausType.Lastschrift, "LK", "GK")
            Try
                If s.Length < 128 OrElse s.Substring(0, 5) <> "0128A" Then Return "Kein A-Satz (""0128A"") am Anfang."
                If s.Substring(5, 2) <> sKind Then Return "Der A-Satz kennzeichnet """ & s.Substring(5, 2) & """, erwartet """ & sKind & """."
                If Not Same(s, 7, 8, aAcct.BankCode) OrElse Not Same(s, 60, 10, aAcct.AcctNo) Then
                    Return "Der A-Satz nennt BLZ " & s.Substring(7, 8) & ", Konto " & s.Substring(60, 10) & ", nicht das Auftraggeberkonto " & aAcct.BankCode & "/" & aAcct.AcctNo & "."
                End If
                If s(127) <> "1"c Then Return "Der A-Satz nennt nicht Euro als Währung."
                Dim nPos As Integer = 128, nCount As Integer = 0
                Dim nCents, nAcctSum, nBlzSum As Long
                While s.Length >= nPos + 5 AndAlso s(nPos + 4) = "C"c
                    Dim sC As String = "C-Satz " & (nCount + 1) & ": "
                    If s.Length < nPos + 256 Then Return sC & "unvollständig."
                    Dim nParts As Integer = N(s, nPos + 185, 2)
                    If N(s, nPos, 4) <> 187 + 29 * nParts Then Return sC & "die Satzlänge passt nicht zu " & nParts & " Erweiterungsteilen."
                    Dim sKey As String = s.Substring(nPos + 44, 2)
                    If Not If(sKind = "LK", {"04", "05"}, {"51", "53", "54", "56", "67", "68", "69"}).Contains(sKey) Then Return sC & "Textschlüssel " & sKey & " passt nicht zu " & sKind & "."
                    If Not Same(s, nPos + 61, 8, aAcct.BankCode) OrElse Not Same(s, nPos + 69, 10, aAcct.AcctNo) Then Return sC & "nicht vom Auftraggeberkonto."
                    Dim nAmount As Long = N(s, nPos + 79, 11)
                    If nAmount <= 0 Then Return sC & "kein Betrag."
                    Dim nSize As Integer = 256 + If(nParts > 2, ((nParts + 1) \ 4) * 128, 0)
                    If s.Length < nPos + nSize Then Return sC & "Erweiterungsteile unvollständig."
                    For i As Integer = 0 To nParts - 1
                        Dim sExt As String = s.Substring(nPos + If(i < 2, 187 + 29 * i, 256 + ((i - 2) \ 4) * 128 + ((i - 2) Mod 4) * 29), 2)
                        If Not {"01", "02", "03"}.Contains(sExt) Then Return sC & "unbekannter Erweiterungsteil """ & sExt & """."
                    Next
                    nCount += 1
                    nCents += nAmount
                    nAcctSum += N(s, nPos + 21, 10)
                    nBlzSum += N(s, nPos + 13, 8)
                    nPos += nSize
                End While
                If nCount = 0 Then Return "Die Datei enthält keinen C-Satz."
                If s.Length <> nPos + 128 OrElse s.Substring(nPos, 5) <> "0128E" Then Return "Kein E-Satz (""0128E"") am Ende."
                If N(s, nPos + 10, 7) <> nCount Then Return "Der E-Satz nennt " & N(s, nPos + 10, 7) & " C-Sätze, die Datei hat " & nCount & "."
                If N(s, nPos + 30, 17) <> nAcctSum Then Return "Die Kontrollsumme der Kontonummern im E-Satz stimmt nicht."
                If N(s, nPos + 47, 17) <> nBlzSum Then Return "Die Kontrollsumme der Bankleitzahlen im E-Satz stimmt nicht."
                If N(s, nPos + 64, 13) <> nCents Then Return "Die Summe der Euro-Beträge im E-Satz stimmt nicht."
                sSummary = nCount & " Zahlungen (" & sKind & "), Summe " & SwiftAmt.Format(nCents / 100D, ","c, 2) & " EUR"
                Return Nothing
            Catch ex As FormatException
                Return ex.Message
            End Try
        End Function

        Private Function N(ByVal s As String, ByVal nPos As Integer, ByVal nLen As Integer) As Long
            Dim f As String = s.Substring(nPos, nLen)
            If Not f.All(AddressOf Char.IsDigit) Then Throw New FormatException("Stelle " & (nPos + 1) & ": """ & f & """ ist keine Zahl.")
            Return Long.Parse(f)
        End Function

        Private Function Same(ByVal s As String, ByVal nPos As Integer, ByVal nLen As Integer, ByVal sNo As String) As Boolean
            Return FinUtil.CompareAcctNo(s.Substring(nPos, nLen), sNo) = 0
        End Function
    End Module

End Namespace
