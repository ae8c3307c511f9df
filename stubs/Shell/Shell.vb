' Stand-in for Visual Basic's Shell, which under Mono refuses the device's backslash paths:
' starts the named program with its arguments through Process.Start, waiting when asked.
Module ShellStandIn

    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, _
                          Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim program As String = PathName
        Dim arguments As String = ""
        Dim split As Integer = PathName.IndexOf(" "c)
        If PathName.StartsWith(Chr(34)) Then
            split = PathName.IndexOf(Chr(34), 1)
            program = PathName.Substring(1, split - 1)
            split += 1
        ElseIf split >= 0 Then
            program = PathName.Substring(0, split)
        End If
        If split >= 0 AndAlso split < PathName.Length Then arguments = PathName.Substring(split).Trim()

        Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(program, arguments)
        If Wait Then
            If started.WaitForExit(Timeout) Then Return 0
        End If
        Return started.Id
    End Function

End Module
