' Stand-in for the Access database engine (Jet/ACE OLE DB provider), which cannot run here: it runs
' the program's Jet SQL on an SQLite file through Mono.Data.Sqlite and returns DataTables typed as Jet
' returns them. Only the Jet constructs the program writes are translated: TOP n, #…# date literals,
' CDate()/CDbl() on German text, Counter/YesNo/Memo columns, INSERT INTO t SELECT … matched by name.
' Each column keeps its Jet type as the SQLite declared type (Counter becomes INTEGER, Memo LONGTEXT);
' text columns compare without case, as in Jet. Dates are stored as 'yyyy-MM-dd HH:mm:ss', MONEY as a
' number and YESNO as 0/1.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace AccessDb

    Public Class JetDatenbank
        Friend Shared ReadOnly Deutsch As CultureInfo = CultureInfo.GetCultureInfo("de-DE")
        Friend Const IsoFormat As String = "yyyy-MM-dd HH:mm:ss"
        Private Shared ReadOnly LiteralFormate As String() = {"yyyy MM dd", "yyyy MM dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "M/d/yyyy", "M/d/yyyy H:mm:ss"}
        Private ReadOnly pfad As String
        Private verbindung As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(CDateFunktion))
            SqliteFunction.RegisterFunction(GetType(CDblFunktion))
            SqliteFunction.RegisterFunction(GetType(CBoolFunktion))
        End Sub

        Public Sub New(datei As String)
            ' SQLite opens the file natively, where MONO_IOMAP does not map backslashes.
            pfad = If(Path.DirectorySeparatorChar = "/"c, datei.Replace("\"c, "/"c), datei)
        End Sub

        ' Opens the database; a missing file or one that is no database of this engine throws.
        Public Sub Öffnen()
            If verbindung IsNot Nothing Then Exit Sub
            If Not File.Exists(pfad) Then Throw New FileNotFoundException("Die Datenbank wurde nicht gefunden: " & pfad, pfad)
            verbindung = New SqliteConnection("Data Source=" & pfad & ";Pooling=False")
            verbindung.Open()
            Using cmd As SqliteCommand = verbindung.CreateCommand()
                cmd.CommandText = "SELECT count(*) FROM sqlite_master"
                cmd.ExecuteScalar()
            End Using
        End Sub

        Public Sub Schließen()
            If verbindung IsNot Nothing Then verbindung.Dispose()
            verbindung = Nothing
        End Sub

        ' Runs one Jet SQL statement with its ? parameters by position. A query returns its rows with
        ' the full column set; every other statement returns an empty DataTable. Errors throw.
        Public Function Ausführen(sql As String, ParamArray werte() As Object) As DataTable
            Öffnen()
            Dim t As List(Of String) = Zerlegen(sql)
            Dim s As List(Of Integer) = Enumerable.Range(0, t.Count).Where(Function(k) t(k).Trim <> "").ToList
            Dim w = Function(k As Integer) If(k >= 0 AndAlso k < s.Count, t(s(k)).ToUpperInvariant, "")
            Dim art As String = w(0)
            Dim grenze As String = ""
            For k = 0 To t.Count - 1
                If t(k).Length > 2 AndAlso t(k).StartsWith("#") AndAlso t(k).EndsWith("#") Then
                    Dim d As Date
                    If Date.TryParseExact(t(k).Trim("#"c).Trim, LiteralFormate, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then t(k) = "'" & d.ToString(IsoFormat, CultureInfo.InvariantCulture) & "'"
                End If
            Next
            Dim tp As Integer = If(w(1) = "DISTINCT", 2, 1)
            If art = "SELECT" AndAlso w(tp) = "TOP" AndAlso IsNumeric(w(tp + 1)) Then
                ' LIMIT cuts the result at exactly n rows in this stub. With ORDER BY, Jet's TOP n
                ' also returns every row tied with the n-th one, so it can return more than n.
                grenze = " LIMIT " & w(tp + 1)
                t(s(tp)) = ""
                t(s(tp + 1)) = ""
            End If
            Dim pt As Integer = 1
            Select Case art
                Case "INSERT" : pt = s.FindIndex(Function(k) t(k).ToUpperInvariant = "INTO") + 1
                Case "SELECT", "DELETE" : pt = s.FindIndex(Function(k) t(k).ToUpperInvariant = "FROM") + 1
                Case "CREATE", "ALTER" : pt = 2
            End Select
            Dim tabelle As String = w(pt).Trim("["c, "]"c, """"c)
            Dim spalten As Dictionary(Of String, String) = Spaltentypen(tabelle)
            If art = "CREATE" OrElse art = "ALTER" Then
                For k = 2 To s.Count - 1
                    If Not {"(", ",", "COLUMN", "ADD"}.Contains(w(k - 2)) Then Continue For
                    Dim ende As Integer = k + 1
                    While ende < s.Count AndAlso w(ende) <> "," AndAlso w(ende) <> ")"
                        ende += 1
                    End While
                    Select Case w(k)
                        Case "COUNTER"
                            t(s(k)) = "INTEGER"
                            For m = k + 1 To ende - 1
                                If w(m) = "KEY" Then t(s(m)) &= " AUTOINCREMENT"
                            Next
                        Case "YESNO"
                            ' Jet's Yes/No field is never Null.
                            If Not Enumerable.Range(k, ende - k).Any(Function(m) w(m) = "DEFAULT") Then t(s(k)) &= " DEFAULT 0"
                        Case "MEMO"
                            ' Jet compares text without regard to case.
                            t(s(k)) = "LONGTEXT COLLATE NOCASE"
                        Case "TEXT"
                            ' SQLite's NOCASE folds only ASCII letters, so in this stub "Ä" and
                            ' "ä" still compare as different, unlike in Jet.
                            t(s(If(w(k + 1) = "(", k + 3, k))) &= " COLLATE NOCASE"
                    End Select
                Next
            End If
            Dim ziele As New List(Of String)
            If art = "INSERT" AndAlso w(pt + 1) = "SELECT" Then
                ' Jet fills the target's fields by the names of the selected columns.
                Dim namen As New List(Of String)
                Using cmd As SqliteCommand = verbindung.CreateCommand()
                    cmd.CommandText = "SELECT * FROM (" & String.Concat(t.Skip(s(pt + 1))) & ") LIMIT 0"
                    Using r As SqliteDataReader = cmd.ExecuteReader()
                        For i = 0 To r.FieldCount - 1
                            namen.Add("""" & r.GetName(i) & """")
                        Next
                    End Using
                End Using
                t(s(pt)) &= " (" & String.Join(",", namen) & ")"
            ElseIf art = "INSERT" AndAlso w(pt + 1) = "(" Then
                Dim liste As New List(Of String)
                Dim k As Integer = pt + 2
                While k < s.Count AndAlso w(k) <> ")"
                    If w(k) <> "," Then liste.Add(t(s(k)).Trim("["c, "]"c))
                    k += 1
                End While
                Dim nr As Integer = 0
                For m = k + 1 To s.Count - 1
                    If w(m) = "," Then nr += 1
                    If w(m) = "?" Then ziele.Add(If(nr < liste.Count, liste(nr), Nothing))
                Next
            Else
                For k = 0 To s.Count - 1
                    If w(k) <> "?" Then Continue For
                    Dim vergleich As Boolean = {"=", "<>", "<", ">", "<=", ">=", "LIKE"}.Contains(w(k - 1))
                    ziele.Add(If(vergleich, t(s(k - 2)).Trim("["c, "]"c), Nothing))
                Next
            End If
            Using cmd As SqliteCommand = verbindung.CreateCommand()
                cmd.CommandText = String.Concat(t).TrimEnd & grenze
                For i = 0 To werte.Length - 1
                    Dim typ As String = Nothing
                    If i < ziele.Count AndAlso ziele(i) IsNot Nothing Then spalten.TryGetValue(ziele(i), typ)
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = Binden(werte(i), Grundtyp(typ))})
                Next
                If art = "SELECT" Then Return Lesen(cmd)
                cmd.ExecuteNonQuery()
            End Using
            If art = "INSERT" OrElse art = "UPDATE" Then Angleichen(tabelle, spalten)
            Return New DataTable
        End Function

        Private Shared Function Zerlegen(sql As String) As List(Of String)
            Dim t As New List(Of String)
            Dim i As Integer = 0
            Dim wortzeichen = Function(c As Char) Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse AscW(c) > 127
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer = i + 1
                If Char.IsWhiteSpace(c) Then
                    While j < sql.Length AndAlso Char.IsWhiteSpace(sql(j))
                        j += 1
                    End While
                ElseIf c = "'"c OrElse c = """"c OrElse c = "#"c OrElse c = "["c Then
                    Dim ende As Char = If(c = "["c, "]"c, c)
                    Dim k As Integer = sql.IndexOf(ende, j)
                    While k >= 0 AndAlso c <> "#"c AndAlso k + 1 < sql.Length AndAlso sql(k + 1) = ende
                        k = sql.IndexOf(ende, k + 2)
                    End While
                    j = If(k < 0, sql.Length, k + 1)
                ElseIf wortzeichen(c) Then
                    While j < sql.Length AndAlso wortzeichen(sql(j))
                        j += 1
                    End While
                ElseIf j < sql.Length AndAlso "<>!".Contains(c) AndAlso "=>".Contains(sql(j)) Then
                    j += 1
                End If
                t.Add(sql.Substring(i, j - i))
                i = j
            End While
            Return t
        End Function

        Private Function Spaltentypen(tabelle As String) As Dictionary(Of String, String)
            Dim spalten As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If tabelle = "" Then Return spalten
            Using cmd As SqliteCommand = verbindung.CreateCommand()
                cmd.CommandText = "PRAGMA table_info(""" & tabelle & """)"
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        spalten(CStr(r("name"))) = CStr(r("type"))
                    End While
                End Using
            End Using
            Return spalten
        End Function

        ' The Jet type a declared SQLite type stands for: DATE, MONEY, YESNO, INTEGER, TEXT or "" for
        ' an expression.
        Private Shared Function Grundtyp(typ As String) As String
            If String.IsNullOrEmpty(typ) Then Return ""
            typ = typ.ToUpperInvariant.Split("("c, " "c)(0)
            Select Case typ
                Case "DATE", "MONEY", "YESNO", "INTEGER" : Return typ
                Case Else : Return "TEXT"
            End Select
        End Function

        ' Converts a parameter value as Jet converts it for the column it is compared with or
        ' written to.
        Private Shared Function Binden(wert As Object, typ As String) As Object
            If wert Is Nothing OrElse IsDBNull(wert) Then Return DBNull.Value
            Select Case typ
                Case "DATE"
                    Dim d As Object = DatumLesen(wert)
                    If d IsNot Nothing Then Return CDate(d).ToString(IsoFormat, CultureInfo.InvariantCulture)
                Case "MONEY"
                    Dim z As Object = ZahlLesen(wert)
                    If z IsNot Nothing Then Return z
                Case "YESNO"
                    Return CBoolFunktion.Wahr(wert)
                Case "TEXT"
                    If TypeOf wert Is Date Then Return Text(CDate(wert))
                    If TypeOf wert Is Decimal OrElse TypeOf wert Is Double OrElse TypeOf wert Is Single Then Return CDbl(wert).ToString(Deutsch)
            End Select
            If TypeOf wert Is Date Then Return CDate(wert).ToString(IsoFormat, CultureInfo.InvariantCulture)
            If TypeOf wert Is Decimal OrElse TypeOf wert Is Single Then Return CDbl(wert)
            If TypeOf wert Is Boolean Then Return If(CBool(wert), 1, 0)
            Return wert
        End Function

        Private Shared Function Text(d As Date) As String
            Return d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "dd.MM.yyyy", "dd.MM.yyyy HH:mm:ss"), Deutsch)
        End Function

        ' Values written as text by SQL literals are brought into the stored form of their column.
        Private Sub Angleichen(tabelle As String, spalten As Dictionary(Of String, String))
            For Each sp In spalten
                Dim c As String = """" & sp.Key & """"
                Dim sql As String = Nothing
                Select Case Grundtyp(sp.Value)
                    Case "DATE" : sql = c & " = CDATE(" & c & ") WHERE " & c & " IS NOT NULL AND NOT (typeof(" & c & ") = 'text' AND " & c & " GLOB '[0-9][0-9][0-9][0-9]-[0-9][0-9]-[0-9][0-9] [0-9][0-9]:[0-9][0-9]:[0-9][0-9]')"
                    Case "MONEY" : sql = c & " = CDBL(" & c & ") WHERE typeof(" & c & ") = 'text'"
                    Case "YESNO" : sql = c & " = CBOOL(" & c & ") WHERE " & c & " IS NULL OR " & c & " NOT IN (0, 1)"
                End Select
                If sql Is Nothing Then Continue For
                Using cmd As SqliteCommand = verbindung.CreateCommand()
                    cmd.CommandText = "UPDATE """ & tabelle & """ SET " & sql
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        Private Shared Function Lesen(cmd As SqliteCommand) As DataTable
            Dim tabelle As New DataTable
            Dim zeilen As New List(Of Object())
            Using r As SqliteDataReader = cmd.ExecuteReader()
                Dim typen(r.FieldCount - 1) As String
                For i = 0 To r.FieldCount - 1
                    typen(i) = Grundtyp(r.GetDataTypeName(i))
                Next
                While r.Read()
                    Dim zeile(r.FieldCount - 1) As Object
                    For i = 0 To r.FieldCount - 1
                        Try
                            zeile(i) = r.GetValue(i)
                        Catch ex As Exception
                            zeile(i) = DBNull.Value
                        End Try
                    Next
                    zeilen.Add(zeile)
                End While
                For i = 0 To r.FieldCount - 1
                    Dim typ As Type = GetType(String)
                    Select Case typen(i)
                        Case "DATE" : typ = GetType(Date)
                        Case "MONEY" : typ = GetType(Decimal)
                        Case "YESNO" : typ = GetType(Boolean)
                        Case "INTEGER" : typ = GetType(Integer)
                        Case ""
                            ' An expression takes the type of its first value.
                            Dim wert As Object = zeilen.Select(Function(z) z(i)).FirstOrDefault(Function(v) Not IsDBNull(v))
                            If TypeOf wert Is Long Then typ = GetType(Integer)
                            If TypeOf wert Is Double Then typ = GetType(Double)
                    End Select
                    Dim name As String = r.GetName(i)
                    Dim nr As Integer = 1
                    While tabelle.Columns.Contains(name)
                        nr += 1
                        name = r.GetName(i) & nr
                    End While
                    tabelle.Columns.Add(name, typ)
                Next
            End Using
            For Each zeile In zeilen
                For i = 0 To zeile.Length - 1
                    zeile(i) = Umwandeln(zeile(i), tabelle.Columns(i).DataType)
                Next
                tabelle.Rows.Add(zeile)
            Next
            tabelle.AcceptChanges()
            Return tabelle
        End Function

        Private Shared Function Umwandeln(wert As Object, typ As Type) As Object
            If typ Is GetType(Boolean) Then Return CBoolFunktion.Wahr(wert) <> 0
            If IsDBNull(wert) Then Return wert
            If typ Is GetType(Date) Then Return If(DatumLesen(wert), DBNull.Value)
            If typ Is GetType(Decimal) Then
                Dim z As Object = ZahlLesen(wert)
                Return If(z Is Nothing, DBNull.Value, CObj(CDec(Math.Round(CDbl(z), 4))))
            End If
            If typ Is GetType(Integer) Then Return CInt(wert)
            If typ Is GetType(Double) Then Return CDbl(wert)
            If TypeOf wert Is Double Then Return CDbl(wert).ToString(Deutsch)
            Return Convert.ToString(wert, CultureInfo.InvariantCulture)
        End Function

        ' A date from a stored value or German text (Nothing if there is none).
        Friend Shared Function DatumLesen(wert As Object) As Object
            If wert Is Nothing OrElse IsDBNull(wert) Then Return Nothing
            If TypeOf wert Is Date Then Return wert
            If TypeOf wert Is Double OrElse TypeOf wert Is Long OrElse TypeOf wert Is Integer Then Return Date.FromOADate(CDbl(wert))
            Dim d As Date
            Dim s As String = CStr(wert).Trim
            If Date.TryParseExact(s, IsoFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
            ' This stub always reads text dates as German (de-DE), whereas Jet's CDate follows the
            ' system's regional settings.
            If Date.TryParse(s, Deutsch, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        ' A number from a stored value or German text such as "-1.234,50" (Nothing if there is none).
        Friend Shared Function ZahlLesen(wert As Object) As Object
            If wert Is Nothing OrElse IsDBNull(wert) Then Return Nothing
            If TypeOf wert Is Boolean Then Return If(CBool(wert), -1.0, 0.0)
            If Not TypeOf wert Is String Then Return Convert.ToDouble(wert)
            Dim z As Double
            ' This stub always reads text numbers with German separators, whereas Jet's CDbl
            ' follows the system's regional settings.
            If Double.TryParse(CStr(wert).Trim, NumberStyles.Number, Deutsch, z) Then Return z
            Return Nothing
        End Function
    End Class

    <SqliteFunction(Name:="CDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CDateFunktion
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Object = JetDatenbank.DatumLesen(args(0))
            If d Is Nothing Then Return DBNull.Value
            Return CDate(d).ToString(JetDatenbank.IsoFormat, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="CDBL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CDblFunktion
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Return If(JetDatenbank.ZahlLesen(args(0)), DBNull.Value)
        End Function
    End Class

    <SqliteFunction(Name:="CBOOL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class CBoolFunktion
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Return Wahr(args(0))
        End Function

        ' 1 for a true value (any number but 0, "True", "Wahr", "Ja"), else 0; Null counts as False.
        Friend Shared Function Wahr(wert As Object) As Integer
            If wert Is Nothing OrElse IsDBNull(wert) Then Return 0
            If TypeOf wert Is String Then
                Dim s As String = CStr(wert).Trim.ToLowerInvariant
                If {"true", "wahr", "ja", "yes"}.Contains(s) Then Return 1
                Dim z As Object = JetDatenbank.ZahlLesen(s)
                Return If(z IsNot Nothing AndAlso CDbl(z) <> 0, 1, 0)
            End If
            Return If(Convert.ToDouble(wert) <> 0, 1, 0)
        End Function
    End Class

End Namespace
