Imports System.Drawing.Printing

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm
    ''' <summary>
    ''' Unlike the other controls this one is Private, so only code inside Form1 can reach it;
    ''' Handles clauses in Form1 still bind to its events.
    ''' </summary>
    Private WithEvents statementTextBox As TextBox
End Class
