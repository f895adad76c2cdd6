Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm
    ''' <summary>
    ''' Holds the formatted statement text and is cleared before each statement fetch.
    ''' </summary>
    Private WithEvents statementTextBox As TextBox
End Class
