''' <summary>
''' Tests the application's start-up flow: first start, resumed phases, the version and rename
''' commands, registration with a refused key, and an exhausted trial. Each test resets state
''' through Clean or FirstStart, drives the forms by pressing named controls, and then checks form
''' properties and the ini files. Answer replies to each dialog in turn and returns the texts those
''' dialogs showed.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub FirstStartCountsARunExtractsHelpAndSavesTheName()
        Clean()
        ' The empty second reply is refused, so texts(2) holds the invalid-name message before
        ' "Notepad" is accepted.
        Dim texts = Answer(Sub() Start(), "OK", "", "OK", "Notepad")
        Assert.StartsWith("You are running the shareware version", texts(0))
        Assert.Equal("Invalid Application Name", texts(2))
        Assert.Equal({"Notepad", "1"}, File.ReadAllLines(Here("CapApp.ini")))
        Assert.Equal("1", File.ReadAllLines(Here("Register.ini"))(0))
        Assert.True(File.Exists(Here("CaptureApplication.chm")))
    End Sub

    <Fact>
    Public Sub LaterStartResumesThePhaseWithItsOptions()
        ' Expected flags per phase: 22 skips backup without advanced scan, 31 does advanced scan
        ' without skipping, 32 only skips, and 312 does both. The label uses the first digit, so
        ' 312 gives "Current Phase 3/7:".
        For Each phase In {22, 31, 32, 312}
            Clean()
            Dim form = StartAt(phase.ToString())
            Assert.Equal("Notepad", form.ApplicationName)
            Assert.Equal(phase, form.CurrentPhase)
            Assert.Equal(phase <> 31, form.SkipBackup)
            Assert.Equal(phase Mod 10 = 1 Or phase = 312, form.AdvancedScan)
            Assert.Equal("Current Phase " & phase.ToString()(0) & "/7:", form.Controls("LabelPhase").Text)
        Next
    End Sub

    <Fact>
    Public Sub VersionShowsTheVersionMessage()
        Dim form = FirstStart()
        Dim texts = Answer(Sub() Press(form, "VersionToolStripMenuItem"), "OK")
        ' 18 name characters, one vbCr and the 12-character version line make 31.
        Assert.Equal("CaptureApplication" + vbCr + "Version 1.00", texts(0).Substring(0, 31))
    End Sub

    <Fact>
    Public Sub ChangeNameKeepsTheNameOnAnEmptyAnswer()
        Dim form = FirstStart()
        ' An empty answer must leave the earlier name unchanged.
        Answer(Sub() Press(form, "ButtonC"), "")
        Assert.Equal("Notepad", form.ApplicationName)
        Answer(Sub() Press(form, "ButtonC"), "Paint")
        Assert.Equal("Paint", form.Controls("AppName").Text)
    End Sub

    <Fact>
    Public Sub RegisterSendsARefusedKeyBack()
        Dim form = FirstStart()
        Press(form, "RegisterToolStripMenuItem")
        Dim register = Application.OpenForms.OfType(Of form4)().Single()
        Assert.True(form.IsDisposed)
        register.Controls("NameBox").Text = "Someone"
        register.Controls("KeyBox").Text = "1234-5678"
        Dim texts = Answer(Sub() Press(register, "RegisterButton"), "OK")
        Assert.Equal("The registration key is not valid", texts.Single())
        Assert.True(register.Visible)
        Assert.Equal("", File.ReadAllLines(Here("Register.ini"))(1))
    End Sub

    <Fact>
    Public Sub SpentTrialSendsTheStartToRegistration()
        Clean()
        ' A run count of 50 counts as a spent trial. It must stay 50, and no CapApp.ini may be
        ' written.
        File.WriteAllLines(Here("Register.ini"), {"50", "", ""})
        Dim form As Form1 = Nothing
        Dim texts = Answer(Sub() form = Start(), "OK")
        Assert.Equal("To continue using CaptureApplication you must purchase a copy", texts.Single())
        Assert.True(form.IsDisposed)
        Assert.Single(Application.OpenForms.OfType(Of form4)())
        Assert.Equal("50", File.ReadAllLines(Here("Register.ini"))(0))
        Assert.False(File.Exists(Here("CapApp.ini")))
    End Sub
End Class
