Imports Microsoft.Win32

''' <summary>
''' Stand-in for Windows' regedit under Mono, on the registry Mono keeps. "/e file key" writes the
''' key and all its subkeys to file in regedit's format; "/s file" imports such a file.
''' </summary>
Module Regedit
    Private ReadOnly Hives() As RegistryKey = {Registry.CurrentUser, Registry.LocalMachine}

    Function Main(ByVal args() As String) As Integer
        If args.Length = 3 AndAlso args(0).ToLower() = "/e" Then
            ' A key that does not exist writes no file, as regedit does.
            Dim key = FindKey(args(2))
            If key Is Nothing Then
                Return 1
            End If
            Using file As New IO.StreamWriter(args(1), False, Text.Encoding.Unicode)
                file.WriteLine("Windows Registry Editor Version 5.00")
                file.WriteLine()
                Export(key, file)
            End Using
        ElseIf args.Length = 2 AndAlso args(0).ToLower() = "/s" Then
            If IO.File.Exists(args(1)) = False Then
                Console.Error.WriteLine("regedit: cannot import " & args(1) & ": no such file")
                Return 1
            End If
            Import(args(1))
        Else
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Mono drops the backslashes outside quotes from the arguments, so the key is the one whose
    ''' hive and subkey names, joined, give name.
    ''' </summary>
    Function FindKey(ByVal name As String) As RegistryKey
        name = name.Replace("\", "")
        For Each hive In Hives
            If name.StartsWith(hive.Name, StringComparison.OrdinalIgnoreCase) Then
                Return FindBelow(hive, name.Substring(hive.Name.Length))
            End If
        Next
        Return Nothing
    End Function

    Function FindBelow(ByVal key As RegistryKey, ByVal rest As String) As RegistryKey
        If rest = "" Then
            Return key
        End If
        ' Names can start alike (Run and RunOnce), so every subkey that fits is tried.
        For Each subName In key.GetSubKeyNames()
            If rest.StartsWith(subName, StringComparison.OrdinalIgnoreCase) Then
                Dim found = FindBelow(key.OpenSubKey(subName), rest.Substring(subName.Length))
                If found IsNot Nothing Then
                    Return found
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes "[key name]", one line a value, and a blank line, then the same for each subkey.
    ''' </summary>
    Sub Export(ByVal key As RegistryKey, ByVal file As IO.TextWriter)
        file.WriteLine("[" & key.Name & "]")
        For Each valueName In key.GetValueNames()
            file.WriteLine(If(valueName = "", "@", Quote(valueName)) & "=" & ValueText(key, valueName))
        Next
        file.WriteLine()
        For Each subName In key.GetSubKeyNames()
            Export(key.OpenSubKey(subName), file)
        Next
    End Sub

    Function Quote(ByVal text As String) As String
        Return """" & text.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    ''' <summary>
    ''' "text" for a string, dword:xxxxxxxx, and hex(kind):bytes for the other kinds (hex: for
    ''' binary).
    ''' </summary>
    Function ValueText(ByVal key As RegistryKey, ByVal name As String) As String
        Dim value = key.GetValue(name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames)
        Dim kind = key.GetValueKind(name)
        Dim data() As Byte
        Select Case kind
            Case RegistryValueKind.String
                Return Quote(value)
            Case RegistryValueKind.DWord
                Return "dword:" & CInt(value).ToString("x8")
            Case RegistryValueKind.QWord
                data = BitConverter.GetBytes(CLng(value))
            Case RegistryValueKind.ExpandString
                data = Text.Encoding.Unicode.GetBytes(value & vbNullChar)
            Case RegistryValueKind.MultiString
                data = Text.Encoding.Unicode.GetBytes(String.Join(vbNullChar, CType(value, String())) & vbNullChar & vbNullChar)
            Case Else
                kind = RegistryValueKind.Binary
                data = value
        End Select
        Dim hexKind = If(kind = RegistryValueKind.Binary, "hex:", "hex(" & Hex(kind).ToLower() & "):")
        Return hexKind & String.Join(",", data.Select(Function(b) b.ToString("x2")))
    End Function

    ''' <summary>
    ''' Makes each "[key name]" of the file and sets the values listed under it.
    ''' </summary>
    Sub Import(ByVal path As String)
        Dim key As RegistryKey = Nothing
        For Each line In IO.File.ReadAllLines(path)
            If line.StartsWith("[") And line.EndsWith("]") Then
                If key IsNot Nothing Then
                    key.Close()
                End If
                Dim name = line.Substring(1, line.Length - 2)
                Dim hive = Hives.First(Function(h) name.StartsWith(h.Name & "\", StringComparison.OrdinalIgnoreCase))
                key = hive.CreateSubKey(name.Substring(hive.Name.Length + 1))
            ElseIf key IsNot Nothing And (line.StartsWith("@=") Or line.StartsWith("""")) Then
                ' at ends on the "=" after the name.
                Dim valueName = ""
                Dim at = 1
                If line.StartsWith("""") Then
                    at = 0
                    valueName = Unquote(line, at)
                End If
                SetValue(key, valueName, line.Substring(at + 1))
            End If
        Next
        If key IsNot Nothing Then
            key.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the quoted text that starts at line(at), undoing Quote, and leaves at on the character
    ''' after the closing quote.
    ''' </summary>
    Function Unquote(ByVal line As String, ByRef at As Integer) As String
        Dim text As New Text.StringBuilder
        at += 1
        Do Until line(at) = """"
            If line(at) = "\" Then
                at += 1
            End If
            text.Append(line(at))
            at += 1
        Loop
        at += 1
        Return text.ToString()
    End Function

    Sub SetValue(ByVal key As RegistryKey, ByVal name As String, ByVal data As String)
        If data.StartsWith("""") Then
            key.SetValue(name, Unquote(data, 0), RegistryValueKind.String)
        ElseIf data.StartsWith("dword:") Then
            key.SetValue(name, Convert.ToInt32(data.Substring(6), 16), RegistryValueKind.DWord)
        ElseIf data.StartsWith("hex") Then
            Dim colon = data.IndexOf(":")
            Dim kind = RegistryValueKind.Binary
            If data(3) = "(" Then
                kind = Convert.ToInt32(data.Substring(4, colon - 5), 16)
            End If
            Dim bytes = data.Substring(colon + 1).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(b) Convert.ToByte(b, 16)).ToArray()
            Dim chars = Text.Encoding.Unicode.GetString(bytes).TrimEnd(vbNullChar)
            Select Case kind
                Case RegistryValueKind.QWord
                    key.SetValue(name, BitConverter.ToInt64(bytes, 0), kind)
                Case RegistryValueKind.ExpandString
                    key.SetValue(name, chars, kind)
                Case RegistryValueKind.MultiString
                    key.SetValue(name, chars.Split(vbNullChar), kind)
                Case Else
                    key.SetValue(name, bytes, RegistryValueKind.Binary)
            End Select
        End If
    End Sub
End Module
