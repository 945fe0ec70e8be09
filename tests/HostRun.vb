''' <summary>
''' Runs the program in a child process, as the parent program starts it: through the test host
''' (behind the unlock flag) or, with unlocked False, the program itself. Each run gets its own
''' folder with the results file, the INI file, the tiles folder and the host's log.
''' </summary>
Public Class HostRun

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "rv_" & Guid.NewGuid.ToString("N"))
    Public ExitCode As Integer
    Public Log As String = ""

    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public ReadOnly Property ResultsPath As String
        Get
            Return Path.Combine(Folder, "results.ini")
        End Get
    End Property

    Public ReadOnly Property Results As String
        Get
            Return If(File.Exists(ResultsPath), File.ReadAllText(ResultsPath), "")
        End Get
    End Property

    Public ReadOnly Property TilesPath As String
        Get
            Return Path.Combine(Folder, "tiles")
        End Get
    End Property

    'Runs the test host with the steps and waits for it to close.
    Public Function Run(ByVal steps As String, ParamArray extra() As String) As HostRun
        Using p As Process = Launch("TestHost.exe", steps, extra)
            If Not p.WaitForExit(90000) Then
                p.Kill()
                Throw New TimeoutException("The program did not close: " & ReadLog())
            End If
            ExitCode = p.ExitCode
        End Using
        Log = ReadLog()
        Return Me
    End Function

    'Starts the program (or the host) with the parameters every run needs; extra ones (Name=Value) come after them and win.
    Public Function Launch(ByVal exe_name As String, ByVal steps As String, ParamArray extra() As String) As Process
        Dim args As New List(Of String) From {
            "AppProcessName=DEBUG", "AppResultsFilePath=" & ResultsPath, "PageId=1", "ShowErrors=1", "ProcessType=0",
            "INIPath=" & Path.Combine(Folder, "settings.ini"), "TilesBasePath=" & TilesPath, "EditingTileDPI=96",
            "FinalTileDPI=200", "TileSize=500", "TileJPGQuality=80", "TestLog=" & Path.Combine(Folder, "host.log"), "TestSteps=" & steps}
        args.AddRange(extra)
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(GetType(HostRun).Assembly.Location), exe_name) & """ " &
                                         String.Join(" ", args.Select(Function(a) """" & a.Replace("""", "\""") & """"))) With {.UseShellExecute = False}
        Return Process.Start(info)
    End Function

    Private Function ReadLog() As String
        Dim log_path As String = Path.Combine(Folder, "host.log")
        Return If(File.Exists(log_path), File.ReadAllText(log_path), "")
    End Function

End Class

'Doubles equal to within a millionth.
Public Class Near
    Implements IEqualityComparer(Of Double)
    Public Overloads Function Equals(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
        Return Math.Abs(x - y) < 0.000001
    End Function
    Public Overloads Function GetHashCode(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
        Return 0
    End Function
End Class
