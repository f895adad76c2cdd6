' Stand-in for the Subsembly FinTS bank dialog (Subsembly.FinTS.Forms.FinScriptSendOrder) and, in place of
' the bank server, a plain bank that answers every order from its data folder below the FinTS folder:
' %APPDATA%\Subsembly\FinTS\Bank\<BankCode>\ (<AcctNo>.sta, <AcctNo>.942, <AcctNo>.535, statement files,
' <AcctNo>_sto*.xml; submitted orders are filed into Ausgang\). No PIN/TAN dialog is shown.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Subsembly.Swift

Namespace Subsembly.FinTS.Forms

    Public Class FinScriptSendOrder
        ' What was asked and answered.
        Public ReadOnly Property Trace As String

        Private Sub New(ByVal sTrace As String)
            Trace = sTrace
        End Sub

        ' Sends the order to the contact's bank and returns when it answered.
        Public Shared Function Execute(ByVal aOwner As IWin32Window, ByVal aContact As FinContact, ByVal aOrder As FinOrder, ByVal sCustID As String) As FinScriptSendOrder
            ' aOwner is not used, and no window is opened: the order goes straight to FinBank and
            ' its folder. The library's form instead runs its bank dialog as a window owned by
            ' aOwner.
            Dim aBank As New FinBank(aContact)
            aBank.Send(aOrder, sCustID)
            Return New FinScriptSendOrder(aBank.Trace)
        End Function
    End Class

End Namespace

