Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Jeder Test läuft auf einem eigenen STA-Thread: mit eigenem HOME (Kontakte und Bankdaten unter
' ~/.config/Subsembly/FinTS), einer frischen Datenbank im Programmordner und einer eigenen
' Standardinstanz von Form1 (My.Forms hält sie je Thread). Modale Meldungen werden mitgeschrieben
' und beantwortet, andere modale Fenster an BeiDialog gegeben.
Public Module TestUmgebung
    Public Meldungen As New List(Of String)
    Public Antwort As DialogResult = DialogResult.OK
    Public BeiDialog As Action(Of Form)
    Public HomeOrdner As String

    Public ReadOnly Property Programmordner As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public ReadOnly Property FinTsOrdner As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Subsembly", "FinTS")
        End Get
    End Property

    Public ReadOnly Property BankingTools As String
        Get
            Return Path.Combine(Programmordner, "BankingTools")
        End Get
    End Property

    ' Führt den Test auf einem neuen STA-Thread aus und gibt seinen Fehler weiter.
    Public Sub Ausführen(test As Action, Optional sekunden As Integer = 180)
        Dim fehler As Exception = Nothing
        Dim t As New Thread(Sub()
                                Dim wächter As New System.Windows.Forms.Timer With {.Interval = 50}
                                Dim gesehen As New HashSet(Of Form)
                                AddHandler wächter.Tick, Sub() DialogeBeantworten(gesehen)
                                Try
                                    Vorbereiten()
                                    wächter.Start()
                                    test()
                                Catch ex As Exception
                                    fehler = ex
                                Finally
                                    wächter.Stop()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        Try
                                            f.Dispose()
                                        Catch
                                        End Try
                                    Next
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(sekunden * 1000) Then Throw New TimeoutException("Test hängt: " & String.Join(" / ", Meldungen))
        If fehler IsNot Nothing Then Throw New Exception(fehler.Message & " | Meldungen: " & String.Join(" / ", Meldungen), fehler)
    End Sub

    Private Sub Vorbereiten()
        Meldungen.Clear()
        Antwort = DialogResult.OK
        BeiDialog = Nothing
        HomeOrdner = Path.Combine(Path.GetTempPath(), "ElviLiaTest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(HomeOrdner)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(HomeOrdner, ".config"))
        If Directory.Exists(BankingTools) Then Directory.Delete(BankingTools, True)
        Subsembly.FinTS.FinDialog.ProductRegisterNo = ""
    End Sub

    Private Sub DialogeBeantworten(gesehen As HashSet(Of Form))
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse gesehen.Contains(f) Then Continue For
            gesehen.Add(f)
            If f.GetType.Name = "MessageBoxForm" Then
                Dim feld = f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Meldungen.Add(f.Text & "|" & CStr(feld?.GetValue(f)))
                f.DialogResult = Antwort
            ElseIf BeiDialog IsNot Nothing Then
                BeiDialog(f)
            Else
                f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    ' Form1 hinter der Lizenzprüfung: was Form1_Load vor der Prüfung anlegt (Datenbank aus der
    ' Ressource, Einstellungsordner, Schema), dann die Schritte nach ihr, wie sie der Zweig einer
    ' gültigen Version ausführt.
    Public Function NeuesForm1() As Form1
        Dim f As Form1 = ElviLia.My.MyProject.Forms.Form1
        Directory.CreateDirectory(Path.Combine(BankingTools, "db"))
        File.WriteAllBytes(Path.Combine(BankingTools, "db", "Banking.mdb"), ElviLia.My.Resources.Banking)
        f.settings_ordner = Path.Combine(f.settings_ordner, "Settings")
        Directory.CreateDirectory(f.settings_ordner)
        Aufruf(f, "db_felder_testen")
        Subsembly.FinTS.FinDialog.ProductRegisterNo = "YOUR_PRODUCT_REGISTER_NO"
        Aufruf(f, "ACCESSPrüfen")
        Aufruf(f, "Bankkonto_synchro")
        Return f
    End Function

    ' Ruft ein (auch privates) Mitglied von Form1 oder einem anderen Objekt auf.
    Public Function Aufruf(ziel As Object, name As String, ParamArray argumente() As Object) As Object
        Dim m = ziel.GetType.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).
            First(Function(x) x.Name = name AndAlso x.GetParameters.Length = argumente.Length)
        Try
            Return m.Invoke(ziel, argumente)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Feld(ziel As Object, name As String) As Object
        Return ziel.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(ziel)
    End Function

    Public Function Sql(befehl As String, ParamArray parameter() As OleDbParameter) As DataTable
        Return access.ACCESSAusführen(befehl, parameter)
    End Function
End Module
