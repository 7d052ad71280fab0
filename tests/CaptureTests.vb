''' <summary>
''' Drives the capture phases that work on files: each test calls Clean, lays out a folder named C:
''' beside the runner with Install so every entry has a known date, starts the program at a phase
''' code written to CapApp.ini, and presses its buttons while Answer clicks through the boxes. Phase
''' 3 is expected to list what is dated in the capture year into CapturedFiles.txt, phase 4 to copy
''' the listed files into External/Notepad, and phase 5 to offer shortcut targets and executables
''' from that list. Captured is both what phase 3 should write and what phase 4 is given.
''' </summary>
Public Class CaptureTests
    Private Const EditorExe As String = "C:\Program Files\Editor\bin\editor.exe"
    ''' <summary>
    ''' Held in the order OrderBy gives, because the phase 3 test sorts the file's lines before
    ''' comparing; the empty first entry matches a blank line in CapturedFiles.txt, and nothing
    ''' under Old appears.
    ''' </summary>
    Private Shared ReadOnly Captured() As String = {"", "C:\Program Files\Editor\", "C:\Program Files\Editor\bin\", EditorExe, "C:\Program Files\Editor\readme.txt"}

    ''' <summary>
    ''' Makes each file or folder (ending in "/") on the stand-in drive, dated in year, as an
    ''' installer run under Phase 2's clock would. Folders are dated after what they hold.
    ''' </summary>
    Private Shared Sub Install(ByVal year As Integer, ByVal ParamArray names() As String)
        ' Same month and day the phase 2 test expects the program's clock to be set to, so files
        ' made here look written under that clock.
        Dim stamp As New Date(year, 7, 7)
        ' Longest names first dates each folder after everything inside it, since making a file or
        ' subfolder changes its folder's write time; "Program Files/Editor/bin/" (25 characters)
        ' is dated after "Program Files/Editor/bin/editor.exe".
        For Each name In names.OrderByDescending(Function(n) n.Length)
            Dim full = Here("C:/" & name)
            ' For a name ending in "/", GetDirectoryName drops only that slash, so the folder
            ' itself is made here.
            Directory.CreateDirectory(Path.GetDirectoryName(full))
            If name.EndsWith("/") Then
                Directory.SetLastWriteTime(full, stamp)
                Directory.SetLastAccessTime(full, stamp)
            Else
                ' Each file holds its own relative name, which the phase 4 test reads back to
                ' check that the right file was copied.
                File.WriteAllText(full, name)
                File.SetLastWriteTime(full, stamp)
                File.SetLastAccessTime(full, stamp)
            End If
        Next
    End Sub

    <Fact>
    Public Sub Phase3RecordsWhatIsDatedInTheCaptureYear()
        Clean()
        ' Old is dated a year before the capture, so it must stay out of Captured.
        Install(2019, "Program Files/", "Program Files/Old/", "Program Files/Old/old.txt")
        Install(2020, "Program Files/Editor/", "Program Files/Editor/bin/", "Program Files/Editor/bin/editor.exe", "Program Files/Editor/readme.txt")
        Directory.CreateDirectory(Here("Backup"))
        ' The date phase 3 is expected to put back on the program's clock, checked against
        ' SystemClock.Today below.
        File.WriteAllText(Here("Backup/CurrentDate.txt"), "12/16/2026 00:00:00")
        ' 32 is the code phase 2 leaves after a bypassed phase 1, as PhaseTests checks.
        Dim form = StartAt("32")
        Dim texts = Answer(Sub() Press(form, "Button1"), "OK")
        Assert.Equal("File Analyzation Complete", texts.Single())
        Assert.Equal(Captured, File.ReadAllLines(Here("CapturedFiles.txt")).OrderBy(Function(line) line))
        ' Clean left 1; 4 is the number of non-empty entries in Captured.
        Assert.Equal("4", File.ReadAllText(Here("FileCount.ini")).Trim())
        Assert.Equal(#12/16/2026#, SystemClock.Today)
        Assert.Equal({"Notepad", "4"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub

    <Fact>
    Public Sub AbortDuringTheScanStopsItAndKeepsPhase3()
        Clean()
        ' n \ 20 spreads 400 files over Folder0 to Folder19, so the scan lasts long enough for the
        ' timer to catch it running.
        Install(2020, Enumerable.Range(0, 400).Select(Function(n) "Folder" & n \ 20 & "/file" & n & ".txt").ToArray())
        Directory.CreateDirectory(Here("Backup"))
        File.WriteAllText(Here("Backup/CurrentDate.txt"), "12/16/2026 00:00:00")
        Dim form = StartAt("32")
        Dim abort As New Timer With {.Interval = 1}
        AddHandler abort.Tick,
            Sub()
                ' The timer stops before pressing, so a later tick cannot press Button12 again
                ' while the abort boxes are open.
                If form.Working Then
                    abort.Stop()
                    Press(form, "Button12")
                End If
            End Sub
        abort.Start()
        ' Yes aborts the scan, No declines cancelling the whole capture.
        Dim texts = Answer(Sub() Press(form, "Button1"), "Yes", "No")
        Assert.Equal({"Do you want to abort?", "Do you want cancel installing this application altogether and restore your settings?"}, texts)
        Assert.False(File.Exists(Here("CapturedFiles.txt")))
        ' Nothing was written, so the count keeps Clean's 1 and the phase code stays 32 for a
        ' rerun.
        Assert.Equal("1", File.ReadAllText(Here("FileCount.ini")))
        Assert.Equal({"Notepad", "32"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub

    <Fact>
    Public Sub Phase4CopiesTheCapturedFilesWithTheirFolders()
        Clean()
        ' go.exe lies outside Program Files, to show any captured file keeps its full folder path
        ' under External/Notepad.
        Install(2020, "Program Files/Editor/bin/editor.exe", "Program Files/Editor/readme.txt", "Go/go.exe")
        File.WriteAllLines(Here("CapturedFiles.txt"), Captured.Concat({"C:\Go\go.exe"}))
        Dim form = StartAt("4")
        Answer(Sub() Press(form, "Button1"), "OK")
        ' The drive folder is dropped: C:\Program Files\... lands at External/Notepad/Program
        ' Files/....
        Assert.Equal("Program Files/Editor/bin/editor.exe", File.ReadAllText(Here("External/Notepad/Program Files/Editor/bin/editor.exe")))
        Assert.Equal("Program Files/Editor/readme.txt", File.ReadAllText(Here("External/Notepad/Program Files/Editor/readme.txt")))
        Assert.Equal("Go/go.exe", File.ReadAllText(Here("External/Notepad/Go/go.exe")))
        Assert.Equal({"Notepad", "5"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub

    <Fact>
    Public Sub Phase5ListsShortcutTargetsThenExecutablesAndSavesTheChoice()
        Clean()
        ' Editor.lnk is a shortcut in the Shell Link format, with an item ID list, whose link info
        ' points at EditorExe.
        Directory.CreateDirectory(Here("C:/ProgramData/Start Menu"))
        File.Copy(Here("Editor.lnk"), Here("C:/ProgramData/Start Menu/Editor.lnk"))
        Dim setupExe = "C:\Program Files\Editor\setup.exe"
        ' The shortcut gives EditorExe through its link info and setup.exe is the captured
        ' executable; readme.txt is expected in neither list.
        File.WriteAllLines(Here("CapturedFiles.txt"), {"", "C:\ProgramData\Start Menu\Editor.lnk", setupExe, "C:\Program Files\Editor\readme.txt"})
        Directory.CreateDirectory(Here("External"))
        Dim form = StartAt("5")
        Dim choices = CType(form.Controls("ActiveEXE"), CheckedListBox)
        ' At first only shortcut targets are listed; MoreButton appends the captured executables.
        Assert.Equal({EditorExe}, choices.Items.Cast(Of String)())
        Press(form, "MoreButton")
        Assert.Equal({EditorExe, setupExe}, choices.Items.Cast(Of String)())
        Dim texts = Answer(Sub() Press(form, "Button1"), "OK")
        Assert.StartsWith("You must select at least one file", texts.Single())
        choices.SetItemChecked(1, True)
        Press(form, "Button1")
        ' Only the checked entries are saved, one a line.
        Assert.Equal({setupExe}, File.ReadAllLines(Here("External/Notepad.ini")))
        Assert.Equal({"Notepad", "6"}, File.ReadAllLines(Here("CapApp.ini")))
    End Sub
End Class
