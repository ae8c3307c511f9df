''' <summary>
''' What a test needs of the device stand-in (stubs/device/setup.sh, run before the tests): the
''' log of the device programs that ran, and an answer to each modal message box that a command
''' shows (the button named, or the box's only button), keeping its caption and text.
''' </summary>
Friend Class Device
    Implements IDisposable

    Public Const Log As String = "/var/log/device.log"

    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly answer As String
    Private ReadOnly logStart As Long = New FileInfo(Log).Length
    Private WithEvents boxTimer As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal answer As String = "OK")
        Me.answer = answer
        boxTimer.Start()
    End Sub

    ''' <summary>The device programs started since this was made, waiting a little for them.</summary>
    Public Function Programs(ByVal expected As Integer) As String()
        Dim lines As String() = {}
        For i As Integer = 1 To 50
            Using f As New FileStream(Log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                f.Seek(logStart, SeekOrigin.Begin)
                lines = New StreamReader(f).ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            End Using
            If lines.Length >= expected Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return lines
    End Function

    Private Sub Answer_Box(ByVal sender As Object, ByVal e As EventArgs) Handles boxTimer.Tick
        For Each box As Form In Application.OpenForms
            If box.GetType().Name = "MessageBoxForm" Then
                Shown.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                Dim pressed As Button = Nothing
                For Each button As Control In box.Controls
                    If TypeOf button Is Button AndAlso (pressed Is Nothing OrElse button.Text.Replace("&", "") = answer) Then pressed = CType(button, Button)
                Next
                pressed.PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        boxTimer.Dispose()
    End Sub
End Class
