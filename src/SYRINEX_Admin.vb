' Shows the FinTS administration dialog modally. Its contacts come from a folder under the user's
' application data, and its bank list from a banks file beside the executable when that file
' exists. Run builds the folder, the admin object and the form in that order, and reaches Form1
' only after the dialog closes.
Imports Subsembly.FinTS
Imports Subsembly.FinTS.Banks
Imports Subsembly.FinTS.Forms
Imports System.IO
Imports System.Windows.Forms

Public Class SYRINEX_Admin
    Dim m_sAppFolder As String
    Dim appData As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
    Dim FinTsPfad As String = Path.Combine(appData, "Subsembly", "FinTS")
    Public fcf As FinContactFolder

    Public Sub Run()

        m_sAppFolder = Application.StartupPath
        ' The folder must exist before FinContactFolder is built on it.
        If Not IO.Directory.Exists(FinTsPfad) Then IO.Directory.CreateDirectory(FinTsPfad)
        fcf = New FinContactFolder(FinTsPfad, ".xml")

        Application.EnableVisualStyles()

        Application.DoEvents()

        Dim fcfFile As IFinContactFolder = fcf

        Dim banksFile As FinBanksFile = Nothing
        Dim banksFilePath As String = Path.Combine(m_sAppFolder, "FinBanks.dat")
        ' Without FinBanks.dat, banksFile stays Nothing and FinAdmin receives Nothing.
        If File.Exists(banksFilePath) = True Then
            banksFile = New FinBanksFile()
            banksFile.Load(banksFilePath)
        End If

        Dim admin As FinAdmin = New FinAdmin(fcfFile, banksFile)
        FinAdmin.DefaultCaption = "SYRINEX Banking Administrator"

        Dim frm As FinAdminMainForm = New FinAdminMainForm(admin)

        frm.Icon = My.Resources.bank_gear_ico

        Dim ctlLogo As Windows.Forms.PictureBox = New PictureBox()
        frm.Controls.Add(ctlLogo)
        ' Capping the size at its default keeps the logo box from growing, and the top-right
        ' anchor keeps it 15 pixels from the right edge when the form is resized.
        ctlLogo.MaximumSize = ctlLogo.Size
        ctlLogo.Location = New System.Drawing.Point(frm.Size.Width - ctlLogo.Size.Width - 15, 0)
        ctlLogo.BackColor = Color.Transparent
        ctlLogo.Padding = New System.Windows.Forms.Padding(0, 1, 5, 0)
        ctlLogo.Anchor = Windows.Forms.AnchorStyles.Right Or Windows.Forms.AnchorStyles.Top

        ' ShowDialog blocks until the form closes, so the form is disposed only after use.
        frm.ShowDialog()
        frm.Dispose()

        If Form1.lade_fertig Then Form1.laden()
    End Sub

End Class
