Imports System.IO
Imports System.Text
Imports Subsembly.Swift

''' <summary>
''' Shows the electronic statement file mt940_datei as text, laid out like the statement text of
''' the main window (Form1._FormatStatementLine / _FormatBalance).
''' </summary>
Public Class MT940_darstellen
    Public mt940_datei As String = String.Empty
    Private Const linie As String = "___________________________________________________________________"

    Private Sub MT940_darstellen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Kontoauszug (MT940) " & Path.GetFileName(mt940_datei)
        Dim sb As New StringBuilder
        Try
            Dim auszüge() As Swift9xxBase = Swift9xxBase.ReadAllMessages(New SwiftStatementReader(File.ReadAllText(mt940_datei, Encoding.Default)), 940)
            For Each msg As Swift9xxBase In auszüge
                sb.Append("Konto: " & msg.AccountIdentification & ControlChars.NewLine & ControlChars.NewLine)
                sb.Append("Datum  Wert  Informationen                    Betrag EUR" & ControlChars.NewLine & linie & ControlChars.NewLine)
                If msg.OpeningBalance IsNot Nothing Then sb.Append(saldo(msg.OpeningBalance, "Anfangssaldo") & linie & ControlChars.NewLine)
                For Each lne As SwiftStatementLine In msg.StatementLines
                    sb.Append(buchung(lne) & linie & ControlChars.NewLine)
                Next
                If msg.ClosingBalance IsNot Nothing Then sb.Append(saldo(msg.ClosingBalance, "Endsaldo"))
                sb.Append(ControlChars.NewLine & ControlChars.NewLine)
            Next
        Catch ex As SwiftException
            sb.Append(String.Format("Swift Error {0} at Line {1} Field was:" & ControlChars.Lf & ControlChars.Lf & "{2}", ex.Code, ex.Line, If(ex.Field Is Nothing, "n/a", ex.Field.ToString())))
        Catch ex As Exception
            sb.Append("Der Kontoauszug konnte nicht gelesen werden: " & ex.Message)
        End Try
        tb_auszug.Text = sb.ToString
        tb_auszug.SelectionStart = 0
    End Sub

    Private Function buchung(ByVal lne As SwiftStatementLine) As String
        Dim sbBuilder As New StringBuilder
        Dim sEntryText As String = If(String.IsNullOrEmpty(lne.EntryText), "Sonstige Buchung", lne.EntryText)
        Dim sAmt As String = SwiftAmt.Format(lne.Amount.Value, ","c, 2)
        Dim ch As Char = If(lne.DebitCreditMark = "C" OrElse lne.DebitCreditMark = "RD", "+"c, "-"c)
        sbBuilder.Append(String.Format("{0:D2}.{1:D2}.{2:D2} {3:D2}.{4:D2}.{5:D2}. ", lne.EntryDate.Day, lne.EntryDate.Month, lne.EntryDate.Year, lne.ValueDate.Day, lne.ValueDate.Month, lne.ValueDate.Year))
        sbBuilder.Append(sEntryText)
        sbBuilder.Append(" "c, Math.Max(1, 43 - sEntryText.Length - sAmt.Length))
        sbBuilder.Append(sAmt & ch & ControlChars.NewLine)
        For Each sLine As String In lne.PaymtPurpose
            sbBuilder.Append(" "c, 14)
            sbBuilder.Append(sLine & ControlChars.NewLine)
        Next
        sbBuilder.Append(" "c, 23)
        sbBuilder.Append(lne.PayeePayerName1 & ControlChars.NewLine & ControlChars.NewLine)
        Return sbBuilder.ToString
    End Function

    Private Function saldo(ByVal aBal As SwiftBalance, ByVal sText As String) As String
        Dim sAmt As String = SwiftAmt.Format(aBal.Amount, ","c, 2)
        Return String.Format("{0:D2}.{1:D2}.", aBal.Date.Day, aBal.Date.Month) & "        " & sText & New String(" "c, Math.Max(1, 43 - sText.Length - sAmt.Length)) & sAmt & If(aBal.IsDebit, "-"c, "+"c) & ControlChars.NewLine
    End Function
End Class
