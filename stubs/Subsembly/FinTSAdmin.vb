' Stand-in for the Subsembly FinTS bank administrator (Subsembly.FinTS.Forms: FinAdmin, FinAdminMainForm)
' and its bank directory (Subsembly.FinTS.Banks: FinBanksFile): a plain form that lists the contacts of the
' contact folder and adds or edits one (name, bank code, user id, accounts), saved as a contact file.
Imports Subsembly.FinTS.Banks

Namespace Subsembly.FinTS.Banks

    ' The bank directory FinBanks.dat: lines "<BLZ>;<Bankname>[;...]"; other content is no bank.
    Public Class FinBanksFile
        Private ReadOnly m_aBanks As New Dictionary(Of String, String)

        Public Sub Load(ByVal sPath As String)
            m_aBanks.Clear()
            For Each sLine As String In File.ReadAllLines(sPath)
                Dim p As String() = sLine.Split(";"c, ControlChars.Tab)
                If p.Length >= 2 AndAlso p(0).Trim().Length = 8 AndAlso p(0).Trim().All(AddressOf Char.IsDigit) Then m_aBanks(p(0).Trim()) = p(1).Trim()
            Next
        End Sub

        Friend Function FindBankName(ByVal sBankCode As String) As String
            Dim s As String = Nothing
            m_aBanks.TryGetValue(If(sBankCode, "").Trim(), s)
            Return s
        End Function
    End Class

End Namespace

