''' <summary>
''' Reads the settings of setup.ini, which lies beside the program.
''' </summary>
Module INI
    ''' <summary>
    ''' Returns the trimmed value of key in [section], or "" when the file, the section or the key
    ''' is missing. Section and key names match regardless of case.
    ''' </summary>
    Function Read(ByVal section As String, ByVal key As String) As String
        Dim ini_file As String = System.IO.Path.Combine(Application.StartupPath, "setup.ini")
        Dim in_section As Boolean = False
        If Not System.IO.File.Exists(ini_file) Then Return ""
        For Each line As String In System.IO.File.ReadAllLines(ini_file, System.Text.Encoding.UTF8)
            line = line.Trim
            If line.StartsWith("[") And line.EndsWith("]") Then
                in_section = String.Equals(line.Substring(1, line.Length - 2).Trim, section, StringComparison.OrdinalIgnoreCase)
            ElseIf in_section And line.Contains("=") Then
                If String.Equals(line.Substring(0, line.IndexOf("=")).Trim, key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(line.IndexOf("=") + 1).Trim
                End If
            End If
        Next line
        Return ""
    End Function
End Module
