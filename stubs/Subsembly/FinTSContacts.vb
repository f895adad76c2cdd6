' Stand-in for the Subsembly FinTS contact store (Subsembly.FinTS): FinContactFolder, FinContact, the UPD
' accounts (FinAcctInfo, FinAcct) and FinUtil. A contact is an XML file of this stand-in's own format in
' the FinTS folder (%APPDATA%\Subsembly\FinTS\<Name>.xml):
'   <FinContact ContactName="..." BankCode="12345678" UserID="..." Synchronised="true">
'     <Account AcctNo="..." AcctName="..." HolderName="..." IBAN="..." BIC="..." CustID="" />
'   </FinContact>
Imports System.Runtime.CompilerServices
Imports System.Xml

Namespace Subsembly.FinTS

    Public Interface IFinContactFolder
        Inherits IEnumerable(Of FinContact)
        ReadOnly Property FolderPath As String
        Sub Refresh()
        Sub Save(ByVal aContact As FinContact)
    End Interface

    Public Class FinContactFolder
        Implements IFinContactFolder
        Private ReadOnly m_sExt As String
        Private ReadOnly m_aContacts As New List(Of FinContact)

        Public Sub New(ByVal sFolder As String, ByVal sFileExtension As String)
            FolderPath = sFolder
            m_sExt = sFileExtension
            Refresh()
        End Sub

        Public ReadOnly Property FolderPath As String Implements IFinContactFolder.FolderPath

        Public ReadOnly Property Count As Integer
            Get
                Return m_aContacts.Count
            End Get
        End Property

        ' Reads every contact file of the folder again, in file name order.
        Public Sub Refresh() Implements IFinContactFolder.Refresh
            m_aContacts.Clear()
            If Not Directory.Exists(FolderPath) Then Return
            For Each sFile As String In Directory.GetFiles(FolderPath, "*" & m_sExt).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase)
                Dim aContact As FinContact = ContactFile.Read(sFile)
                If aContact IsNot Nothing Then m_aContacts.Add(aContact)
            Next
        End Sub

        ' Writes the contact into its file (a new one gets <ContactName>.xml) and reads the folder again.
        Public Sub Save(ByVal aContact As FinContact) Implements IFinContactFolder.Save
            If aContact.FilePath Is Nothing Then
                Dim sName As String = aContact.ContactName
                For Each ch As Char In Path.GetInvalidFileNameChars()
                    sName = sName.Replace(ch, "_"c)
                Next
                aContact.FilePath = Path.Combine(FolderPath, sName & m_sExt)
            End If
            ContactFile.Write(aContact)
            Refresh()
        End Sub

        ' Walking the folder reads its files again (the bank administrator may have changed them);
        ' each walk gets its own list, so a walk inside another one does not disturb it.
        Public Function GetEnumerator() As IEnumerator(Of FinContact) Implements IEnumerable(Of FinContact).GetEnumerator
            Refresh()
            Return m_aContacts.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class FinContact
        Public Property ContactName As String
        Public Property BankCode As String
        Public Property UserID As String
        Public Property IsSynchronised As Boolean
        ' User parameter data: the customer's accounts. Nothing for a contact that has none yet.
        Public Property UPD As FinAcctInfoCollection
        Friend Property FilePath As String

        Public Overrides Function ToString() As String
            Return ContactName
        End Function
    End Class

    ' The UPD accounts of a contact.
    Public Class FinAcctInfoCollection
        Inherits List(Of FinAcctInfo)

        ' The account with this number (or IBAN), leading zeros ignored; Nothing when there is none.
        Public Function FindAccount(ByVal sAcctNo As String) As FinAcctInfo
            For Each ai As FinAcctInfo In Me
                If (ai.AcctNo <> "" AndAlso FinUtil.CompareAcctNo(ai.AcctNo, sAcctNo) = 0) OrElse
                   (ai.IBAN <> "" AndAlso FinUtil.CompareAcctNo(ai.IBAN, sAcctNo) = 0) Then Return ai
            Next
            Return Nothing
        End Function
    End Class

    Public Class FinAcctInfo
        Public Property AcctNo As String
        Public Property AcctName As String
        Public Property AcctHolderName As String
        Public Property IBAN As String
        Public Property BIC As String
        Public Property BankCode As String
        Public Property CustID As String

        ' The account designator for orders; IBAN and BIC are Nothing when the bank gave none.
        Public ReadOnly Property Acct As FinAcct
            Get
                Return New FinAcct(AcctNo, "280", BankCode) With {.IBAN = If(IBAN = "", Nothing, IBAN),
                    .BIC = If(BIC = "", Nothing, BIC), .HolderName = AcctHolderName}
            End Get
        End Property
    End Class

    Public Class FinAcct
        Public Property AcctNo As String
        Public Property BankCode As String
        Public Property IBAN As String
        Public Property BIC As String
        Public Property HolderName As String

        ' The country code (always "280", Germany, in the program) is not used.
        Public Sub New(ByVal sAcctNo As String, ByVal sCountryCode As String, ByVal sBankCode As String)
            AcctNo = sAcctNo
            BankCode = sBankCode
        End Sub

        Public Overrides Function ToString() As String
            Return BankCode & "/" & AcctNo
        End Function
    End Class

    Public NotInheritable Class FinUtil
        ' 0 when both are the same account number, ignoring blanks, leading zeros and case.
        Public Shared Function CompareAcctNo(ByVal sAcctNo1 As String, ByVal sAcctNo2 As String) As Integer
            Return String.Compare(sAcctNo1.NormAcctNo(), sAcctNo2.NormAcctNo(), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ' Reads and writes the contact files.
    Friend Module ContactFile
        ' Nothing when the file is not a contact file of this format.
        Function Read(ByVal sFile As String) As FinContact
            Dim doc As New XmlDocument
            Try
                doc.Load(sFile)
            Catch ex As XmlException
                Return Nothing
            End Try
            Dim x As XmlElement = doc.DocumentElement
            If x.Name <> "FinContact" Then Return Nothing
            Dim aContact As New FinContact With {.FilePath = sFile, .ContactName = x.GetAttribute("ContactName"),
                .BankCode = x.GetAttribute("BankCode"), .UserID = x.GetAttribute("UserID"),
                .IsSynchronised = x.GetAttribute("Synchronised") = "true", .UPD = New FinAcctInfoCollection}
            For Each a As XmlElement In x.SelectNodes("Account")
                Dim sBankCode As String = a.GetAttribute("BankCode")
                aContact.UPD.Add(New FinAcctInfo With {.AcctNo = a.GetAttribute("AcctNo"), .AcctName = a.GetAttribute("AcctName"),
                    .AcctHolderName = a.GetAttribute("HolderName"), .IBAN = a.GetAttribute("IBAN"), .BIC = a.GetAttribute("BIC"),
                    .CustID = a.GetAttribute("CustID"), .BankCode = If(sBankCode = "", aContact.BankCode, sBankCode)})
            Next
            Return aContact
        End Function

        Sub Write(ByVal c As FinContact)
            Dim doc As New XmlDocument
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            Dim x As XmlElement = doc.AppendChild(doc.CreateElement("FinContact"))
            x.SetAttribute("ContactName", c.ContactName)
            x.SetAttribute("BankCode", c.BankCode)
            x.SetAttribute("UserID", c.UserID)
            x.SetAttribute("Synchronised", If(c.IsSynchronised, "true", "false"))
            If c.UPD IsNot Nothing Then
                For Each ai As FinAcctInfo In c.UPD
                    Dim a As XmlElement = x.AppendChild(doc.CreateElement("Account"))
                    a.SetAttribute("AcctNo", ai.AcctNo)
                    a.SetAttribute("AcctName", ai.AcctName)
                    a.SetAttribute("HolderName", ai.AcctHolderName)
                    a.SetAttribute("IBAN", ai.IBAN)
                    a.SetAttribute("BIC", ai.BIC)
                    a.SetAttribute("CustID", ai.CustID)
                    If ai.BankCode <> c.BankCode Then a.SetAttribute("BankCode", ai.BankCode)
                Next
            End If
            doc.Save(c.FilePath)
        End Sub
    End Module

    Friend Module AcctNoExtensions
        ' An account number without blanks and leading zeros.
        <Extension>
        Function NormAcctNo(ByVal s As String) As String
            Return If(s, "").Replace(" ", "").TrimStart("0"c)
        End Function
    End Module

End Namespace
