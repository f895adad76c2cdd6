' Finds the stored bank access (a FinTS contact) that belongs to an account number or IBAN, and
' hands its name to Form1.resum_contactname. start first searches a semicolon-separated cache
' file. On a hit it sets gefunden, and the Load handler closes the form at once. Otherwise it
' lists every contact with a matching account in the grid. Button1_Click takes the selected row
' and can append the pair to the cache. start has to run before the form loads for a cache hit to
' close it.
Imports System.IO
Imports Subsembly.FinTS

Public Class Bank_wählen
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim FinTsPfad As String = Path.Combine(appData, "Subsembly", "FinTS")
    Public fcf As New FinContactFolder(FinTsPfad, ".xml")
    Dim AcctNum As String = String.Empty
    Dim gefunden As Boolean = False
    Dim pfad As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SYRINEX_Banking"), "konten.sav")

    Private Sub Bank_wählen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CheckBox1.Checked = False
        If gefunden Then Me.Close()
    End Sub

    Public Sub start(ByVal AcctNum1 As String, Optional ByVal ist_iban As Boolean = False)
        ' Spaces are removed so an IBAN typed in groups matches both the cache and the contact
        ' entries.
        AcctNum = AcctNum1.Replace(" ", String.Empty)
        Form1.resum_contactname = String.Empty
        ' Reset so that a hit from an earlier call cannot close the form.
        gefunden = False

        ' Creates only the folder part of pfad (everything before the last path separator), so the
        ' append in Button1_Click has a folder to write to.
        If Not Directory.Exists(pfad) Then Directory.CreateDirectory(pfad.Remove(pfad.LastIndexOf(Path.DirectorySeparatorChar)))

        Dim text As String = String.Empty
        If File.Exists(pfad) Then
            Dim fs As New FileStream(pfad, FileMode.Open)
            Dim sr As New StreamReader(fs)
            text = sr.ReadToEnd
            sr.Close()
        End If
        If text <> String.Empty Then
            ' The cache alternates number and name, so "DE12;Giro;" splits into DE12, Giro and a
            ' trailing empty entry, and list(i + 1) is the name.
            Dim list() As String = text.Split(";"c)
            For i = 0 To list.Length - 1
                If list(i) = AcctNum Then
                    Form1.resum_contactname = list(i + 1)
                    gefunden = True
                    Exit Sub
                End If
            Next
        End If


        Dim DT As New DataTable

        DT.Columns.Add("Bankzugang")
        DT.Columns.Add("BLZ")
        For Each x As FinContact In fcf
            For Each y As FinAcctInfo In x.UPD
                ' An account entry that throws is skipped, and the search carries on with the next
                ' one.
                Try
                    If ist_iban Then
                        If y.IBAN <> Nothing And y.IBAN <> String.Empty Then
                            ' IBANs must match exactly after trimming, while account numbers go
                            ' through FinUtil.CompareAcctNo, where 0 means a match.
                            If AcctNum.Trim = y.IBAN Then
                                DT.Rows.Add(x.ContactName, x.BankCode)
                            End If
                        End If
                    Else
                        If y.Acct.AcctNo <> Nothing And y.Acct.AcctNo <> String.Empty Then
                            If FinUtil.CompareAcctNo(AcctNum, y.Acct.AcctNo) = 0 Then
                                DT.Rows.Add(x.ContactName, x.BankCode)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Next
        ' Button1_Click reads the Bankzugang column of this table.
        GridControl1.DataSource = DT
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Uses the first selected row; with no row to choose, the dialog closes without a bank access.
        If GridView1.SelectedRowsCount = 0 Then Me.Close() : Exit Sub
        Dim Bankzugang As String = GridView1.GetRowCellValue(GridView1.GetSelectedRows()(0), "Bankzugang")
        Form1.resum_contactname = Bankzugang
        If CheckBox1.Checked Then
            Dim fs As New FileStream(pfad, FileMode.Append)
            Dim sw As New StreamWriter(fs)

            ' Writes "number;name;" in the same layout that start splits.
            sw.Write(AcctNum + ";" & GridView1.GetRowCellValue(GridView1.GetSelectedRows()(0), "Bankzugang") & ";")
            sw.Close()
        End If
        Me.Close()
    End Sub
End Class
