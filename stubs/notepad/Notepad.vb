''' <summary>
''' Stand-in for Windows' notepad under Mono: shows the file it is given in a window, read-only.
''' </summary>
Module Notepad
    Sub Main(ByVal args() As String)
        Dim path = String.Join(" ", args)
        Dim window As New Form With {.Text = path & " - Notepad", .Width = 640, .Height = 480}
        window.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False,
            .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = IO.File.ReadAllText(path)})
        Application.Run(window)
    End Sub
End Module
