''' <summary>
''' A program started as its own process on the test's display, for the jobs that end the process
''' or read its command line; xdotool finds, measures and clicks its windows.
''' </summary>
Public Class Child
    Implements IDisposable

    Public ReadOnly Proc As Process

    Public Sub New(ByVal sRuntime As String, ByVal sExe As String, ByVal sArgs As String, ByVal sConfigHome As String)
        Dim psi As New ProcessStartInfo(sRuntime, """" & sExe & """ " & sArgs) With {.UseShellExecute = False}
        psi.EnvironmentVariables("XDG_CONFIG_HOME") = sConfigHome
        Proc = Process.Start(psi)
    End Sub

    ''' <summary>The id of the first window whose title matches the pattern, waiting up to 20 seconds.</summary>
    Public Shared Function Window(ByVal sPattern As String) As String
        Dim sId As String = Xdo("search --sync --onlyvisible --name """ & sPattern & """").Trim
        Return sId.Split(ControlChars.Lf).First
    End Function

    Public Shared Function Size(ByVal sWindow As String) As Drawing.Size
        Dim shell As Dictionary(Of String, String) = Xdo("getwindowgeometry --shell " & sWindow).Split(ControlChars.Lf).Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0), Function(l) l.Split("="c)(1))
        Return New Drawing.Size(CInt(shell("WIDTH")), CInt(shell("HEIGHT")))
    End Function

    ''' <summary>The running processes with their command lines, arguments separated by NUL.</summary>
    Public Shared Function Commands() As IEnumerable(Of KeyValuePair(Of Process, String))
        Return Process.GetProcesses.Where(Function(p) File.Exists("/proc/" & p.Id & "/cmdline")).Select(Function(p) New KeyValuePair(Of Process, String)(p, File.ReadAllText("/proc/" & p.Id & "/cmdline"))).ToList
    End Function

    ''' <summary>Makes sFile a program that writes the arguments it is started with to the file it returns.</summary>
    Public Shared Function Recorder(ByVal sFile As String) As String
        File.WriteAllText(sFile, "#!/bin/sh" & vbLf & "echo ""$@"" > ""$0.args""" & vbLf)
        Run("chmod", "+x " & sFile)
        Return sFile & ".args"
    End Function

    ''' <summary>What a Recorder wrote, waiting up to 5 seconds for it.</summary>
    Public Shared Function Recorded(ByVal sArgs As String) As String
        For i As Integer = 1 To 50
            If File.Exists(sArgs) AndAlso File.ReadAllText(sArgs) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(sArgs).Trim
    End Function

    Public Shared Sub Click(ByVal sWindow As String, ByVal x As Integer, ByVal y As Integer)
        Xdo("mousemove --window " & sWindow & " " & x & " " & y)
        Threading.Thread.Sleep(300)
        Xdo("click 1")
        Threading.Thread.Sleep(700)
    End Sub

    Public Shared Sub Resize(ByVal sWindow As String, ByVal nWidth As Integer, ByVal nHeight As Integer)
        Xdo("windowsize " & sWindow & " " & nWidth & " " & nHeight)
        Threading.Thread.Sleep(1000)
    End Sub

    Public Shared Sub Press(ByVal sWindow As String, ByVal sKey As String)
        Xdo("windowfocus --sync " & sWindow)
        Xdo("key --window " & sWindow & " " & sKey)
        Threading.Thread.Sleep(700)
    End Sub

    ''' <summary>The colour of one pixel of the window, as ImageMagick names it.</summary>
    Public Shared Function Pixel(ByVal sWindow As String, ByVal x As Integer, ByVal y As Integer) As String
        Dim sShot As String = Path.GetTempFileName & ".png"
        Threading.Thread.Sleep(500)
        Run("import", "-window " & sWindow & " " & sShot)
        Return Run("convert", sShot & " -format %[pixel:p{" & x & "," & y & "}] info:").Trim
    End Function

    Public Function Ended(ByVal nSeconds As Integer) As Boolean
        Return Proc.WaitForExit(nSeconds * 1000)
    End Function

    Private Shared Function Xdo(ByVal sArgs As String) As String
        Return Run("timeout", "20 xdotool " & sArgs)
    End Function

    Private Shared Function Run(ByVal sFile As String, ByVal sArgs As String) As String
        Dim psi As New ProcessStartInfo(sFile, sArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim sOut As String = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            Return sOut
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Proc.HasExited Then Proc.Kill() : Proc.WaitForExit()
    End Sub

End Class
