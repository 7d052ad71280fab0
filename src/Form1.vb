' Drives a seven-step wizard that captures an installed application. It backs up and empties the
' startup entries, exports registry snapshots before and after an install, and sets the system
' clock to July 7 of Yearnum so the installer's files carry that year. It then scans the drive for
' files dated in that year, copies them into External\<name>, and turns the changed registry
' blocks into External\<name>.reg. Progress survives reboots in CapApp.ini (application name, then
' a phase code): Form1_Load reads it, LoadPhase sets the screen for the code, Button1_Click
' dispatches to Phase1 through Phase7, and each phase saves the next code before calling
' LoadPhase. Long loops call Application.DoEvents so Button12 can set Cancel; the loops check
' Cancel and then enable the OperationCancel timer.
Imports System.IO
Imports Microsoft.Win32

Public Class Form1
    Public IsRegistered = False
    ''' <summary>
    ''' Raised when another form should take over; this form raises it with form4 when the
    ''' registration check says the program must be registered.
    ''' </summary>
    Public Event switchTo(ByVal sender As System.Windows.Forms.Form, ByVal formName As MyApplication.MyForms)

    ''' <summary>
    ''' Copies the embedded resource named "Template." plus the file name to a file of the same name
    ''' in the current directory, overwriting any existing file. If no such resource exists,
    ''' GetManifestResourceStream returns Nothing and the first Read throws.
    ''' </summary>
    Public Sub ResToFile(ByVal file As String)
        Dim reader, writer As Stream
        Dim buffer() As Byte
        Dim buffersize As Integer

        ' Open input file in resource
        reader = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Template." & file)

        ' Open output file
        writer = New FileStream(file, FileMode.Create, FileAccess.Write)

        ' Chunk size for the copy; the buffer is dimensioned to indexes 0 to 1023.
        buffersize = 1024

        ReDim buffer(buffersize - 1)

        ''' Get first chunk from resource file, and write it
        buffersize = reader.Read(buffer, 0, buffersize)
        ' An Integer in a Do While test counts as True while it is nonzero, so the loop stops when
        ' Read returns 0 at the end of the resource.
        Do While buffersize
            writer.Write(buffer, 0, buffersize)
            buffersize = reader.Read(buffer, 0, buffersize)
        Loop

        ' Release variables 
        file = Nothing
        buffersize = Nothing
        buffer = Nothing
        reader.Close()
        writer.Close()
        reader = Nothing
        writer = Nothing
    End Sub

    ''' <summary>
    ''' Runs the registration check once per process, extracts the help file if it is absent, then
    ''' restores the wizard state from the ini files and shows the current phase.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every relative name used later (CapApp.ini, Backup\..., External\...) must resolve under
        ' the executable's folder whatever directory the process started in, including a start
        ' through the Run entry that Phase1 adds. So this has to come before any file access.
        System.IO.Directory.SetCurrentDirectory(ExecuteDir)
        Security.FileInfo()
        ' CheckReg returns "die" to block use, "False" for the shareware notice, and any other
        ' value passes silently. Loaded is set True below, so a later load of this form skips both
        ' the check and Security.Times.
        Dim skip As String = Security.CheckReg()
        If Loaded = False Then
            If skip = "die" Then
                MsgBox("To continue using CaptureApplication you must purchase a copy")
                ' Exit Sub here means no ini file is read and LoadPhase is not called, so the
                ' wizard stays in its designer state.
                RaiseEvent switchTo(Me, MyApplication.MyForms.form4)
                Exit Sub
            ElseIf skip = "False" Then
                MsgBox("You are running the shareware version of CaptureApplication" + vbCr + vbCr + "You will only be able to run this program 50 times" + vbCr + "Please visit www.lorvilia.com on information how to register")
            End If
            Security.Times()
            Loaded = True
        End If
        Dim ChkReadMe As Boolean
        ' ProductName is the form's product name property, so the help file is extracted under
        ' that name only when it is not already beside the executable.
        ChkReadMe = File.Exists(ProductName + ".chm")

        If ChkReadMe = False Then
            ResToFile(ProductName + ".chm")
        End If


        If IO.File.Exists("CapApp.ini") Then
            Dim file1 As System.IO.StreamReader
            file1 = System.IO.File.OpenText("CapApp.ini")
            ApplicationName = file1.ReadLine
            AppName.Text = ApplicationName
            CurrentPhase = file1.ReadLine
            file1.Close()
        Else
            GetAppName()
            Dim file1 As System.IO.StreamWriter
            file1 = System.IO.File.CreateText("CapApp.ini")
            file1.WriteLine(ApplicationName)
            file1.WriteLine(CurrentPhase)
            file1.Close()
        End If
        ' FileCount.ini is written by Phase3 with the number of files the last scan visited, and
        ' it becomes the progress denominator for the next scan.
        If IO.File.Exists("FileCount.ini") Then
            Dim file1 As System.IO.StreamReader
            file1 = System.IO.File.OpenText("FileCount.ini")
            MaxFiles = file1.ReadLine
            file1.Close()
        Else
            Dim driveSize As New System.IO.DriveInfo("c:")
            ' Without a saved count, the denominator is estimated from used bytes on C:. For
            ' example, 80,000,000,000 used bytes gives 80,000,000,000 / 1,000,000 * 1.75 = 140000.
            MaxFiles = ((driveSize.TotalSize - driveSize.TotalFreeSpace) / 1000000 * 1.75)
        End If
        ' Counter.ini is rewritten by ClearSettings with Yearnum + 1. After the first completed
        ' capture from the default of 2020, it holds 2021, so the next capture sets the clock into
        ' 2021 and the scan matches only that year.
        If IO.File.Exists("Counter.ini") Then
            Dim file1 As System.IO.StreamReader
            file1 = System.IO.File.OpenText("Counter.ini")
            Yearnum = file1.ReadLine
            file1.Close()
        Else
            Yearnum = 2020
        End If
        ' The two flags live only in memory, so after a restart they are rebuilt from the phase
        ' code: 31 sets AdvancedScan, 22 and 32 set SkipBackup, and 312 sets both.
        If CurrentPhase = 31 Then
            AdvancedScan = True
        End If
        If CurrentPhase = 22 Then
            SkipBackup = True
        End If
        If CurrentPhase = 32 Then
            SkipBackup = True
        End If
        If CurrentPhase = 312 Then
            AdvancedScan = True
            SkipBackup = True
        End If
        LoadPhase()
    End Sub

    Private Sub VersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionToolStripMenuItem.Click
        MsgBox("CaptureApplication" + vbCr + "Version 1.00" + vbCr + vbCr + "Created by: lorvilia" + vbCr + "Website: www.lorvilia.com")
    End Sub

    Private Sub RegisterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterToolStripMenuItem.Click
        ' Both "False" and "die" send the user to form4 to register. Any other value shows the
        ' registration details from Security.GetInfo.
        Dim regd As String = Security.CheckReg()
        If regd = "False" Or regd = "die" Then
            RaiseEvent switchTo(Me, MyApplication.MyForms.form4)
        Else
            MsgBox("This software is registred to:" + vbCr & Security.GetInfo)
        End If
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        ' Opens the help file by a fixed name relative to the current directory, which Form1_Load
        ' set to the executable's folder.
        System.Diagnostics.Process.Start("CaptureApplication.chm")
    End Sub

    ''' <summary>
    ''' Starts phase 2. It sets the clock to July 7 of Yearnum so files written by the coming
    ''' install carry that year, then starts both registry exports without waiting. BackComplete
    ''' then polls the HKLM export and calls ContinuePhase2 once it stops growing.
    ''' </summary>
    Private Sub Phase2()
        Button1.Enabled = False
        ' Assigning to Today sets the system date; the string is parsed with the current culture.
        ' With Yearnum 2020, the text is "7/7/2020".
        Today = "7/7/" & Yearnum
        ShowStage.Text = "Taking a Snapshot of the Registry"
        Dim excp As String
        ' By default only the SOFTWARE subtree of each hive is exported. With AdvancedScan, excp
        ' is empty and the argument ends at "HKEY_CURRENT_USER\", which exports the whole hive.
        If AdvancedScan = False Then
            excp = "SOFTWARE"
        Else
            excp = ""
        End If
        Dim regfind As System.Diagnostics.Process
        regfind = New System.Diagnostics.Process
        ' regedit /e writes the named key to the quoted file. For the default case, the arguments
        ' read /e "<ExecuteDir>\Backup\PreCapture.reg" HKEY_CURRENT_USER\SOFTWARE.
        regfind.StartInfo.Arguments = "/e """ & PrePath & """ HKEY_CURRENT_USER\" & excp
        regfind.StartInfo.FileName = "regedit.exe"
        regfind.Start()
        Dim regfind2 As System.Diagnostics.Process
        regfind2 = New System.Diagnostics.Process
        regfind2.StartInfo.Arguments = "/e """ & PrePathLM & """ HKEY_LOCAL_MACHINE\" & excp
        regfind2.StartInfo.FileName = "regedit.exe"
        regfind2.Start()
        ' Only the HKLM export is watched. BackupSize still holds its last value (0 on the first
        ' run), so at least two ticks with the same non-zero size are needed.
        BackupPath = PrePathLM
        BackingUp = True
        BackComplete.Enabled = True
    End Sub

    ''' <summary>
    ''' Picks the phase 3 code from the two flags, saves it, and tells the user to install. Later
    ''' assignments override earlier ones: AdvancedScan alone gives 31, SkipBackup alone gives 32,
    ''' and both give 312.
    ''' </summary>
    Sub ContinuePhase2()
        ShowStage.Text = ""
        CurrentPhase = 3
        If AdvancedScan = True Then
            CurrentPhase = 31
        End If
        If SkipBackup = True Then
            CurrentPhase = 32
        End If
        If AdvancedScan = True And SkipBackup = True Then
            CurrentPhase = 312
        End If
        ' The code is written to CapApp.ini after LoadPhase, so a restart during the install
        ' resumes at phase 3 with the same flags.
        LoadPhase()
        Dim file As System.IO.StreamWriter
        file = System.IO.File.CreateText("CapApp.ini")
        file.WriteLine(ApplicationName)
        file.WriteLine(CurrentPhase)
        file.Close()
        MsgBox("Please install the application now then come back to this window to continue")
    End Sub

    ''' <summary>
    ''' Field initializers run in declaration order when the form is constructed, so ExecuteDir must
    ''' stay above the snapshot paths that are built from it.
    ''' </summary>
    Public ExecuteDir As String = New IO.FileInfo( _
          System.Windows.Forms.Application.ExecutablePath).DirectoryName
    ''' <summary>
    ''' Phase4 drops the first three characters of every captured path, which fits a root of the
    ''' form "C:\".
    ''' </summary>
    Public DriveName As String = "C:\"      'This determines what drive you scan for files
    ''' <summary>
    ''' PrePath and PrePathLM receive the exports made before the install, and PostPath and
    ''' PostPathLM receive the ones made after it. Phase6 compares each pair.
    ''' </summary>
    Public PrePath As String = ExecuteDir & "\Backup\PreCapture.reg"
    Public PostPath As String = ExecuteDir & "\Backup\PostCapture.reg"
    Public PrePathLM As String = ExecuteDir & "\Backup\PreCapture2.reg"
    Public PostPathLM As String = ExecuteDir & "\Backup\PostCapture2.reg"
    ''' <summary>
    ''' Starts with one empty element, so CapturedFiles.txt always begins with a blank line. Phase4
    ''' and PopulateActives both skip blank entries.
    ''' </summary>
    Public AssocFiles() As String = {""}
    ''' <summary>
    ''' Counts every file the scan visits, matched or not, starting from 1. Phase3 saves it to
    ''' FileCount.ini.
    ''' </summary>
    Public CurFile As Integer = 1
    Public MaxFiles As Integer
    Public Yearnum As Integer
    ''' <summary>
    ''' Set by Button12 while Working is True. The scan and copy loops test it on each pass and hand
    ''' control to OperationCancel.
    ''' </summary>
    Public Cancel = False
    Public Working = False
    Public ApplicationName As String
    ''' <summary>
    ''' Phase code: 1 to 7, plus 22 (phase 2 without backup) and 31, 32 and 312 (phase 3 with
    ''' AdvancedScan, SkipBackup, or both).
    ''' </summary>
    Public CurrentPhase As Integer = 1
    Public SkipBackup As Boolean = False
    Public AdvancedScan As Boolean = False
    ''' <summary>
    ''' BackupPath and BackupSize are the file and the last size that BackComplete_Tick compares
    ''' from tick to tick.
    ''' </summary>
    Public BackingUp As Boolean
    Public BackupPath As String
    Public BackupSize As Long

    ''' <summary>
    ''' Runs after the install. It takes the post-install exports, puts the real date back, scans
    ''' DriveName for entries dated in Yearnum, and saves the results. Unless SkipBackup is set, it
    ''' then restores the startup settings, removes the tool's own Run value, and moves to phase 4.
    ''' </summary>
    Private Sub Phase3()
        Button1.Enabled = False
        ShowStage.Text = "Taking a Snapshot of the Registry"
        Dim excp As String
        If AdvancedScan = False Then
            excp = "SOFTWARE"
        Else
            excp = ""
        End If
        Dim regfind As System.Diagnostics.Process
        regfind = New System.Diagnostics.Process
        regfind.StartInfo.Arguments = "/e """ & PostPath & """ HKEY_CURRENT_USER\" & excp
        regfind.StartInfo.FileName = "regedit.exe"
        regfind.Start()
        Dim regfind2 As System.Diagnostics.Process
        regfind2 = New System.Diagnostics.Process
        regfind2.StartInfo.Arguments = "/e """ & PostPathLM & """ HKEY_LOCAL_MACHINE\" & excp
        regfind2.StartInfo.FileName = "regedit.exe"
        regfind2.Start()

        Dim file1 As System.IO.StreamReader
        ' Phase1 wrote Today here as a date with a time after it. The text before the first space
        ' is the date alone, and assigning it to Today resets the clock. A line with no space
        ' makes IndexOf return -1, and Substring then throws.
        file1 = System.IO.File.OpenText("Backup\CurrentDate.txt")
        Dim str = file1.ReadLine
        file1.Close()
        Dim strLen As Integer = str.IndexOf(" ")
        str = str.Substring(0, strLen)
        Today = str
        ShowStage.Text = "Checking Application Files"
        CurFile = 1
        Working = True
        ' Runs synchronously but pumps messages on each file. It returns early when Cancel is set,
        ' and the check below then skips all saving.
        Recursive(DriveName)

        ' On cancel, nothing below runs; the OperationCancel timer that Recursive enabled asks the
        ' user what to do next.
        If Cancel = False Then
            Dim file As System.IO.StreamWriter
            file = System.IO.File.CreateText("FileCount.ini")
            file.WriteLine(CurFile)
            file.Close()
            Dim file2 As System.IO.StreamWriter
            file2 = System.IO.File.CreateText("CapturedFiles.txt")

            ' Writes every collected path, including the leading empty element, one per line.
            ' Phase4 and PopulateActives read this file back.
            Dim j = 0
            While j < AssocFiles.Length
                file2.WriteLine(AssocFiles(j))
                j = j + 1
            End While
            file2.Close()
            ShowPercent.Text = ""
            ShowStage.Text = ""
            ' Startup settings are put back only when Phase1 saved and emptied them.
            If SkipBackup = False Then
                RestoreSettings()
            End If

            ' From here to the end of the sub, a failure such as a missing Run value is skipped,
            ' and execution moves to the next statement.
            On Error Resume Next
            Dim myPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
            Dim myKey As RegistryKey
            ' Removes the Run value that Phase1 added, so the tool no longer starts at logon.
            myKey = Registry.LocalMachine.OpenSubKey(myPath, True)
            myKey.DeleteValue("Capture Application")
            Dim LMkey As RegistryKey
            LMkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
            LMkey.DeleteValue("Capture Application")
            CurrentPhase = 4
            Dim file1b As System.IO.StreamWriter
            file1b = System.IO.File.CreateText("CapApp.ini")
            file1b.WriteLine(ApplicationName)
            file1b.WriteLine(CurrentPhase)
            file1b.Close()
            Working = False
            LoadPhase()
            MsgBox("File Analyzation Complete")
        End If
    End Sub

    ''' <summary>
    ''' Imports the four Run and RunOnce exports that Phase1 saved, using regedit /s (silent), then
    ''' moves the saved Startup folders back. The relative "Backup/" paths depend on the current
    ''' directory that Form1_Load set.
    ''' </summary>
    Sub RestoreSettings()

        On Error Resume Next

        Dim regfind1 As System.Diagnostics.Process
        regfind1 = New System.Diagnostics.Process
        regfind1.StartInfo.Arguments = "/s Backup/cuRun.reg"
        regfind1.StartInfo.FileName = "regedit.exe"
        regfind1.Start()

        Dim regfind2 As System.Diagnostics.Process
        regfind2 = New System.Diagnostics.Process
        regfind2.StartInfo.Arguments = "/s Backup/cuRunO.reg"
        regfind2.StartInfo.FileName = "regedit.exe"
        regfind2.Start()

        Dim regfind3 As System.Diagnostics.Process
        regfind3 = New System.Diagnostics.Process
        regfind3.StartInfo.Arguments = "/s Backup/lmRun0.reg"
        regfind3.StartInfo.FileName = "regedit.exe"
        regfind3.Start()

        Dim regfind4 As System.Diagnostics.Process
        regfind4 = New System.Diagnostics.Process
        regfind4.StartInfo.Arguments = "/s Backup/lmRun.reg"
        regfind4.StartInfo.FileName = "regedit.exe"
        regfind4.Start()
        ' The imports must be done before the caller changes the same keys.
        regfind1.WaitForExit()
        regfind2.WaitForExit()
        regfind3.WaitForExit()
        regfind4.WaitForExit()

        Dim winstup As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
        ' The Startup folder is removed if still empty. Otherwise the backup is merged into it,
        ' keeping what the install added. Errors are ignored by On Error Resume Next.
        IO.Directory.Delete(winstup & "\Programs\Startup")
        My.Computer.FileSystem.MoveDirectory(ExecuteDir + "\Backup\Startup", winstup & "\Programs\Startup", True)

        ' Builds the All Users Startup path the same way Phase1 does, so the folder is returned to
        ' where Phase1 took it from.
        Dim allstart As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
        allstart = allstart.Substring(0, allstart.Length - 11)
        Dim LastSlash = allstart.LastIndexOf("\")
        allstart = allstart.Substring(0, LastSlash) & "\All Users\Start Menu\Programs\Startup"
        IO.Directory.Delete(allstart)
        My.Computer.FileSystem.MoveDirectory(ExecuteDir + "\Backup\StartupAll", allstart, True)

    End Sub

    ''' <summary>
    ''' Copies every captured path into External\&lt;ApplicationName&gt;, keeping its folder
    ''' structure without the drive prefix. Entries ending in "\" only create folders. Snapshot
    ''' files, CapApp.ini, prefetch files and blank lines are passed over.
    ''' </summary>
    Private Sub Phase4()
        Button1.Enabled = False
        ShowStage.Text = "Copying Application Files"
        If IO.Directory.Exists("External") = False Then
            IO.Directory.CreateDirectory("External")
        End If
        ' Directory.CreateDirectory takes the system's separator: Mono's path mapping leaves it out.
        If IO.Directory.Exists("External\" + ApplicationName) = False Then
            IO.Directory.CreateDirectory(("External\" + ApplicationName).Replace("\", IO.Path.DirectorySeparatorChar))
        End If
        Dim List As System.Collections.Generic.List(Of String)
        List = New System.Collections.Generic.List(Of String)
        List.AddRange(System.IO.File.ReadAllLines("CapturedFiles.txt"))

        Dim i = 0
        Working = True
        ' A file that cannot be copied is passed over, and the loop goes on to the next entry.
        On Error Resume Next
        While i < List.Count
            If Cancel = True Then
                OperationCancel.Enabled = True
                Exit Sub
            End If
            Dim src = List(i)
            ' Empty branches mean "copy nothing" for these entries.
            If src.StartsWith("C:\WINDOWS\Prefetch") Then

            ElseIf src.EndsWith("PreCapture.reg") Then

            ElseIf src.EndsWith("PreCapture2.reg") Then

            ElseIf src.EndsWith("CapApp.ini") Then

            ElseIf src = ExecuteDir & "\Backup\" Then

            ElseIf src = "" Then

            Else
                ' Drops the three-character drive root; for example, "C:\Program Files\App\a.dll"
                ' becomes "Program Files\App\a.dll".
                src = src.Substring(3, src.Length - 3)
                Dim dst = src
                ' Creates each ancestor folder in turn. For "Program Files\App\a.dll", src becomes
                ' "Program Files\App\"; the slash at index 13 gives "Program Files" and the one at
                ' 17 gives "Program Files\App", and then IndexOf returns -1.
                Dim LastSlash = src.LastIndexOf("\")
                If LastSlash <> -1 Then
                    src = src.Substring(0, LastSlash + 1)
                    Dim strq = src
                    Dim SlashLoc = strq.IndexOf("\")
                    Do Until SlashLoc = -1
                        src = strq.Substring(0, SlashLoc)
                        If IO.Directory.Exists("External\" + ApplicationName + "\" + src) = False Then
                            IO.Directory.CreateDirectory(("External\" + ApplicationName + "\" + src).Replace("\", IO.Path.DirectorySeparatorChar))
                        End If
                        SlashLoc = strq.IndexOf("\", SlashLoc + 1)
                        Debug.Print(SlashLoc)
                    Loop
                End If
                ' Directory entries end in "\", and their folders already exist from the step
                ' above. Files are copied with overwrite.
                Dim lastchr = dst.Substring(dst.Length - 1, 1)
                If lastchr <> "\" Then
                    IO.File.Copy(List(i), "External\" + ApplicationName + "\" + dst, True)
                End If
            End If
            i = i + 1
            ' The percentage is capped at 100 and sent through ShowPercent, whose TextChanged
            ' handler moves the bar. For example, 3 of 8 entries gives 37.5.
            Dim percent As Decimal = Math.Round((i / List.Count) * 100, 2)
            If percent > 100 Then
                percent = Math.Round(100, 2)
            End If
            ShowPercent.Text = percent
            Application.DoEvents()
        End While
        ShowPercent.Text = ""
        ShowStage.Text = ""
        MsgBox("File Copy Completed, Please select the executable file that runs the program then click Phase 5")
        CurrentPhase = 5
        Dim file1b As System.IO.StreamWriter
        file1b = System.IO.File.CreateText("CapApp.ini")
        file1b.WriteLine(ApplicationName)
        file1b.WriteLine(CurrentPhase)
        file1b.Close()
        LoadPhase()
    End Sub

    ''' <summary>
    ''' Fills ActiveEXE with candidate launchers. The first call lists the targets of captured .lnk
    ''' shortcuts. If any are found, it shows MoreButton and leaves i at the end, so no .exe entries
    ''' are added. If none are found, i is reset and the .exe paths are listed instead. With seeMore
    ''' True, the .exe paths are appended to the current items. Both suffix tests compare the last
    ''' three characters case-sensitively.
    ''' </summary>
    Sub PopulateActives(ByVal seeMore As Boolean)
        ActiveEXE.Visible = True
        Dim List As System.Collections.Generic.List(Of String)
        List = New System.Collections.Generic.List(Of String)
        List.AddRange(System.IO.File.ReadAllLines("CapturedFiles.txt"))

        Dim i = 0
        If seeMore = False Then
            ActiveEXE.Items.Clear()
            While i < List.Count
                ' AndAlso keeps Substring from running on the blank line that starts the file.
                If List(i) <> "" AndAlso List(i).Substring(List(i).Length - 3, 3) = "lnk" Then
                    ActiveEXE.Items.Add(GetTargetPath(List(i)))
                End If
                i = i + 1
            End While
            If ActiveEXE.Items.Count = 0 Then
                i = 0
            Else
                MoreButton.Visible = True
            End If
        End If
        While i < List.Count
            If List(i) <> "" AndAlso List(i).Substring(List(i).Length - 3, 3) = "exe" Then
                ActiveEXE.Items.Add(List(i))
            End If
            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Saves the current date, then (unless SkipBackup is set) exports and empties the Run and
    ''' RunOnce keys of both hives, registers the tool to start at logon, and swaps both Startup
    ''' folders for empty ones. Code 2 is saved before the reboot prompt. Errors are passed over
    ''' throughout.
    ''' </summary>
    Private Sub Phase1()
        Button1.Enabled = False
        On Error Resume Next
        If IO.Directory.Exists("Backup") = False Then
            IO.Directory.CreateDirectory("Backup")
        End If
        Dim file As System.IO.StreamWriter
        file = System.IO.File.CreateText("Backup\CurrentDate.txt")
        ' Phase3 reads this line back to undo the date change that Phase2 makes.
        file.WriteLine(Today)
        file.Close()
        If SkipBackup = False Then
            Dim regfind As System.Diagnostics.Process
            regfind = New System.Diagnostics.Process
            regfind.StartInfo.Arguments = "/e """ & ExecuteDir & "\Backup\cuRun.reg"" HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
            regfind.StartInfo.FileName = "regedit.exe"
            regfind.Start()
            Dim regfind1 As System.Diagnostics.Process
            regfind1 = New System.Diagnostics.Process
            regfind1.StartInfo.Arguments = "/e """ & ExecuteDir & "\Backup\cuRunO.reg"" HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
            regfind1.StartInfo.FileName = "regedit.exe"
            regfind1.Start()
            Dim regfind2 As System.Diagnostics.Process
            regfind2 = New System.Diagnostics.Process
            regfind2.StartInfo.Arguments = "/e """ & ExecuteDir & "\Backup\lmRun.reg"" HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
            regfind2.StartInfo.FileName = "regedit.exe"
            regfind2.Start()
            Dim regfind3 As System.Diagnostics.Process
            regfind3 = New System.Diagnostics.Process
            regfind3.StartInfo.Arguments = "/e """ & ExecuteDir & "\Backup\lmRun0.reg"" HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"
            regfind3.StartInfo.FileName = "regedit.exe"
            regfind3.Start()
            ' The exports must be written before the keys are emptied below.
            regfind.WaitForExit()
            regfind1.WaitForExit()
            regfind2.WaitForExit()
            regfind3.WaitForExit()

            ' Each key is deleted and recreated to clear all of its values. DeleteSubKey fails on
            ' a key that still has subkeys, so under On Error Resume Next a key that cannot be
            ' deleted keeps its values.
            My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            My.Computer.Registry.CurrentUser.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
            My.Computer.Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")

            ' HKLM Run has its OptionalComponents children removed first, deepest first, so that
            ' the Run key itself can then be deleted.
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run\OptionalComponents\IMAIL")
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run\OptionalComponents\MAPI")
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run\OptionalComponents\MSFS")
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run\OptionalComponents\")
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            My.Computer.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            My.Computer.Registry.LocalMachine.DeleteSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
            My.Computer.Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce")
            ' This value name is the one that Phase3 and ClearSettings delete. It relaunches the
            ' tool after the reboot so the user can continue with phase 2.
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\", "Capture Application", Application.ExecutablePath)
            Dim winstup As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
            ' Moving the folder keeps its shortcuts in Backup\Startup for RestoreSettings, and the
            ' empty folder recreated here means nothing from it starts at the next logon.
            IO.Directory.Move(winstup & "\Programs\Startup", ExecuteDir + "\Backup\Startup")
            IO.Directory.CreateDirectory(winstup & "\Programs\Startup")

            Dim allstart As String = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
            allstart = allstart.Substring(0, allstart.Length - 11)

            Dim LastSlash = allstart.LastIndexOf("\")
            allstart = allstart.Substring(0, LastSlash) & "\All Users\Start Menu\Programs\Startup"
            IO.Directory.Move(allstart, ExecuteDir + "\Backup\StartupAll")
            IO.Directory.CreateDirectory(allstart)

            CurrentPhase = 2
            Dim file1 As System.IO.StreamWriter
            file1 = System.IO.File.CreateText("CapApp.ini")
            file1.WriteLine(ApplicationName)
            file1.WriteLine(CurrentPhase)
            file1.Close()
            If MsgBox("To continue, your computer must be restarting before installing the application. Restart now?", _
    MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Restarts immediately with no delay.
                System.Diagnostics.Process.Start("shutdown", "-r -t 00")

            End If
        Else
            ' Code 22 keeps SkipBackup known after a restart. No reboot is offered, because
            ' nothing was emptied.
            CurrentPhase = 22
            Dim file1 As System.IO.StreamWriter
            file1 = System.IO.File.CreateText("CapApp.ini")
            file1.WriteLine(ApplicationName)
            file1.WriteLine(CurrentPhase)
            file1.Close()
            LoadPhase()
        End If
    End Sub
    ''' <summary>
    ''' Scans the root folder's files, then each subfolder. A file or folder is added to AssocFiles
    ''' when its last access, creation or last write year equals Yearnum; folders get a trailing
    ''' "\". Each subfolder is handed to the overload with the parent path stripped of its trailing
    ''' "\".
    ''' </summary>
    Private Function Recursive(ByVal strPath As String)

        Dim oFSO As System.IO.DirectoryInfo
        oFSO = New System.IO.DirectoryInfo(strPath)

        If Cancel = True Then
            OperationCancel.Enabled = True
            Exit Function
        End If

        ' Errors from folders that cannot be listed or read do not end the scan.
        On Error Resume Next
        Dim oFiles As System.IO.FileInfo()
        oFiles = oFSO.GetFiles

        Dim intFilesIndx As Integer
        For intFilesIndx = 0 To oFiles.Length - 1

            ' Or evaluates all three timestamps. A file created in Yearnum matches even if it was
            ' last written in another year.
            If oFiles(intFilesIndx).LastAccessTime.Year = Yearnum Or oFiles(intFilesIndx).CreationTime.Year = Yearnum Or oFiles(intFilesIndx).LastWriteTime.Year = Yearnum Then
                ' Inserting at Length appends to the end. Each call resizes the array by one.
                InsertArrayElement(AssocFiles, AssocFiles.Length, strPath & oFiles(intFilesIndx).Name)
            End If
            ' Counts every file visited for the progress display, not only the matches.
            CurFile = CurFile + 1
            GetFilePercent(CurFile)
            Application.DoEvents()
        Next intFilesIndx

        Dim oDirs As System.IO.DirectoryInfo()

        oDirs = oFSO.GetDirectories

        Dim intDirIndx As Integer
        For intDirIndx = 0 To oDirs.Length - 1
            ' A "\" is added for the folder entry and removed again before recursing, so for the
            ' root "C:\" the overload receives "C:" and builds "C:\Windows\..." with single
            ' separators.
            If strPath.LastIndexOf("\") <> (strPath.Length - 1) Then
                strPath = strPath + "\"
            End If
            If oDirs(intDirIndx).LastAccessTime.Year = Yearnum Or oDirs(intDirIndx).CreationTime.Year = Yearnum Or oDirs(intDirIndx).LastWriteTime.Year = Yearnum Then
                InsertArrayElement(AssocFiles, AssocFiles.Length, strPath & oDirs(intDirIndx).Name & "\")

            End If
            Dim lastchr = strPath.Substring(strPath.Length - 1, 1)
            If lastchr = "\" Then
                strPath = strPath.Substring(0, strPath.Length - 1)
            End If
            Recursive(oDirs(intDirIndx), 1, strPath)

        Next intDirIndx

    End Function
    ''' <summary>
    ''' Recursive step: strpath is the parent path without a trailing "\", and each entry is built
    ''' as strpath\oDir.Name\name. intLevel rises by one per level.
    ''' </summary>
    Private Function Recursive(ByVal oDir As System.IO.DirectoryInfo, ByVal intLevel As Integer, ByVal strpath As String)
        If Cancel = True Then
            OperationCancel.Enabled = True
            Exit Function
        End If
        Dim oFiles As System.IO.FileInfo()
        On Error Resume Next
        oFiles = oDir.GetFiles
        Dim intFilesIndx As Integer
        For intFilesIndx = 0 To oFiles.Length - 1
            If oFiles(intFilesIndx).LastAccessTime.Year = Yearnum Or oFiles(intFilesIndx).CreationTime.Year = Yearnum Or oFiles(intFilesIndx).LastWriteTime.Year = Yearnum Then
                InsertArrayElement(AssocFiles, AssocFiles.Length, strpath & "\" & oDir.Name & "\" & oFiles(intFilesIndx).Name)
            End If
            CurFile = CurFile + 1
            GetFilePercent(CurFile)
            Application.DoEvents()

        Next intFilesIndx
        Dim oDirs As System.IO.DirectoryInfo()
        oDirs = oDir.GetDirectories
        Dim intDirIndx As Integer
        For intDirIndx = 0 To oDirs.Length - 1
            If oDirs(intDirIndx).LastAccessTime.Year = Yearnum Or oDirs(intDirIndx).CreationTime.Year = Yearnum Or oDirs(intDirIndx).LastWriteTime.Year = Yearnum Then
                InsertArrayElement(AssocFiles, AssocFiles.Length, strpath & "\" & oDir.Name & "\" & oDirs(intDirIndx).Name & "\")

            End If
            ' Passes this folder's full path, without a trailing "\", as the parent for the next
            ' level down.
            Recursive(oDirs(intDirIndx), intLevel + 1, strpath & "\" & oDir.Name)

        Next intDirIndx


    End Function
    ''' <summary>
    ''' Clamps insertIndex to the range 0 to Length, grows the array by one, shifts elements from
    ''' insertIndex upward, and stores the value. ByRef is needed so the caller gets the array that
    ''' Array.Resize creates. For {a,b} at index 2, the shift loop runs from 1 to 2 with Step -1,
    ''' does nothing, and gives {a,b,x}.
    ''' </summary>
    Public Shared Sub InsertArrayElement(Of T)(ByRef sourceArray() As T, ByVal insertIndex As Integer, ByVal newValue As T)
        'Make sure index is within array.
        If (insertIndex < 0) Then
            insertIndex = 0
        End If
        If insertIndex > sourceArray.Length Then
            insertIndex = sourceArray.Length
        End If

        'Resize the array.
        Array.Resize(sourceArray, sourceArray.Length + 1)

        'Move the other array elements as necessary.
        For i As Integer = sourceArray.Length - 2 To insertIndex Step -1
            sourceArray(i + 1) = sourceArray(i)
        Next i

        'Add the new element to the array.
        sourceArray(insertIndex) = newValue
    End Sub

    ''' <summary>
    ''' Shows i as a percentage of MaxFiles, rounded to two places and capped at 100. For example,
    ''' 35000 of 140000 gives 25. Because MaxFiles is often an estimate, the cap keeps the bar in
    ''' range.
    ''' </summary>
    Public Sub GetFilePercent(ByVal i As Integer)
        Dim per As Decimal
        per = Math.Round((i / MaxFiles) * 100, 2)
        If per > 100 Then
            per = Math.Round(100, 2)
        End If
        ShowPercent.Text = per


    End Sub

    ''' <summary>
    ''' Opens an existing .lnk through the late-bound WScript.Shell COM object and returns its
    ''' target as an untyped value.
    ''' </summary>
    Public Function GetTargetPath(ByVal FileName As String)
        Dim ShellObj = CreateObject("WScript.Shell")
        Dim ShellLink = ShellObj.CreateShortcut(FileName)
        Dim ret = ShellLink.TargetPath                   'Gets the shortcut's entire target path.
        ShellLink.Save()                                         'Saves the shortcut to the specified path
        Return ret
    End Function

    ''' <summary>
    ''' Returns the file's length in bytes; FileInfo.Length throws if the file does not exist.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long

        ' Return size of file
        Dim MyFile As New System.IO.FileInfo(MyFilePath)
        Return MyFile.Length

    End Function

    ''' <summary>
    ''' Keeps asking until a name is given when none is set yet. ApplicationName starts as Nothing,
    ''' which VB compares equal to "", so the first prompt cannot be skipped. InputBox returns "" on
    ''' Cancel too, and when a name already exists that keeps the old name.
    ''' </summary>
    Sub GetAppName()
        Dim newName = InputBox("What is the name of the application you wish to capture?")
        If newName = "" And ApplicationName = "" Then
            MsgBox("Invalid Application Name")
            GetAppName()
            Exit Sub
        ElseIf newName = "" And ApplicationName <> "" Then
            Exit Sub
        End If
        ApplicationName = newName
        AppName.Text = ApplicationName
    End Sub

    ''' <summary>
    ''' Sets the labels and buttons for the current code. Codes 22, 31, 32 and 312 share the screens
    ''' of phases 2 and 3, and phase 5 also fills ActiveEXE. An unknown code changes nothing.
    ''' </summary>
    Sub LoadPhase()
        If CurrentPhase = 1 Then
            PhaseBack.Text = "Phase 1:"
            Explain1.Text = "This will backup all your current settings, get your computer ready to capture any changes with the next installed application and then reboot your machine."
            Explain2.Text = "Capture Application will come up again after the reboot at which time you can proceed to Phase 2."
            LabelPhase.Text = "Current Phase 1/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 1"
            Button2.Visible = True
        ElseIf CurrentPhase = 2 Or CurrentPhase = 22 Then
            CheckBox1.Visible = True
            Button2.Visible = False
            PhaseBack.Text = "Phase 2:"
            Explain1.Text = "This phase will take a snapshot of your registry and change your system date so we can easily see which files the application installed."
            Explain2.Text = "Once you click phase 2 you will eventually get a message box telling you when to install the application."
            LabelPhase.Text = "Current Phase 2/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 2"
        ElseIf CurrentPhase = 3 Or CurrentPhase = 31 Or CurrentPhase = 32 Or CurrentPhase = 312 Then
            CheckBox1.Visible = False
            PhaseBack.Text = "Phase 3:"
            Explain1.Text = "Once the application is done installing click on Phase 3. This will take another snapshot of your registry and scan your computer for changed files."
            Explain2.Text = "This may take awhile. After this is completed. Your settings will be restored and you may reboot if you wish."
            LabelPhase.Text = "Current Phase 3/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 3"
        ElseIf CurrentPhase = 4 Then
            PhaseBack.Text = "Phase 4:"
            Explain1.Text = "When you click phase 4 all the changed files will be backed up. This may take awhile and the progress bar may not move at times."
            Explain2.Text = ""
            LabelPhase.Text = "Current Phase 4/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 4"
            ButtonC.Enabled = False
            ButtonC.Visible = False
        ElseIf CurrentPhase = 5 Then
            PhaseBack.Text = "Phase 5: Select Exe to Run Application"
            Explain1.Text = ""
            Explain2.Text = ""
            LabelPhase.Text = "Current Phase 5/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 5"
            ButtonC.Enabled = False
            ButtonC.Visible = False
            PopulateActives(False)
        ElseIf CurrentPhase = 6 Then
            ActiveEXE.Visible = False
            MoreButton.Visible = False
            PhaseBack.Text = "Phase 6:"
            Explain1.Text = "The registry analyzation phase. This can take hours but you can leave it running the background."
            Explain2.Text = "This is the final step all temp files are cleared and the application is captured."
            LabelPhase.Text = "Current Phase 6/7:"
            Button1.Enabled = True
            Button1.Text = "Complete Phase 6"
            ButtonC.Enabled = False
            ButtonC.Visible = False
        ElseIf CurrentPhase = 7 Then
            ActiveEXE.Visible = False
            MoreButton.Visible = False
            PhaseBack.Text = "Advanced Users Only:"
            Explain1.Text = "Click on the Review button to review the copied files and registry entries. You can delete anything that isn't associated with the program."
            Explain2.Text = "Or you can exit and the capturing of the application will be complete"
            LabelPhase.Text = "Current Phase 7/7:"
            Button1.Visible = True
            Button1.Text = "Review"
            Button1.Enabled = True
            ButtonC.Enabled = False
            ButtonC.Visible = False
            Button12.Text = "Exit"

        End If

    End Sub

    ''' <summary>
    ''' Requires at least one checked entry, writes each one on its own line to
    ''' External\&lt;name&gt;.ini, and then saves code 6.
    ''' </summary>
    Private Sub Phase5()
        Button1.Enabled = False
        If ActiveEXE.CheckedItems.Count = 0 Then
            MsgBox("You must select at least one file that runs the program you installed, More if there is multipe programs in a suite package etc.")
            Button1.Enabled = True
            Exit Sub
        End If
        Dim file As System.IO.StreamWriter
        file = System.IO.File.CreateText("External\" + ApplicationName + ".ini")
        Dim item As Integer
        For item = 0 To ActiveEXE.CheckedItems.Count - 1
            file.WriteLine(ActiveEXE.CheckedItems(item))
        Next
        file.Close()

        CurrentPhase = 6
        Dim file1 As System.IO.StreamWriter
        file1 = System.IO.File.CreateText("CapApp.ini")
        file1.WriteLine(ApplicationName)
        file1.WriteLine(CurrentPhase)
        file1.Close()
        LoadPhase()
    End Sub

    ''' <summary>
    ''' ShowPercent's text carries progress from every loop. An empty value resets the bar;
    ''' otherwise the text is parsed as a Decimal and rounded to the nearest integer, with halves
    ''' going to the even value, so "12.5" gives 12 and "37.5" gives 38.
    ''' </summary>
    Private Sub ShowPercent_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPercent.TextChanged
        If ShowPercent.Text = "" Then
            ProgressBar1.Value = 0
            PercentLabel.Text = ""
        Else
            Dim perc As Decimal = ShowPercent.Text
            ProgressBar1.Value = Math.Round(perc, 0)
            PercentLabel.Text = "%"
        End If
    End Sub

    ''' <summary>
    ''' In phase 7 it exits. While a loop is Working, it only sets Cancel after the user confirms,
    ''' and the loop enables OperationCancel itself. Otherwise it enables the timer directly.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If CurrentPhase = 7 Then
            Application.Exit()
        ElseIf Working = True Then
            If MsgBox("Do you want to abort?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Cancel = True

            End If
        Else
            OperationCancel.Enabled = True
        End If
    End Sub

    Private Sub OperationCancel_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperationCancel.Tick
        ' Disabling the timer first makes each request show only one prompt.
        OperationCancel.Enabled = False
        If MsgBox("Do you want cancel installing this application altogether and restore your settings?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Before phase 4 (codes 1 to 3 and 31) the startup settings are still emptied, so they
            ' are restored. Codes 22, 32 and 312 skipped the backup, and from phase 4 on, Phase3
            ' has already restored them.
            If CurrentPhase < 4 Or CurrentPhase = 31 Then
                RestoreSettings()
            End If
            ClearSettings()
            Application.Exit()
        Else
            ' On "No", the progress display is cleared, Cancel is reset, and LoadPhase enables
            ' Button1 so the same phase can be run again.
            ShowPercent.Text = ""
            ShowStage.Text = ""
            Cancel = False
            LoadPhase()
        End If
    End Sub

    Private Sub ButtonC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonC.Click
        GetAppName()
    End Sub

    ''' <summary>
    ''' For each line of the post-install export missing from the pre-install export, it writes the
    ''' whole block around that line to External\&lt;name&gt;.reg. Blocks are delimited by blank
    ''' lines, and HKCU is done first, then HKLM, into the same file. ClearSettings then deletes
    ''' CapApp.ini, so code 7 is only shown, not saved, and the next start begins at phase 1.
    ''' </summary>
    Private Sub Phase6()
        Working = True
        Button1.Enabled = False
        ShowStage.Text = "Checking Registry 1/2 (Current User)"
        If IO.Directory.Exists("External") = False Then
            IO.Directory.CreateDirectory("External")
        End If

        Dim i, t As Integer
        Dim List As System.Collections.Generic.List(Of String)
        List = New System.Collections.Generic.List(Of String)
        Dim List2 As System.Collections.Generic.List(Of String)
        List2 = New System.Collections.Generic.List(Of String)
        List.AddRange(System.IO.File.ReadAllLines(PrePath))
        List2.AddRange(System.IO.File.ReadAllLines(PostPath))
        i = 0
        Dim file = System.IO.File.CreateText("External\" + ApplicationName + ".reg")
        file.WriteLine("Windows Registry Editor Version 5.00")
        While i < List2.Count
            If Cancel = True Then
                file.Close()
                OperationCancel.Enabled = True
                Exit Sub
            End If
            ' Contains scans the whole pre-install list for every line, so the time grows with the
            ' product of the two line counts.
            If List.Contains(List2(i)) = False Then
                t = i - 1
                Dim j = i + 1
                Do Until List2(t) = Nothing

                    t = t - 1
                Loop

                Do Until List2(j) = Nothing
                    j = j + 1

                Loop
                Do Until t > j
                    file.WriteLine(List2(t))
                    t = t + 1
                Loop
                i = j
            End If
            i = i + 1
            Dim percent As Decimal = Math.Round((i / List2.Count) * 100, 2)
            If percent > 100 Then
                percent = Math.Round(100, 2)
            End If
            ShowPercent.Text = percent
            Application.DoEvents()
        End While
        ShowPercent.Text = ""
        ShowStage.Text = ""

        ShowStage.Text = "Checking Registry 2/2 (Local Machine)"
        List.Clear()
        List2.Clear()
        i = 0
        List.AddRange(System.IO.File.ReadAllLines(PrePathLM))
        List2.AddRange(System.IO.File.ReadAllLines(PostPathLM))

        While i < List2.Count
            If Cancel = True Then
                file.Close()
                OperationCancel.Enabled = True
                Exit Sub
            End If
            ' Same block extraction as the first pass, applied to the HKLM exports.
            If List.Contains(List2(i)) = False Then
                t = i - 1
                Dim j = i + 1
                Do Until List2(t) = Nothing

                    t = t - 1
                Loop

                Do Until List2(j) = Nothing
                    j = j + 1

                Loop
                Do Until t > j
                    file.WriteLine(List2(t))
                    t = t + 1
                Loop
                i = j
            End If
            i = i + 1
            Dim percent As Decimal = Math.Round((i / List2.Count) * 100, 2)
            If percent > 100 Then
                percent = Math.Round(100, 2)
            End If
            ShowPercent.Text = percent
            Application.DoEvents()
        End While
        file.Close()
        ShowPercent.Text = ""
        ShowStage.Text = ""

        ClearSettings()
        CurrentPhase = 7
        LoadPhase()
        MsgBox("Registry Analyzation Complete, Program Successfully Captured!")
    End Sub

    ''' <summary>
    ''' Raises Counter.ini to Yearnum + 1 so the next capture matches a different year than the
    ''' files from this one. It then deletes the snapshots and progress files and the tool's Run
    ''' value. The counter write comes before On Error Resume Next, so a failure there is raised.
    ''' </summary>
    Sub ClearSettings()
        Dim file As System.IO.StreamWriter
        file = System.IO.File.CreateText("Counter.ini")
        file.WriteLine(Yearnum + 1)
        file.Close()
        On Error Resume Next
        System.IO.File.Delete(PrePath)
        System.IO.File.Delete(PostPath)
        System.IO.File.Delete(PrePathLM)
        System.IO.File.Delete(PostPathLM)
        System.IO.File.Delete("CapApp.ini")
        System.IO.File.Delete("CapturedFiles.txt")
        Dim myPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        Dim myKey As RegistryKey
        myKey = Registry.LocalMachine.OpenSubKey(myPath, True)
        myKey.DeleteValue("Capture Application")

    End Sub

    ''' <summary>
    ''' Appends the captured .exe paths to the shortcut targets already listed.
    ''' </summary>
    Private Sub MoreButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoreButton.Click
        MoreButton.Visible = False
        PopulateActives(True)
    End Sub

    ''' <summary>
    ''' Opens the generated .reg file in Notepad and the copied folder in Explorer for review. The
    ''' quotes keep paths with spaces as a single argument.
    ''' </summary>
    Private Sub Phase7()
        Dim p As System.Diagnostics.Process = New System.Diagnostics.Process()
        p.StartInfo.Arguments = """" + ExecuteDir + "\" + "External\" + ApplicationName + ".reg"""
        p.StartInfo.FileName = "notepad.exe"
        p.Start()

        Dim p1 As System.Diagnostics.Process = New System.Diagnostics.Process()
        p1.StartInfo.Arguments = """" + ExecuteDir + "\" + "External\" + ApplicationName + "\"""
        p1.StartInfo.FileName = "explorer.exe"
        p1.Start()
    End Sub

    ''' <summary>
    ''' Runs every 1000 ms while regedit writes the HKLM export. The export counts as finished once
    ''' it exists, is not empty and keeps its size between two ticks. Only PrePathLM is watched.
    ''' </summary>
    Private Sub BackComplete_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackComplete.Tick
        Dim BackupFile As New FileInfo(BackupPath)
        ' FileInfo.Length throws for a missing file, so a missing export counts as 0. For example,
        ' sizes 0, then 4000, then 4000 on three ticks finish on the third tick.
        Dim size = If(BackupFile.Exists, BackupFile.Length, 0)
        If size = BackupSize And size > 0 Then
            BackComplete.Enabled = False
            BackingUp = False
            ContinuePhase2()
        Else
            BackupSize = size
        End If
    End Sub

    ''' <summary>
    ''' Runs phase 1 without the startup backup. Phase1 then saves code 22 and goes straight to
    ''' phase 2 without a reboot.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SkipBackup = True
        Phase1()

    End Sub

    ''' <summary>
    ''' Shown only in phase 2. The flag is read when Phase2 exports and when ContinuePhase2 picks
    ''' the phase 3 code.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            AdvancedScan = True
        Else
            AdvancedScan = False
        End If
    End Sub

    ''' <summary>
    ''' The phase codes map to handlers the same way LoadPhase maps them to screens.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CurrentPhase = 1 Then
            Phase1()
        ElseIf CurrentPhase = 2 Or CurrentPhase = 22 Then
            Phase2()
        ElseIf CurrentPhase = 3 Or CurrentPhase = 31 Or CurrentPhase = 32 Or CurrentPhase = 312 Then
            Phase3()
        ElseIf CurrentPhase = 4 Then
            Phase4()
        ElseIf CurrentPhase = 5 Then
            Phase5()
        ElseIf CurrentPhase = 6 Then
            Phase6()
        ElseIf CurrentPhase = 7 Then
            Phase7()
        End If
    End Sub


End Class
