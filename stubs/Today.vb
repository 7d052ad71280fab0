''' <summary>
''' Stand-in for the system date under Mono, where Microsoft.VisualBasic's Today setter throws. It
''' keeps the date it is given as the program's clock and gives it back; the machine's clock stays
''' as it is. Compiled into the program only when not building on Windows.
''' </summary>
Public Module SystemClock
    Private ProgramDate As Date

    Public Property Today As Date
        Get
            If ProgramDate = Nothing Then
                Return DateAndTime.Today
            End If
            Return ProgramDate
        End Get
        Set(ByVal value As Date)
            ProgramDate = value
        End Set
    End Property
End Module
