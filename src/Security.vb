''' <summary>
''' The trial count and the registration, kept in Register.ini in the program folder: the number
''' of runs, then the registered name and key.
''' </summary>
Public Module Security
    Public Loaded As Boolean = False
    Private Const MaxRuns As Integer = 50
    Private Const RegFile As String = "Register.ini"

    ''' <summary>
    ''' Makes Register.ini with no runs counted when it is missing.
    ''' </summary>
    Public Sub FileInfo()
        If IO.File.Exists(RegFile) = False Then
            IO.File.WriteAllLines(RegFile, New String() {"0", "", ""})
        End If
    End Sub

    Private Function ReadLines() As String()
        Dim lines = IO.File.ReadAllLines(RegFile)
        ReDim Preserve lines(2)
        Return lines
    End Function

    ''' <summary>
    ''' The registered name when the stored key is accepted, else "die" once the trial runs are
    ''' used, else "False".
    ''' </summary>
    Public Function CheckReg() As String
        Dim lines = ReadLines()
        If lines(1) <> "" AndAlso KeyCheck.IsValidKey(lines(1), lines(2)) Then
            Return lines(1)
        End If
        If Val(lines(0)) >= MaxRuns Then
            Return "die"
        End If
        Return "False"
    End Function

    ''' <summary>
    ''' Counts one run.
    ''' </summary>
    Public Sub Times()
        Dim lines = ReadLines()
        lines(0) = Val(lines(0)) + 1
        IO.File.WriteAllLines(RegFile, lines)
    End Sub

    Public Function GetInfo() As String
        Return ReadLines()(1)
    End Function

    ''' <summary>
    ''' Stores a name and key that the key check accepted.
    ''' </summary>
    Public Sub SaveReg(ByVal name As String, ByVal key As String)
        Dim lines = ReadLines()
        lines(1) = name
        lines(2) = key
        IO.File.WriteAllLines(RegFile, lines)
    End Sub
End Module
