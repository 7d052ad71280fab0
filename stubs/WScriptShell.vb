Imports System.Runtime.InteropServices

''' <summary>
''' Stand-in for the COM class WScript.Shell, which Mono cannot make: CreateObject("WScript.Shell")
''' finds this class by its ProgId. Only CreateShortcut is here. Compiled into the program only
''' when not building on Windows.
''' </summary>
<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(ByVal path As String) As WshShortcut
        Return New WshShortcut(path)
    End Function
End Class

''' <summary>
''' A shortcut (.lnk) file in the Shell Link format: TargetPath is the local base path of its link
''' info, and Save writes the shortcut back to its file.
''' </summary>
Public Class WshShortcut
    Private Const HasLinkTargetIDList As Integer = &H1
    Private Const HasLinkInfo As Integer = &H2
    Private ReadOnly FullName As String
    Private ReadOnly Data() As Byte
    Public ReadOnly TargetPath As String = ""

    Public Sub New(ByVal path As String)
        FullName = path.Replace("\", IO.Path.DirectorySeparatorChar)
        If IO.File.Exists(FullName) = False Then
            ' A new shortcut: the 76-byte header alone, with the Shell Link class id.
            Data = New Byte(75) {}
            Data(0) = &H4C
            Guid.Parse("00021401-0000-0000-C000-000000000046").ToByteArray().CopyTo(Data, 4)
            Exit Sub
        End If
        Data = IO.File.ReadAllBytes(FullName)
        Dim flags = BitConverter.ToInt32(Data, &H14)
        Dim at = BitConverter.ToInt32(Data, 0)
        If (flags And HasLinkTargetIDList) <> 0 Then
            at += 2 + BitConverter.ToUInt16(Data, at)
        End If
        ' The link info holds the local base path when its first flag is set.
        If (flags And HasLinkInfo) <> 0 AndAlso (BitConverter.ToInt32(Data, at + 8) And 1) <> 0 Then
            Dim start = at + BitConverter.ToInt32(Data, at + 16)
            Dim ending = Array.IndexOf(Data, CByte(0), start)
            TargetPath = Text.Encoding.Default.GetString(Data, start, ending - start)
        End If
    End Sub

    Public Sub Save()
        IO.File.WriteAllBytes(FullName, Data)
    End Sub
End Class
