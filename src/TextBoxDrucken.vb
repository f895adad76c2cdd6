' Prints a TextBox's text one character at a time from a PrintPage handler, placing each character
' after the previous one and wrapping to the left margin at the right edge. The first call splits
' the text into Coll and sets IsPrinting. Later calls resume at PosInStr, so the same instance
' must handle every PrintPage event until HasMorePages is False.
Imports System.Drawing.Printing

Public Class TextBoxDrucken
    Private PosInStr As Integer
    Private IsPrinting As Boolean
    Private Coll As List(Of String) = New List(Of String)

    Public Sub Print(Document As PrintDocument, TextBox As TextBox, ForeColor As Brush, Font As String, FontSize As Integer, FontStyle As FontStyle, e As PrintPageEventArgs)
        ' CR LF first becomes CR, then every CR becomes CR LF, so lone CRs also end up as CR LF.
        TextBox.Text = TextBox.Text.Replace(vbCrLf, vbCr).Replace(vbCr, vbCrLf)

        ' get area in which text may be printed
        Dim leftMargin As Decimal = Document.DefaultPageSettings.Margins.Left
        Dim rightMargin As Decimal = Document.DefaultPageSettings.Margins.Right
        Dim topMargin As Decimal = Document.DefaultPageSettings.Margins.Top
        Dim bottomMargin As Decimal = Document.DefaultPageSettings.Margins.Bottom

        ' leftPos is the x coordinate of the right margin; for example, a width of 850 and a
        ' margin of 100 give 750.
        Dim leftPos As Integer = Document.DefaultPageSettings.Bounds.Width - rightMargin
        Dim bottomPos As Integer = Document.DefaultPageSettings.Bounds.Height - bottomMargin


        Dim drawArea As New Rectangle(leftMargin, topMargin, 0, 0)

        Dim drawFont As New Font(Font, FontSize, FontStyle)
        Dim drawBrush As Brush = ForeColor

        Dim strPart As String


        If Not IsPrinting Then
            strPart = TextBox.Text

            ' The extra pass at q = Len adds one more entry after the last character.
            For q As Integer = 0 To Len(strPart)
                If q < Len(strPart) Then
                    Coll.Add(strPart.Substring(q, 1))
                ElseIf q = Len(strPart) Then
                    Coll.Add(strPart.Substring(q))
                End If
            Next

            IsPrinting = True
        End If

        If IsPrinting Then
            Dim size As SizeF
            For i As Integer = PosInStr To Coll.Count - 1

                ' Draw as much of the text as possible inside the drawArea
                strPart = Coll(i).ToString
                ' The measured width sets how far X advances for the next character.
                size = e.Graphics.MeasureString(strPart, drawFont, 8, StringFormat.GenericTypographic)
                drawArea.Width = size.Width

                e.Graphics.DrawString(strPart, drawFont, drawBrush, drawArea.X, drawArea.Y)

                ' Update area in which text may be printed on next position
                If drawArea.X + size.Width < leftPos Then
                    drawArea.X = drawArea.X + size.Width

                ElseIf drawArea.X + size.Width >= leftPos Then
                    ' Update area in which text may be printed on next line

                    drawArea.X = leftMargin
                    drawArea.Y = drawArea.Y + size.Height

                End If


                ' When the next line would pass bottomPos, the next page resumes at the following
                ' character.
                If drawArea.Y + size.Height > bottomPos Then
                    ' text out of area

                    ' Remember end position and let drawing
                    ' restart here when PrintPage is fired again
                    PosInStr = i + 1
                    e.HasMorePages = True

                    Exit For
                ElseIf drawArea.Y + size.Height < bottomPos Then
                    e.HasMorePages = False
                    ' State is reset only after the last entry is drawn, so the instance can print
                    ' again.
                    If i = Coll.Count - 1 Then
                        IsPrinting = False
                        Coll.Clear()
                        PosInStr = 0
                    End If
                End If

            Next
        End If
        drawFont.Dispose()
    End Sub
End Class