Namespace Subsembly.FinTS.Forms

    Public Class FinAdmin
        Public Shared Property DefaultCaption As String = "FinTS Administrator"
        Friend ReadOnly ContactFolder As IFinContactFolder
        Friend ReadOnly BanksFile As FinBanksFile

        Public Sub New(ByVal aContactFolder As IFinContactFolder, ByVal aBanksFile As FinBanksFile)
            ContactFolder = aContactFolder
            BanksFile = aBanksFile
        End Sub
    End Class

    Public Class FinAdminMainForm
        Inherits Form
        Private ReadOnly m_aAdmin As FinAdmin
        Private m_aContact As FinContact
        Private ReadOnly lbContacts As New ListBox With {.Location = New Point(12, 12), .Size = New Size(200, 380), .IntegralHeight = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left}
        Private ReadOnly tbName As New TextBox, tbBankCode As New TextBox, tbUserID As New TextBox
        Private ReadOnly lblBank As New Label With {.Location = New Point(340, 96), .AutoSize = True}
        Private ReadOnly cbSync As New CheckBox With {.Text = "Synchronisiert (Bank- und Kontodaten vollständig)", .Location = New Point(340, 118), .AutoSize = True}
        Private ReadOnly dgvAccts As New DataGridView With {.Location = New Point(225, 148), .Size = New Size(570, 242),
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}

        Public Sub New(ByVal aAdmin As FinAdmin)
            m_aAdmin = aAdmin
            Text = FinAdmin.DefaultCaption
            Size = New Size(820, 480)
            StartPosition = FormStartPosition.CenterScreen
            Dim y As Integer = 12
            For Each t In {Tuple.Create("Bankkontakt:", tbName), Tuple.Create("Bankleitzahl:", tbBankCode), Tuple.Create("Benutzerkennung:", tbUserID)}
                Controls.Add(New Label With {.Text = t.Item1, .Location = New Point(225, y + 3), .AutoSize = True})
                t.Item2.SetBounds(340, y, 250, 20)
                Controls.Add(t.Item2)
                y += 28
            Next
            For Each c In {"Kontonummer", "Kontobezeichnung", "Kontoinhaber", "IBAN", "BIC", "Kunden-ID"}
                dgvAccts.Columns.Add(c, c)
            Next
            Dim btNew As New Button With {.Text = "Neuer Bankkontakt", .Location = New Point(12, 405), .Size = New Size(200, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
            Dim btSave As New Button With {.Text = "Speichern", .Location = New Point(565, 405), .Size = New Size(110, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            Dim btClose As New Button With {.Text = "Schließen", .Location = New Point(685, 405), .Size = New Size(110, 25), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .DialogResult = DialogResult.Cancel}
            Controls.AddRange(New Control() {lbContacts, lblBank, cbSync, dgvAccts, btNew, btSave, btClose})
            CancelButton = btClose
            AddHandler lbContacts.SelectedIndexChanged, Sub() ShowContact(TryCast(lbContacts.SelectedItem, FinContact))
            AddHandler tbBankCode.TextChanged, Sub() lblBank.Text = If(m_aAdmin.BanksFile Is Nothing, Nothing, m_aAdmin.BanksFile.FindBankName(tbBankCode.Text))
            AddHandler btNew.Click, Sub()
                                        lbContacts.ClearSelected()
                                        ShowContact(Nothing)
                                    End Sub
            AddHandler btSave.Click, AddressOf SaveContact
            LoadContacts(Nothing)
        End Sub

        Private Sub LoadContacts(ByVal sSelect As String)
            lbContacts.Items.Clear()
            For Each c As FinContact In m_aAdmin.ContactFolder
                lbContacts.Items.Add(c)
                If c.ContactName = sSelect Then lbContacts.SelectedItem = c
            Next
            If lbContacts.SelectedItem Is Nothing Then ShowContact(Nothing)
        End Sub

        ' Nothing: empty fields for a new contact.
        Private Sub ShowContact(ByVal aContact As FinContact)
            m_aContact = aContact
            tbName.Text = If(aContact Is Nothing, "", aContact.ContactName)
            tbBankCode.Text = If(aContact Is Nothing, "", aContact.BankCode)
            tbUserID.Text = If(aContact Is Nothing, "", aContact.UserID)
            ' The Synchronised box sets IsSynchronised directly, and the account rows saved below
            ' become the contact's UPD exactly as typed; in FinTS the bank sends the UPD when the
            ' contact is synchronised, and this stub contacts no bank.
            cbSync.Checked = aContact IsNot Nothing AndAlso aContact.IsSynchronised
            dgvAccts.Rows.Clear()
            If aContact Is Nothing OrElse aContact.UPD Is Nothing Then Return
            For Each a As FinAcctInfo In aContact.UPD
                dgvAccts.Rows.Add(a.AcctNo, a.AcctName, a.AcctHolderName, a.IBAN, a.BIC, a.CustID)
            Next
        End Sub

        Private Sub SaveContact()
            Dim sName As String = tbName.Text.Trim(), sBankCode As String = tbBankCode.Text.Trim()
            If sName = "" Then
                MessageBox.Show(Me, "Bitte einen Namen für den Bankkontakt angeben.", Text)
                Return
            End If
            If sBankCode.Length <> 8 OrElse Not sBankCode.All(AddressOf Char.IsDigit) Then
                MessageBox.Show(Me, "Die Bankleitzahl muss aus 8 Ziffern bestehen.", Text)
                Return
            End If
            Dim aContact As FinContact = If(m_aContact, New FinContact)
            If m_aAdmin.ContactFolder.Any(Function(c) c.ContactName = sName AndAlso c.FilePath <> aContact.FilePath) Then
                MessageBox.Show(Me, "Es gibt schon einen Bankkontakt mit dem Namen " & sName & ".", Text)
                Return
            End If
            aContact.ContactName = sName
            aContact.BankCode = sBankCode
            aContact.UserID = tbUserID.Text.Trim()
            aContact.IsSynchronised = cbSync.Checked
            aContact.UPD = New FinAcctInfoCollection
            For Each r As DataGridViewRow In dgvAccts.Rows
                If r.IsNewRow Then Continue For
                Dim v As String() = r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(If(c.Value, "")).Trim()).ToArray()
                If v(0) = "" AndAlso v(3) = "" Then Continue For
                aContact.UPD.Add(New FinAcctInfo With {.AcctNo = v(0), .AcctName = v(1), .AcctHolderName = v(2),
                    .IBAN = v(3).Replace(" ", "").ToUpperInvariant(), .BIC = v(4).Replace(" ", "").ToUpperInvariant(), .CustID = v(5), .BankCode = sBankCode})
            Next
            m_aAdmin.ContactFolder.Save(aContact)
            LoadContacts(sName)
        End Sub
    End Class

End Namespace
