Imports System.IO

''' <summary>
''' First start, licence, later starts with the database password, the upgrade of an old file
''' and the end of the trial.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The scenario runs inside the program copy, and the checks afterwards look only at files left
    ''' in that copy's folder. The database file must exist, and the settings file must hold a
    ''' FormWidth element, which shows that the settings were written before the program ended.
    ''' </summary>
    <Fact>
    Public Sub FirstStartCreatesTheDatabaseAndOpensTheMainWindow()
        Dim app As New ProgramCopy()
        app.Run(NameOf(FirstStartScenario))
        Assert.True(File.Exists(app.File("zaruky.sdf")))
        Assert.Contains("<FormWidth>", File.ReadAllText(app.File("ZarukySet.xml")))
    End Sub

    ''' <summary>
    ''' The database password prompt gets an empty answer and the licence is accepted. The scenario
    ''' then expects Verze 2, an empty list and the edit button labelled "Přidat".
    ''' TrialEndedScenario expects Verze 1 after the same licence dialog, so the two values can be
    ''' compared.
    ''' </summary>
    Public Shared Sub FirstStartScenario()
        RunProgram(Sub()
                       Answer("Heslo databáze", "")
                       Dim licence As Form = Dialog("License")
                       ' Ticking chkAgree is the only action taken on the licence dialog before
                       ' WaitList, so the scenario counts on the tick alone to close the dialog
                       ' and load the main list.
                       Ui(Sub() CType(licence, ZarukySpace.frmLicense).chkAgree.Checked = True)
                       WaitList()
                       Assert.Equal(2, Ui(Function() Verze))
                       Assert.Equal(0, Ui(Function() MainForm.lvwZaruky.Items.Count))
                       Assert.Equal("Přidat", Ui(Function() MainForm.tsbUpravit.Text))
                   End Sub)
    End Sub

    ''' <summary>
    ''' All four runs share one copy and one settings file, so their order matters. The first run
    ''' stores the remembered password, the second must start without any prompt, and the stored
    ''' value is then swapped for one that no longer fits the database. The last two runs cancel the
    ''' prompt and then answer it.
    ''' </summary>
    <Fact>
    Public Sub RememberedPasswordOpensTheDatabaseUntilItNoLongerFits()
        Dim app As New ProgramCopy()
        app.Run(NameOf(RememberPasswordScenario))
        Dim settings As String = File.ReadAllText(app.File("ZarukySet.xml"))
        ' The password "tajne" must not appear in plain text, yet Heslo must hold something; the
        ' test never decrypts that value.
        Assert.DoesNotContain("tajne", settings)
        Assert.Matches("<Heslo>.+</Heslo>", settings)
        app.Run(NameOf(OpensWithoutAskingScenario))
        ' "jine" is encrypted with the same StringEncryption and Passport the program uses, so the
        ' element stays valid for the program. It no longer matches the database password "tajne",
        ' which makes the next start show the prompt.
        File.WriteAllText(app.File("ZarukySet.xml"), Text.RegularExpressions.Regex.Replace(settings, "<Heslo>.+</Heslo>", _
            "<Heslo>" & New ZarukySpace.StringEncryption(ZarukySpace.Passport).Encrypt("jine") & "</Heslo>"))
        ' Cancel keeps the stored password, so the next start asks again.
        app.Run(NameOf(CancelledScenario))
        app.Run(NameOf(AsksAgainScenario))
    End Sub

    ''' <summary>
    ''' Types password into the password dialog, ticks remembering it and presses buttonText.
    ''' </summary>
    Private Shared Sub AnswerRemembering(ByVal password As String, ByVal buttonText As String)
        ' Both controls are set in one step before the button is pressed, so the dialog sees the
        ' text and the ticked box together when it handles the press.
        Dim passwordDialog As ZarukySpace.frmDialog = CType(Dialog("Heslo databáze záruk"), ZarukySpace.frmDialog)
        Ui(Sub()
               passwordDialog.txtHeslo.Text = password
               passwordDialog.chkHeslo.Checked = True
           End Sub)
        ' Press finds the button by its text, so the same helper serves both "OK" and "Storno".
        Press(passwordDialog, buttonText)
    End Sub

    ''' <summary>
    ''' Two dialogs are answered in order. The one matched by "Heslo databáze", which
    ''' FirstStartScenario leaves empty, gets "tajne". Then the frmDialog titled "Heslo databáze
    ''' záruk" gets the same text with remembering ticked. The licence dialog comes after both.
    ''' </summary>
    Public Shared Sub RememberPasswordScenario()
        RunProgram(Sub()
                       Answer("Heslo databáze", "tajne")
                       AnswerRemembering("tajne", "OK")
                       Dim licence As ZarukySpace.frmLicense = CType(Dialog("License"), ZarukySpace.frmLicense)
                       Ui(Sub() licence.chkAgree.Checked = True)
                       WaitList()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Passing AddressOf WaitList means this run answers no dialog at all, so it passes only if the
    ''' remembered password opens the database.
    ''' </summary>
    Public Shared Sub OpensWithoutAskingScenario()
        RunProgram(AddressOf WaitList)
    End Sub

    ''' <summary>
    ''' The error box title is built from the main window's own title, so it is read from the form
    ''' rather than written out. The OK press goes through Post, and WaitEnded(30) then requires the
    ''' process to end after that press.
    ''' </summary>
    Public Shared Sub CancelledScenario()
        RunProgram(Sub()
                       AnswerRemembering("nevim", "Storno")
                       Dim message As Form = Dialog("Error num.5 in " & Ui(Function() MainForm.Text))
                       Assert.Contains("Program bude ukončen.", MessageText(message))
                       Post(Sub() FindControl(Of Button)(message, "OK").PerformClick())
                       WaitEnded(30)
                   End Sub)
    End Sub

    ''' <summary>
    ''' Both answers go to a dialog with the same title. Only "tajne" matches the password set in
    ''' RememberPasswordScenario, and after it WaitList expects the main list.
    ''' </summary>
    Public Shared Sub AsksAgainScenario()
        RunProgram(Sub()
                       Answer("Heslo databáze záruk", "spatne")
                       ' The wrong password is refused and the dialog asks again.
                       Answer("Heslo databáze záruk", "tajne")
                       WaitList()
                   End Sub)
    End Sub

    ''' <summary>
    ''' Before the program ever runs, the test builds a database shaped like one from build 1.
    ''' Security holds Build 1, Mods 5 and Verze 2. Databaze holds the single row "hlavní" with the
    ''' default column captions, and Zaruky holds two items priced 999 and 1. UpgradedScenario then
    ''' expects Build 3 and both items.
    ''' </summary>
    <Fact>
    Public Sub DatabaseOfBuildOneIsUpgradedWithItsItems()
        Dim app As New ProgramCopy()
        ' CreateDatabase makes an empty, password-protected file at the path the program opens.
        ' The tables are added afterwards through app.Sql.
        Using engine As New System.Data.SqlServerCe.SqlCeEngine("DataSource=""" & app.File("zaruky.sdf") & _
                """; Password=""<database-password-prefix>""")
            engine.CreateDatabase()
        End Using
        ' The statements run in the order given, so each table exists before its INSERT. The
        ' Zaruky rows fill only the NOT NULL columns and leave DatOpt and Optio1 to Optio3 empty.
        app.Sql("", "CREATE TABLE Security (ID int IDENTITY NOT NULL PRIMARY KEY, Vytvoreno datetime NOT NULL, " & _
                "Upraveno datetime NOT NULL, Build int NOT NULL, Mods int NOT NULL, Verze int NOT NULL, UNIQUE (ID) )", _
            "INSERT INTO Security (Vytvoreno, Upraveno, Build, Mods, Verze) VALUES (GETDATE(), GETDATE(), 1, 5, 2)", _
            "CREATE TABLE Databaze (Jmeno nvarchar(20) NOT NULL PRIMARY KEY, Vec nvarchar(15) DEFAULT 'Položka' NULL, " & _
                "SerNum nvarchar(15) DEFAULT 'Sériové číslo' NULL, DatPoc nvarchar(15) DEFAULT 'Koupeno dne' NULL, " & _
                "DatKon nvarchar(15) DEFAULT 'Záruka končí' NULL, DatOpt nvarchar(15) DEFAULT 'Prodáno dne' NULL, " & _
                "Dodavatel nvarchar(15) DEFAULT 'Dodavatel' NULL, Faktura nvarchar(15) DEFAULT 'Doklad pořízení' NULL, " & _
                "Cena nvarchar(15) DEFAULT 'Cena nákupní' NULL, Optio2 nvarchar(15) DEFAULT '2.volitelné' NULL, " & _
                "Optio3 nvarchar(15) DEFAULT '3.volitelné' NULL, Optio1 nvarchar(15) DEFAULT '1.volitelné' NULL, " & _
                "Positions nvarchar(40) NULL, UNIQUE (Jmeno) )", _
            "INSERT INTO Databaze (Jmeno) VALUES ('hlavní')", _
            "CREATE TABLE Zaruky (ID int IDENTITY NOT NULL PRIMARY KEY, Oznacil bit DEFAULT 'False', " & _
                "Vec nvarchar(80) NOT NULL, SerNum nvarchar(30) NULL, DatPoc datetime NOT NULL, DatKon datetime NOT NULL, " & _
                "DatOpt datetime NULL, Dodavatel nvarchar(80) NULL, Faktura nvarchar(30) NULL, Cena money NOT NULL, " & _
                "Optio1 nvarchar(100) NULL, Optio2 nvarchar(30) NULL, Optio3 nvarchar(30) NULL, " & _
                "Upraveno datetime NOT NULL, Smazano bit DEFAULT 'False', Databaze nvarchar(20) NOT NULL, UNIQUE (ID) )", _
            "INSERT INTO Zaruky (Vec, SerNum, DatPoc, DatKon, Cena, Upraveno, Databaze) " & _
                "VALUES ('stara pracka', 'S1', GETDATE(), GETDATE(), 999, GETDATE(), 'hlavní')", _
            "INSERT INTO Zaruky (Vec, SerNum, DatPoc, DatKon, Cena, Upraveno, Databaze) " & _
                "VALUES ('stara lednice', 'S2', GETDATE(), GETDATE(), 1, GETDATE(), 'hlavní')")
        app.Run(NameOf(UpgradedScenario))
    End Sub

    ''' <summary>
    ''' Both lists are sorted before comparison, so the order of the rows doesn't matter. Column 16
    ''' shows "0,00" for both old rows. The prices add up as 999 + 1 = 1000, and the status bar text
    ''' must end with "1 000,00 Kč". Security is read back through the form's own adapter to confirm
    ''' that Build rose from 1 to 3.
    ''' </summary>
    Public Shared Sub UpgradedScenario()
        RunProgram(Sub()
                       WaitList()
                       Ui(Sub() Click(MainForm.tsbVse))
                       Assert.Equal({"stara lednice", "stara pracka"}, Listed(1).OrderBy(Function(t) t))
                       Assert.Equal({"0,00", "0,00"}, Listed(16))
                       Assert.EndsWith("1 000,00 Kč", Ui(Function() MainForm.sbpPrice.Text))
                       Dim security As New ZarukySpace.ceSecurity
                       Ui(Sub() MainForm.AdapterSecurity.Fill(security.Security))
                       Assert.Equal(3, security.Security(0).Build)
                   End Sub)
    End Sub

    ''' <summary>
    ''' After a normal first start, Mods is set straight to 101, which is one past the hundred edits
    ''' named in the test. The next start must then treat the trial as over.
    ''' </summary>
    <Fact>
    Public Sub TrialEndsAfterAHundredEditsAndTurnsToFreeware()
        Dim app As New ProgramCopy()
        app.Run(NameOf(FirstStartScenario))
        app.Sql("", "UPDATE Security SET Mods = 101")
        app.Run(NameOf(TrialEndedScenario))
    End Sub

    ''' <summary>
    ''' A message about the expired trial comes first, then the licence dialog with rbnTrial
    ''' disabled. After accepting, Verze is 1, and the export, synch and database buttons are all
    ''' hidden.
    ''' </summary>
    Public Shared Sub TrialEndedScenario()
        RunProgram(Sub()
                       Confirm("Záruky - zkušební doba", "Vypršela zkušební doba tohoto programu.")
                       Dim licence As ZarukySpace.frmLicense = CType(Dialog("License"), ZarukySpace.frmLicense)
                       Assert.False(Ui(Function() licence.rbnTrial.Enabled))
                       Ui(Sub() licence.chkAgree.Checked = True)
                       WaitList()
                       Assert.Equal(1, Ui(Function() Verze))
                       Assert.Equal({False, False, False}, Ui(Function() {MainForm.tsbExport.Visible, _
                           MainForm.tsbSynch.Visible, MainForm.ddbDBase.Visible}))
                   End Sub)
    End Sub

End Class
