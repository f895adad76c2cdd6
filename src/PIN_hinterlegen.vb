' Lists the bank accounts of every synchronised FinTS contact in a grid and lets the user pick one
' by double-clicking. The picked account's holder name, IBAN, BIC and account number are left in
' public fields and the form closes, so the caller reads those fields after the form is gone.
' Contacts are read from a Subsembly FinTS folder under the user's application data directory.
Imports System.IO
Imports DevExpress
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors.Repository

Public Class PIN_hinterlegen
    Dim appData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim FinTsPfad As String = Path.Combine(appData, "Subsembly", "FinTS")
    Public fcf As New Subsembly.FinTS.FinContactFolder(FinTsPfad, ".xml")
    Public mit_neu_konten As Boolean = False
    Public acc_Name As String
    Public iban As String
    Public bic As String
    ''' <summary>
    ''' Starts empty and is set only when a double-clicked row matches an account, so an empty value
    ''' after closing means nothing was picked.
    ''' </summary>
    Public konummer As String = String.Empty
    Private Sub PIN_hinterlegen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        start()
    End Sub
    Private Sub start()
        Dim dt As New DataTable
        dt.Columns.Add("Kontonummer")
        dt.Columns.Add("Kontotyp")
        dt.Columns.Add("Kontoinhaber")
        dt.Columns.Add("Bankzugang")
        dt.Columns.Add("Bankleitzahl")

        For Each fc As Subsembly.FinTS.FinContact In fcf
            If fc.IsSynchronised Then
                For Each fai As Subsembly.FinTS.FinAcctInfo In fc.UPD
                    ' Accounts without a number are skipped here and in the double-click lookup.
                    If fai.AcctNo = String.Empty Then
                    Else
                        dt.Rows.Add(fai.AcctNo, fai.AcctName, fai.AcctHolderName, fc.ContactName, fc.BankCode)
                    End If
                Next
            End If
        Next
        Dim i As Integer = 0
        Dim maxLaenge As Integer = 0
        ' First pass finds the longest account number, second pass left-pads the shorter ones with
        ' zeros.
        For i = 0 To dt.Rows.Count - 1
            If maxLaenge < dt.Rows(i).Item("Kontonummer").ToString.Length Then
                maxLaenge = dt.Rows(i).Item("Kontonummer").ToString.Length
            End If
        Next
        ' With numbers "123" and "12345", maxLaenge is 5 and "123" becomes "00123", so the column
        ' lines up.
        For i = 0 To dt.Rows.Count - 1
            If maxLaenge > dt.Rows(i).Item("Kontonummer").ToString.Length Then
                While Not dt.Rows(i).Item("Kontonummer").ToString.Length = maxLaenge
                    dt.Rows(i).Item("Kontonummer") = "0" & dt.Rows(i).Item("Kontonummer")
                End While
            End If
        Next
        GridControl1.DataSource = dt
    End Sub
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Dim selRows() As Integer = GridView1.GetSelectedRows
        ' Returns without changing any field when no row is selected.
        If selRows.Length = 0 OrElse selRows(0) < 0 Then Return
        Dim Kontonummer As String = GridView1.GetRowCellValue(selRows(0), "Kontonummer")
        For Each fc As Subsembly.FinTS.FinContact In fcf

            If fc.IsSynchronised Then
                For Each fai As Subsembly.FinTS.FinAcctInfo In fc.UPD
                    If fai.AcctNo = String.Empty Then
                    Else
                        ' Compares the grid value with each account number through
                        ' FinUtil.CompareAcctNo rather than with plain string equality.
                        If Subsembly.FinTS.FinUtil.CompareAcctNo(fai.AcctNo, Kontonummer) = 0 Then
                            acc_Name = fai.AcctHolderName
                            iban = fai.IBAN
                            bic = fai.BIC
                            konummer = fai.AcctNo
                            ' Exit For leaves only the inner loop, so a matching account in a
                            ' later contact overwrites these fields.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        ' Closes even when no account matched, leaving the fields as they were.
        Me.Close()
    End Sub
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs)
        Dim admin As New SYRINEX_Admin
        admin.Run()
        start()
    End Sub
End Class
