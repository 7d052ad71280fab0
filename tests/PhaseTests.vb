Imports Microsoft.Win32

''' <summary>
''' Tests phases 1, 2 and 6 and cancelling, against the registry the regedit program here keeps
''' under Mono, starting either by FirstStart or by StartAt with a phase code.
''' </summary>
Public Class PhaseTests
    ''' <summary>
    ''' Also used with "Once" appended for the RunOnce key.
    ''' </summary>
    Private Const RunKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"

    <Fact>
    Public Sub Phase1BacksUpAndEmptiesRunAndRunOnce()
        Dim form = FirstStart()
        ' One value in each Run and RunOnce key of both hives, so each of the four backups has
        ' something to show.
        Import("[HKEY_CURRENT_USER\" & RunKey & "]", """Tool""=""tool.exe""",
               "[HKEY_CURRENT_USER\" & RunKey & "Once]", """Once""=""once.exe""",
               "[HKEY_LOCAL_MACHINE\" & RunKey & "]", """Agent""=""agent.exe""",
               "[HKEY_LOCAL_MACHINE\" & RunKey & "Once]", """Setup""=""setup.exe""")
        Answer(Sub() Press(form, "Button1"), "No")
        Assert.Contains("""Tool""=""tool.exe""", File.ReadAllLines(Here("Backup/cuRun.reg")))
        Assert.Contains("""Once""=""once.exe""", File.ReadAllLines(Here("Backup/cuRunO.reg")))
        Assert.Contains("""Agent""=""agent.exe""", File.ReadAllLines(Here("Backup/lmRun.reg")))
        ' The LocalMachine RunOnce backup is lmRun0.reg, with a zero, unlike cuRunO.reg.
        Assert.Contains("""Setup""=""setup.exe""", File.ReadAllLines(Here("Backup/lmRun0.reg")))
        Assert.Empty(Registry.CurrentUser.OpenSubKey(RunKey).GetValueNames())
        Assert.Empty(Registry.CurrentUser.OpenSubKey(RunKey & "Once").GetValueNames())
        ' LocalMachine Run is emptied too but then holds the program's own value, so a restart
        ' brings the program back at the next phase.
        Assert.Equal({"Capture Application"}, Registry.LocalMachine.OpenSubKey(RunKey).GetValueNames())
        Assert.Equal({"Notepad", "2"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub

    <Fact>
    Public Sub BypassPhase1BacksUpNothing()
        Dim form = FirstStart()
        Press(form, "Button2")
        ' Bypassing skips the backups, so Backup holds no .reg file.
        Assert.Empty(Directory.GetFiles(Here("Backup"), "*.reg"))
        ' The second digit marks the bypass and later codes keep it, as in 32 and 312.
        Assert.Equal({"Notepad", "22"}, File.ReadAllLines(Here("CapApp.ini")))
        Assert.Equal("Complete Phase 2", form.Controls("Button1").Text)
    End Sub

    <Fact>
    Public Sub Phase2SnapshotsBothHivesAndWaitsForTheInstall()
        ' Set before the start, so each hive's snapshot has a known value to find.
        Import("[HKEY_CURRENT_USER\SOFTWARE\Editor]", """Font""=""Courier""",
               "[HKEY_LOCAL_MACHINE\SOFTWARE\Vendor]", """Path""=""C:\\Vendor""")
        Dim form = FirstStart()
        Press(form, "Button2")
        Dim texts = Answer(Sub() Press(form, "Button1"), "OK")
        Assert.Equal("Please install the application now then come back to this window to continue", texts.Single())
        ' Install in CaptureTests stamps files with this same date.
        Assert.Equal(#7/7/2020#, SystemClock.Today)
        ' PrePath holds the current-user snapshot and PrePathLM the local-machine one.
        Assert.Contains("""Font""=""Courier""", File.ReadAllLines(form.PrePath))
        Assert.Contains("""Path""=""C:\\Vendor""", File.ReadAllLines(form.PrePathLM))
        Assert.Equal({"Notepad", "32"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub

    <Fact>
    Public Sub AdvancedRegistryScanIsKeptInThePhaseCode()
        ' Each pair is a starting code and the code expected after phase 2: 3 without the advanced
        ' scan, 31 with it, and 312 with it after a bypassed phase 1, the 1 going between the
        ' phase and the bypass mark.
        For Each phases In {({"2", "3"}), ({"2", "31"}), ({"22", "312"})}
            Clean()
            Dim form = StartAt(phases(0))
            ' The advanced scan is on for every pair but the first.
            CType(form.Controls("CheckBox1"), CheckBox).Checked = phases(1) <> "3"
            ' Called directly, so only the step that picks the next code runs.
            Answer(Sub() form.ContinuePhase2(), "OK")
            Assert.Equal({"Notepad", phases(1)}, File.ReadAllLines(Here("CapApp.ini")))
        Next
    End Sub

    <Fact>
    Public Sub Phase6WritesOnlyTheChangedKeysAndClearsTheSettings()
        Clean()
        Directory.CreateDirectory(Here("Backup"))
        Dim header = {"Windows Registry Editor Version 5.00", ""}
        Dim kept = {"[HKEY_CURRENT_USER\software\old]", """Kept""=""1""", ""}
        Dim added = {"[HKEY_CURRENT_USER\software\new]", """Added""=""2""", ""}
        ' Version differs between the Pre and Post files, so the whole key is expected with its
        ' later values, while kept, the same in both, is left out.
        Dim changed = {"[HKEY_LOCAL_MACHINE\software\app]", """Size""=dword:00000001", """Version""=""2""", ""}
        File.WriteAllLines(Here("Backup/PreCapture.reg"), header.Concat(kept))
        File.WriteAllLines(Here("Backup/PostCapture.reg"), header.Concat(kept).Concat(added))
        File.WriteAllLines(Here("Backup/PreCapture2.reg"), header.Concat({changed(0), changed(1), """Version""=""1""", ""}))
        File.WriteAllLines(Here("Backup/PostCapture2.reg"), header.Concat(changed))
        Dim form = StartAt("6")
        ' An abort answered Yes sets Cancel. Kept at the cancel prompt, phase 6 can run again.
        form.Cancel = True
        Answer(Sub() Press(form, "Button1"), "No")
        Dim texts = Answer(Sub() Press(form, "Button1"), "OK")
        Assert.Equal("Registry Analyzation Complete, Program Successfully Captured!", texts.Single())
        ' The header line, a blank, the added key with its blank, one more blank, then the changed
        ' key.
        Assert.Equal(header.Take(1).Concat({""}).Concat(added).Concat({""}).Concat(changed), File.ReadAllLines(Here("External/Notepad.reg")))
        Assert.Equal("2021", File.ReadAllText(Here("Counter.ini")).Trim())
        ' Every Pre and Post capture file is deleted and CapApp.ini goes, so the next start is a
        ' first start.
        Assert.Empty(Directory.GetFiles(Here("Backup"), "*Capture*.reg"))
        Assert.False(File.Exists(Here("CapApp.ini")))
        Assert.Equal("Current Phase 7/7:", form.Controls("LabelPhase").Text)
        Press(form, "Button12")
        ' On the last phase Button12 closes the form.
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CancelBeforePhase4RestoresTheBackupsAndClearsTheSettings()
        Clean()
        ' Mono has no Start Menu folder, so the Startup folder is \Programs\Startup at the root.
        If Directory.Exists("/Programs/Startup") Then Directory.Delete("/Programs/Startup", True)
        ' Made empty each run, so only the shortcuts the test adds are there.
        Directory.CreateDirectory("/Programs/Startup")
        ' Installed.lnk is already in Startup and must survive the restore next to User.lnk, which
        ' is copied back from Backup/Startup.
        File.WriteAllText("/Programs/Startup/Installed.lnk", "")
        Directory.CreateDirectory(Here("Backup/Startup"))
        File.WriteAllText(Here("Backup/Startup/User.lnk"), "")
        File.WriteAllLines(Here("Backup/cuRun.reg"), {"Windows Registry Editor Version 5.00", "", "[HKEY_CURRENT_USER\" & RunKey & "]", """Tool""=""tool.exe""", ""})
        File.WriteAllLines(Here("Backup/lmRun.reg"), {"Windows Registry Editor Version 5.00", "", "[HKEY_LOCAL_MACHINE\" & RunKey & "]", """Agent""=""agent.exe""", ""})
        ' The current user's Run key is empty and LocalMachine's holds only the program's own
        ' value, as phase 1 leaves them.
        Import("[HKEY_CURRENT_USER\" & RunKey & "]", "[HKEY_LOCAL_MACHINE\" & RunKey & "]", """Capture Application""=""CaptureApplication.exe""")
        Dim form = StartAt("2")
        ' No keeps everything, CapApp.ini included.
        Dim texts = Answer(Sub() Press(form, "Button12"), "No")
        Assert.Equal("Do you want cancel installing this application altogether and restore your settings?", texts.Single())
        Assert.True(File.Exists(Here("CapApp.ini")))
        Answer(Sub() Press(form, "Button12"), "Yes")
        ' Yes imports the backups and drops the program's value, so each Run key holds just its
        ' backed-up value.
        Assert.Equal({"Tool"}, Registry.CurrentUser.OpenSubKey(RunKey).GetValueNames())
        Assert.Equal({"Agent"}, Registry.LocalMachine.OpenSubKey(RunKey).GetValueNames())
        Assert.False(File.Exists(Here("CapApp.ini")))
        Assert.Equal("2021", File.ReadAllText(Here("Counter.ini")).Trim())
        Assert.Equal({"Installed.lnk", "User.lnk"}, Directory.GetFiles("/Programs/Startup").Select(AddressOf Path.GetFileName).OrderBy(Function(name) name))
    End Sub

    <Fact>
    Public Sub CancelAtPhase3WithTheAdvancedScanRestoresTheBackupsToo()
        Clean()
        Directory.CreateDirectory(Here("Backup/Startup"))
        File.WriteAllText(Here("Backup/Startup/Advanced.lnk"), "")
        ' With the advanced scan on, the cancel still copies Backup/Startup back into Startup.
        Dim form = StartAt("31")
        Answer(Sub() Press(form, "Button12"), "Yes")
        Assert.True(File.Exists("/Programs/Startup/Advanced.lnk"))
    End Sub
End Class
