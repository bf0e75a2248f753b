Imports System.IO

''' <summary>
''' First start, licence and later starts with the database password.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartCreatesTheDatabaseAndOpensTheMainWindow()
        Dim app As New ProgramCopy()
        app.Run(NameOf(FirstStartScenario))
        Assert.True(File.Exists(app.File("zaruky.sdf")))
        Assert.Contains("<FormWidth>", File.ReadAllText(app.File("ZarukySet.xml")))
    End Sub

    Public Shared Sub FirstStartScenario()
        RunProgram(Sub()
                       Answer("Heslo databáze", "")
                       Dim licence As Form = Dialog("License")
                       Ui(Sub() CType(licence.Controls.Find("chkAgree", True)(0), CheckBox).Checked = True)
                       WaitFor(Function() MainForm.Text.Contains("-db"), "the main list")
                       Assert.Equal(2, Ui(Function() Verze))
                       Assert.Equal(0, Ui(Function() MainForm.lvwZaruky.Items.Count))
                       Assert.Equal("Přidat", Ui(Function() MainForm.tsbUpravit.Text))
                   End Sub)
    End Sub

End Class