Namespace Subsembly.FinTS

    Friend Class FinBank
        Public ReadOnly Contact As FinContact
        Public ReadOnly Folder As String
        Private ReadOnly m_Trace As New StringBuilder

        ' %APPDATA%\Subsembly\FinTS\Bank\<BankCode> (under Mono ~/.config/...), read at call time.
        Public Sub New(ByVal aContact As FinContact)
            Contact = aContact
            Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Subsembly", "FinTS", "Bank", If(aContact Is Nothing, "", If(aContact.BankCode, "")))
        End Sub

        Public ReadOnly Property Trace As String
            Get
                Return m_Trace.ToString()
            End Get
        End Property

        Public Sub Log(ByVal s As String)
            m_Trace.AppendLine(s)
        End Sub

        Public Function Refuse(ByVal sReason As String) As Boolean
            Log("Auftrag abgelehnt: " & sReason)
            Return False
        End Function

        Public Sub Send(ByVal aOrder As FinOrder, ByVal sCustID As String)
            Log(Date.Now.ToString("dd.MM.yyyy HH:mm:ss") & " FinTS-Dialog mit Bank " & If(Contact Is Nothing, "-", Contact.BankCode) &
                ", Bankkontakt " & If(Contact Is Nothing, "-", Contact.ContactName) & ", Benutzer " & If(Contact Is Nothing, "-", Contact.UserID) & If(sCustID Is Nothing, "", ", Kunden-ID " & sCustID))
            If aOrder Is Nothing Then
                Log("Kein Auftrag übergeben.")
                Return
            End If
            aOrder.m_bSuccess = False
            Log("Auftrag " & aOrder.Segment & " für Konto " & If(aOrder.Acct Is Nothing, "-", aOrder.Acct.ToString()))
            If Contact Is Nothing OrElse String.IsNullOrEmpty(Contact.ContactName) OrElse String.IsNullOrEmpty(Contact.BankCode) Then
                Refuse("Kein gültiger Bankkontakt.")
                Return
            End If
            If Not Directory.Exists(Folder) Then
                Refuse("Die Bank " & Contact.BankCode & " ist nicht erreichbar (kein Ordner " & Folder & ").")
                Return
            End If
            aOrder.m_bExecuted = True
            aOrder.m_bSuccess = Check(aOrder)
            Log(If(aOrder.m_bSuccess, "Auftrag ausgeführt.", "Auftrag nicht ausgeführt."))
        End Sub

        Private Function Check(ByVal aOrder As FinOrder) As Boolean
            If String.IsNullOrEmpty(FinDialog.ProductRegisterNo) Then Return Refuse("Das Kundenprodukt ist nicht registriert (keine Produkt-Registrierungsnummer).")
            Dim sPinFile As String = Path.Combine(Folder, Contact.UserID & ".pin")
            If File.Exists(sPinFile) Then
                If FinDialog.Pin Is Nothing Then Return Refuse("PIN erforderlich.")
                If FinDialog.Pin <> File.ReadAllText(sPinFile).Trim() Then Return Refuse("PIN falsch.")
                Log("PIN geprüft.")
            End If
            If Contact.UPD Is Nothing OrElse Not Contact.IsSynchronised Then Return Refuse("Der Bankkontakt ist nicht synchronisiert.")
            If aOrder.Acct Is Nothing OrElse Contact.UPD.FindAccount(If(aOrder.Acct.AcctNo <> "", aOrder.Acct.AcctNo, aOrder.Acct.IBAN)) Is Nothing Then
                Return Refuse("Das Konto gehört nicht zum Bankkontakt " & Contact.ContactName & ".")
            End If
            Try
                Return aOrder.Answer(Me)
            Catch ex As Exception
                Return Refuse("Fehler in den Bankdaten: " & ex.Message)
            End Try
        End Function

        ' <AcctNo><sExt> of the account (leading zeros of the number ignored), Nothing when there is none.
        Public Function AcctFile(ByVal aAcct As FinAcct, ByVal sExt As String) As String
            Return Directory.GetFiles(Folder).FirstOrDefault(Function(f) String.Equals(Path.GetExtension(f), sExt, StringComparison.OrdinalIgnoreCase) AndAlso
                FinUtil.CompareAcctNo(Path.GetFileNameWithoutExtension(f), aAcct.AcctNo) = 0)
        End Function

        ' The files <AcctNo><sAfter>* of the account, in name order.
        Public Function AcctFiles(ByVal aAcct As FinAcct, ByVal sAfter As String) As IEnumerable(Of String)
            Return Directory.GetFiles(Folder).Where(Function(f)
                                                        Dim sName As String = Path.GetFileName(f)
                                                        Dim i As Integer = sName.IndexOf(sAfter, StringComparison.OrdinalIgnoreCase)
                                                        Return i > 0 AndAlso FinUtil.CompareAcctNo(sName.Substring(0, i), aAcct.AcctNo) = 0
                                                    End Function).OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase)
        End Function

        ' A new file name in Ausgang\: <yyyyMMdd_HHmmss>[_<n>]_<sSuffix>.
        Public Function OutboxFile(ByVal sSuffix As String) As String
            Dim sDir As String = Path.Combine(Folder, "Ausgang")
            Directory.CreateDirectory(sDir)
            Dim sStamp As String = Date.Now.ToString("yyyyMMdd_HHmmss")
            Dim sFile As String = Path.Combine(sDir, sStamp & "_" & sSuffix)
            Dim n As Integer = 1
            While File.Exists(sFile)
                n += 1
                sFile = Path.Combine(sDir, sStamp & "_" & n & "_" & sSuffix)
            End While
            Return sFile
        End Function
    End Class

    ' The MT940 text of an HKKAZ answer for a period.
    Friend Module Mt940Period
        ' Keeps the :61: lines (with their :86:) whose entry date lies in aFrom..aTo (an empty SwiftDate
        ' leaves that end open) and the messages that keep a line; n is the number of lines kept.
        Function Filter(ByVal sText As String, ByVal aFrom As SwiftDate, ByVal aTo As SwiftDate, ByRef n As Integer) As String
            Dim aLines As String() = sText.Replace("@@", vbCrLf).Replace(vbCrLf, vbLf).Split(ChrW(10))
            If Not aFrom.HasValue AndAlso Not aTo.HasValue Then
                n = aLines.Count(Function(s) s.StartsWith(":61:"))
                Return sText
            End If
            n = 0
            Dim sb As New StringBuilder, msg As New StringBuilder
            Dim nMsg As Integer = 0, bKeep As Boolean = True
            For Each sLine As String In aLines
                If sLine.TrimEnd() = "-" Then
                    If nMsg > 0 Then sb.Append(msg.ToString()).Append("-" & vbCrLf)
                    n += nMsg
                    msg.Clear()
                    nMsg = 0
                    bKeep = True
                    Continue For
                End If
                If sLine.StartsWith(":61:") Then
                    Dim f As New SwiftField With {.Tag = "61", .Value = sLine.Substring(4)}
                    Dim d As SwiftDate = f.ToStatementLine().EntryDate
                    bKeep = (Not aFrom.HasValue OrElse d >= aFrom) AndAlso (Not aTo.HasValue OrElse d <= aTo)
                    If bKeep Then nMsg += 1
                ElseIf sLine.StartsWith(":") AndAlso Not sLine.StartsWith(":86:") Then
                    bKeep = True
                End If
                If bKeep Then msg.Append(sLine).Append(vbCrLf)
            Next
            Return sb.ToString()
        End Function
    End Module

    ' An electronic statement file of the bank folder.
    Friend Module StmtFile
        ' <AcctNo>_<Jahr>_<Nr>[_<yyyyMMdd>_<yyyyMMdd>].<pdf|mt940|iso8583>; without a period the statement
        ' covers its year. Nothing for any other name.
        Function Read(ByVal sFile As String) As FinAcctStmt
            Dim p As String() = Path.GetFileNameWithoutExtension(sFile).Split("_"c)
            Dim nYear, nNo As Integer
            Dim nFormat As FinAcctStmtFormat
            If p.Length < 3 OrElse Not Integer.TryParse(p(1), nYear) OrElse Not Integer.TryParse(p(2), nNo) OrElse
               Not [Enum].TryParse(Path.GetExtension(sFile).TrimStart("."c), True, nFormat) OrElse nFormat = FinAcctStmtFormat.Unspecified Then Return Nothing
            Dim dFrom As New Date(nYear, 1, 1), dTo As New Date(nYear, 12, 31)
            If p.Length >= 5 Then
                dFrom = Date.ParseExact(p(3), "yyyyMMdd", CultureInfo.InvariantCulture)
                dTo = Date.ParseExact(p(4), "yyyyMMdd", CultureInfo.InvariantCulture)
            End If
            Return New FinAcctStmt With {.StmtNo = nNo, .StmtYear = nYear, .StmtFormat = nFormat, .FromDate = New SwiftDate(dFrom),
                .ToDate = New SwiftDate(dTo), .StmtBuffer = New FinByteBuffer(File.ReadAllBytes(sFile))}
        End Function
    End Module

    Friend Module BankFileExtensions
        ' Text of a bank data file: UTF-8, or ISO-8859-1 when it is not valid UTF-8.
        <Extension>
        Function ReadBankText(ByVal sFile As String) As String
            Dim aBytes As Byte() = File.ReadAllBytes(sFile)
            Try
                Return New UTF8Encoding(False, True).GetString(aBytes).TrimStart(ChrW(&HFEFF))
            Catch ex As DecoderFallbackException
                Return Encoding.GetEncoding(28591).GetString(aBytes)
            End Try
        End Function
    End Module

End Namespace
