Imports System.Data.OleDb

''' <summary>
''' Grid binds by FieldName, so data rows need empName, betrag, zweck etc.
''' </summary>
Public Class OffeneLastschriften

    Private Sub OffeneLastschriften_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The rows the OffenPruefen mode counts and opens this window for: every order with an
        ' execution date after yesterday, transfers included.
        Dim dt As DataTable = access.ACCESSAusführen("Select empName, empaccnr, empblz, betrag, ueberwzweck1, ueberwzweck2, execute_date, iif(debit_remitt=4,'Überweisung',iif(Art=1,'B2B','CORE')) as Art from Bank where execute_date > ? order by execute_date", New OleDbParameter("@datum", Date.Now.Date.AddDays(-1)))
        dt.Columns.Add("zweck")
        For Each zeile As DataRow In dt.Rows
            zeile("zweck") = (zeile("ueberwzweck1").ToString & vbCrLf & zeile("ueberwzweck2").ToString).Trim
        Next
        GridControl1.DataSource = dt
        GridView1.BestFitColumns()
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        ' Brings the main window forward on its direct-debit page.
        Form1.ShowInTaskbar = True
        If Form1.WindowState = FormWindowState.Minimized Then Form1.WindowState = FormWindowState.Normal
        Form1.Show()
        Form1.RibbonControl1.SelectedPage = Form1.RibbonPage_lastschrift
        Form1.Activate()
        Me.Close()
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Me.Close()
    End Sub
End Class
