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
        ' Mono zeigt dasselbe Dialogformular erneut: ein geschlossenes gilt wieder als neu.
        gesehen.RemoveWhere(Function(f) Not f.Visible)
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
    Public Const Blz As String = "37040044"
    Public Const Konto As String = "0532013000"
    Public Const Iban As String = "DE89370400440532013000"

    Public Function NeuesForm1(Optional mitKontakt As Boolean = True) As Form1
        If mitKontakt Then Bankkontakt("Testbank", Blz, Konto, Iban)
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

    ' Eine Kontaktdatei des FinTS-Ordners (Format des Stand-ins, siehe README).
    Public Sub Bankkontakt(name As String, bankleitzahl As String, kontonummer As String, kontoIban As String)
        Directory.CreateDirectory(FinTsOrdner)
        File.WriteAllText(Path.Combine(FinTsOrdner, name & ".xml"), "<FinContact ContactName=""" & name & """ BankCode=""" & bankleitzahl &
            """ UserID=""test"" Synchronised=""true""><Account AcctNo=""" & kontonummer & """ AcctName=""Girokonto"" HolderName=""Max Mustermann"" IBAN=""" &
            kontoIban & """ BIC=""COBADEFFXXX"" CustID="""" /></FinContact>")
    End Sub

    Public Function Bankordner(Optional bankleitzahl As String = Blz) As String
        Dim p = Path.Combine(FinTsOrdner, "Bank", bankleitzahl)
        Directory.CreateDirectory(p)
        Return p
    End Function

    ' Ein Auftrag vom Testkonto in Bank oder Bank_erledigt: Überweisung (4) oder Lastschrift (5); gibt die ID zurück.
    Public Function Auftrag(debit As Integer, ausführung As Date, Optional name As String = "Erika Musterfrau", Optional empfängerIban As String = "DE02120300000000202051",
                            Optional betrag As Decimal = 20.5D, Optional mandat As String = "M-1", Optional zweck2 As String = "E2E-1", Optional tabelle As String = "Bank",
                            Optional termin As Boolean = False, Optional art As Integer = 0, Optional lastschriftart As String = "Einmal- Lastschrift") As Integer
        Sql("INSERT INTO " & tabelle & " (empName,empaccnr,empblz,betrag,ueberwzweck1,ueberwzweck2,name,konummer,datum,execute_date,Terminausführung,debit_remitt,Art,GläubigerID,Mandat,Mandat_Datum,Lastschriftart) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
            name, empfängerIban, "BYLADEM1001", betrag, "Beitrag", zweck2, "Max Mustermann", Konto, Date.Today, ausführung, termin,
            debit, art, "DE98ZZZ09999999999", mandat, New Date(2020, 1, 15), lastschriftart)
        Return CInt(Sql("Select max(ID) from " & tabelle).Rows(0)(0))
    End Function

    ' Die Dateien, die die Bank im Ordner Ausgang abgelegt hat, und ob eine davon den Text enthält.
    Public Function Ausgang() As String()
        Dim ordner = Path.Combine(Bankordner(), "Ausgang")
        Return If(Directory.Exists(ordner), Directory.GetFiles(ordner), New String() {})
    End Function

    Public Function Eingereicht(text As String) As Boolean
        Return Ausgang().Any(Function(d) File.ReadAllText(d).Contains(text))
    End Function

    Public Function Tabelle(f As Form1, grid As String) As DataTable
        Return CType(CType(Feld(f, grid), DevExpress.XtraGrid.GridControl).DataSource, DataTable)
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
        ' WithEvents-Felder sind Eigenschaften über einem Feld "_name".
        Dim art = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim eigenschaft = ziel.GetType.GetProperty(name, art)
        If eigenschaft IsNot Nothing Then Return eigenschaft.GetValue(ziel)
        Return ziel.GetType.GetField(name, art).GetValue(ziel)
    End Function

    ' SQL über das Modul access des Programms; die Werte werden der Reihe nach an die ? gebunden.
    ' Das Programm bringt seine eigene Klasse System.Data.OleDb.OleDbParameter mit (src/access.vb),
    ' die in den Tests neben der des Frameworks steht: darum hier ohne den Typnamen.
    Public Function Sql(befehl As String, ParamArray werte() As Object) As DataTable
        Dim parameter = Array.CreateInstance(ParameterTyp, werte.Length)
        For i = 0 To werte.Length - 1
            parameter.SetValue(Activator.CreateInstance(ParameterTyp, "p" & i, werte(i)), i)
        Next
        Return CType(GetType(access).GetMethod("ACCESSAusführen").Invoke(Nothing, {befehl, parameter}), DataTable)
    End Function

    Public ReadOnly Property ParameterTyp As Type
        Get
            Return GetType(access).Assembly.GetType("System.Data.OleDb.OleDbParameter")
        End Get
    End Property
End Module
