Imports System.Reflection

''' <summary>
''' Starts the program as MyApplication joins it, in the runner's folder (the tests' own output
''' folder), and answers its message and input boxes in turn.
''' </summary>
Public Module Program
    Public Function Here(ByVal name As String) As String
        Return Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), name)
    End Function

    ''' <summary>
    ''' Closes the windows of an earlier test and leaves the folder as before a first start, with
    ''' the FileCount.ini that stubs/start.sh writes.
    ''' </summary>
    Public Sub Clean()
        For Each open In Application.OpenForms.Cast(Of Form)().ToList()
            open.Close()
        Next
        For Each name In {"CapApp.ini", "Register.ini", "Counter.ini", "CapturedFiles.txt", "CaptureApplication.chm"}
            File.Delete(Here(name))
        Next
        For Each name In {"Backup", "External", "C:"}
            If Directory.Exists(Here(name)) Then Directory.Delete(Here(name), True)
        Next
        File.WriteAllText(Here("FileCount.ini"), "1")
        Security.Loaded = False
    End Sub

    Public Function Start() As Form1
        Return MyApplication.ShowForm(MyApplication.MyForms.form1)
    End Function

    ''' <summary>
    ''' A first start in a clean folder, answering the notice and naming the capture "Notepad".
    ''' </summary>
    Public Function FirstStart() As Form1
        Clean()
        Dim form As Form1 = Nothing
        Answer(Sub() form = Start(), "OK", "Notepad")
        Return form
    End Function

    ''' <summary>
    ''' Imports the keys and values given, one line each, through the regedit stand-in.
    ''' </summary>
    Public Sub Import(ByVal ParamArray lines() As String)
        File.WriteAllLines(Here("Import.reg"), {"Windows Registry Editor Version 5.00", ""}.Concat(lines))
        Process.Start(Here("regedit.exe"), "/s Import.reg").WaitForExit()
    End Sub

    ''' <summary>
    ''' A later start, resuming the capture "Notepad" at phase, answering the notice.
    ''' </summary>
    Public Function StartAt(ByVal phase As String) As Form1
        File.WriteAllLines(Here("CapApp.ini"), {"Notepad", phase})
        Dim form As Form1 = Nothing
        Answer(Sub() form = Start(), "OK")
        Return form
    End Function

    Public Sub Press(ByVal form As Form, ByVal name As String)
        Dim found = form.Controls.Find(name, True)
        If found.Length = 0 Then
            CType(form.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(name).PerformClick()
        Else
            CType(found(0), Button).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Runs action, then waits until every answer is used. Each answer is the button to click in
    ''' the next box, or for an input box the text to enter. Returns the texts of the boxes.
    ''' </summary>
    Public Function Answer(ByVal action As Action, ByVal ParamArray answers() As String) As List(Of String)
        Dim texts As New List(Of String)
        Dim replies As New Queue(Of String)(answers)
        Dim ticker As New Timer With {.Interval = 50}
        AddHandler ticker.Tick,
            Sub()
                For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                    Dim message = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    texts.Add(If(message Is Nothing, box.Controls.OfType(Of Label)().First().Text, message.GetValue(box)))
                    Dim reply = If(replies.Count = 0, "", replies.Dequeue())
                    Dim input = box.Controls.OfType(Of TextBox)().FirstOrDefault()
                    If input IsNot Nothing Then
                        input.Text = reply
                        reply = "OK"
                    End If
                    Dim button = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = reply)
                    If button Is Nothing Then box.Close() Else button.PerformClick()
                Next
            End Sub
        ticker.Start()
        Try
            action()
            Dim deadline = DateTime.Now.AddSeconds(30)
            Do While replies.Count > 0 And DateTime.Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        Finally
            ticker.Dispose()
        End Try
        Assert.Empty(replies)
        Return texts
    End Function
End Module
