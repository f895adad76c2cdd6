Imports System.IO
Imports System.Text
Imports Subsembly.Swift

''' <summary>
''' Shows the electronic statement file mt940_datei as text, laid out by the main window's
''' Form1._FormatStatementLine / _FormatBalance.
''' </summary>
Public Class MT940_darstellen
    ''' <summary>
    ''' Must be set before the form is shown, because Load reads the file it names.
    ''' </summary>
    Public mt940_datei As String = String.Empty
    Private Const linie As String = "___________________________________________________________________"

    Private Sub MT940_darstellen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Kontoauszug (MT940) " & Path.GetFileName(mt940_datei)
        Dim sb As New StringBuilder
        Try
            ' The file is decoded as ISO-8859-1, and only messages of type 940 are asked for.
            Dim auszüge() As Swift9xxBase = Swift9xxBase.ReadAllMessages(New SwiftStatementReader(File.ReadAllText(mt940_datei, Encoding.GetEncoding("ISO-8859-1"))), 940)
            For Each msg As Swift9xxBase In auszüge
                sb.Append("Konto: " & msg.AccountIdentification & ControlChars.NewLine & ControlChars.NewLine)
                sb.Append("Datum  Wert  Informationen                    Betrag EUR" & ControlChars.NewLine & linie & ControlChars.NewLine)
                ' Opening and closing balances are optional and are skipped when a message has
                ' none.
                If msg.OpeningBalance IsNot Nothing Then sb.Append(Form1._FormatBalance(msg.OpeningBalance, "Anfangssaldo") & linie & ControlChars.NewLine)
                For Each lne As SwiftStatementLine In msg.StatementLines
                    sb.Append(Form1._FormatStatementLine(lne) & linie & ControlChars.NewLine)
                Next
                ' The closing balance gets no separator line after it, only the blank lines
                ' between accounts.
                If msg.ClosingBalance IsNot Nothing Then sb.Append(Form1._FormatBalance(msg.ClosingBalance, "Endsaldo"))
                sb.Append(ControlChars.NewLine & ControlChars.NewLine)
            Next
        Catch ex As SwiftException
            ' A parse error ends the output, but text already built for earlier messages stays
            ' above the error.
            sb.Append(String.Format("Swift Error {0} at Line {1} Field was:" & ControlChars.Lf & ControlChars.Lf & "{2}", ex.Code, ex.Line, If(ex.Field Is Nothing, "n/a", ex.Field.ToString())))
        Catch ex As Exception
            sb.Append("Der Kontoauszug konnte nicht gelesen werden: " & ex.Message)
        End Try
        tb_auszug.Text = sb.ToString
        ' Putting the caret at the start makes the view open at the top.
        tb_auszug.SelectionStart = 0
    End Sub
End Class
