Imports System.IO

' Liest eine Sektion einer INI-Datei (Einstellungen.sav): die Zeilen "Schlüssel=Wert" der Sektion,
' ein leeres Array, wenn Datei oder Sektion fehlen.
Public Class Ini_System
    Public Function INI_ReadSection(ByVal sektion As String, ByVal pfad As String) As String()
        Dim zeilen As New List(Of String)
        If Not File.Exists(pfad) Then Return zeilen.ToArray()
        Dim drin As Boolean = False
        ' Lines are read with Encoding.Default, the system's default code page, and trimmed, so
        ' indented keys and headers also match.
        For Each zeile As String In File.ReadAllLines(pfad, System.Text.Encoding.Default)
            zeile = zeile.Trim()
            If zeile.StartsWith("[") Then
                ' Each header switches collecting on or off. Lines before the first header are
                ' skipped, and a repeated section name appends its lines again. "[ Konten ]"
                ' matches "Konten" in any case.
                drin = String.Equals(zeile.Trim("["c, "]"c).Trim(), sektion, StringComparison.OrdinalIgnoreCase)
            ElseIf drin AndAlso zeile <> String.Empty AndAlso Not zeile.StartsWith(";") Then
                zeilen.Add(zeile)
            End If
        Next
        Return zeilen.ToArray()
    End Function
End Class

Public Structure ini_Einstellungen
    Public Kontoeinstellungen As List(Of String)
    Public termin As Boolean
    Public übersicht As Boolean
End Structure

Public Structure Struc_Kategorien
    Public Name As String
    Public Farbe As Integer
End Structure

Public Class KontenAutoLaden
End Class

Public Class Dongle_Daten
End Class
