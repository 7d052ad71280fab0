''' <summary>
''' Stand-in for Windows' shutdown under Mono: it says that a restart was asked for, with its
''' arguments, and restarts nothing. Start the program again to go on, as the Run value would
''' after a reboot.
''' </summary>
Module Shutdown
    Sub Main(ByVal args() As String)
        Console.WriteLine("shutdown " & String.Join(" ", args) & ": a restart was asked for. Nothing is restarted here; start the program again to go on.")
    End Sub
End Module
