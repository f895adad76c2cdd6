Imports System.Data.OleDb

' The local database BankingTools\db\Banking.mdb, run by the database engine (AccessDb). Each call
' opens its own connection, and the lock serialises the calls of the BackgroundWorker and the UI.
Public Module access
    Private ReadOnly sperre As New Object

    Friend Function Datenbankpfad() As String
        Return IO.Path.Combine(Application.StartupPath, "BankingTools", "db", "Banking.mdb")
    End Function

    ' A query returns its rows with every column, also when there are none; other statements and
    ' errors return an empty table. The parameters bind to the ? marks by position.
    Public Function ACCESSAusführen(sql As String, ParamArray parameter() As OleDbParameter) As DataTable
        SyncLock sperre
            Dim verbindung As New AccessDb.JetDatenbank(Datenbankpfad())
            Try
                Return verbindung.Ausführen(sql, parameter.Select(Function(p) p.Value).ToArray)
            Catch ex As Exception
                Console.Error.WriteLine("ACCESSAusführen: " & ex.Message & " (" & sql & ")")
                Return New DataTable
            Finally
                verbindung.Schließen()
            End Try
        End SyncLock
    End Function
End Module

' The connection ACCESSPrüfen opens to check the database; FormClosing closes it.
Public Class datenbank
    Private verbindung As AccessDb.JetDatenbank

    Public Sub New()
        verbindung = New AccessDb.JetDatenbank(access.Datenbankpfad())
        verbindung.Öffnen()
    End Sub

    Public Sub my_conn_beenden()
        If verbindung IsNot Nothing Then verbindung.Schließen()
        verbindung = Nothing
    End Sub
End Class

Partial Public Class Form1
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    ' Load runs this after the licence check. A database that does not open ends the program: Load
    ' then closes through timer_close, as after lade_frm1's other stops.
    Private Sub ACCESSPrüfen()
        Try
            db = New datenbank()
        Catch ex As Exception
            MessageBox.Show("Die Datenbank Banking.mdb konnte nicht geöffnet werden." & vbNewLine & ex.Message & vbNewLine & "Das Programm wird nun beendet.", "Datenbank", MessageBoxButtons.OK, MessageBoxIcon.Error)
            michbeenden = True
        End Try
    End Sub
End Class
