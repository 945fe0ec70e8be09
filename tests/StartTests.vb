'Job 1 (the start) and job 11 (auto shutdown), as the parent program starts the program.
Public Class StartTests

    <Fact>
    Public Sub LicenceCheckRefusesAndTheResultsFileGetsNothing()
        Dim run As New HostRun
        ' With no arguments, the licence check shows its message. Xdotool waits for that exact
        ' window title and presses Return. Afterwards, nothing may be written to the results file
        ' and no tiles folder may exist.
        Using p As Process = run.Launch("RenneVan.exe", "")
            'The message box is the window named "PDF Error"; Return dismisses it and the program closes.
            Using xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name ""^PDF Error$"" key --delay 200 Return") With {.UseShellExecute = False})
                Assert.True(xdotool.WaitForExit(60000), "No ""PDF Error"" window was shown.")
            End Using
            Assert.True(p.WaitForExit(30000), "The program did not close after the message.")
        End Using
        Assert.Equal("", run.Results)
        Assert.False(Directory.Exists(run.TilesPath))
    End Sub

    <Fact>
    Public Sub MainCompletesBehindTheCheck()
        ' FinalTileDPI 72 shows as Low and 600 as Extra High. Main must also create page 1's
        ' Editing, Final and Temp tile folders.
        Dim run As HostRun = New HostRun().Run("log Form.Text|log ComboBoxExportDPI.Text|log LabelEditingResolution.Text|close", "ProcessType=2", "FinalTileDPI=72")
        Assert.Contains("[Sub Main]" & vbLf & "Start=1" & vbLf & "Completed=1", run.Results.Replace(vbCr, ""))
        Assert.Contains("Load Completed=1", run.Results)
        Assert.Contains("Closing Completed=1", run.Results)
        Assert.Contains("Form.Text=New Project From PDF", run.Log)
        Assert.Contains("ComboBoxExportDPI.Text=Low", run.Log)
        Assert.Contains("LabelEditingResolution.Text=96 (Low)", run.Log)
        For Each folder As String In {"1", "1/Editing", "1/Final", "1/Temp"}
            Assert.True(Directory.Exists(Path.Combine(run.TilesPath, folder)), folder)
        Next
        Assert.Contains("ComboBoxExportDPI.Text=Extra High", New HostRun().Run("log ComboBoxExportDPI.Text|close", "ProcessType=2", "FinalTileDPI=600").Log)
    End Sub

    <Fact>
    Public Sub ChecksStopTheStartWithTheCaptionOfTheProcessType()
        Dim captions() As String = {"Background Image Editor", "New Page From PDF", "New Project From PDF", "Converting Older Project File"}
        For process_type As Integer = 0 To 3
            ' TileSize 0 fails in each of the four process types. The message box caption is that
            ' process type's title followed by " Error", and the start section never completes.
            Dim run As HostRun = New HostRun().Run("", "ProcessType=" & process_type, "TileSize=0")
            Assert.Contains("MSGBOX|" & captions(process_type) & " Error|Invalid tile size.", run.Log)
            Assert.DoesNotContain("Start=1" & vbLf & "Completed=1", run.Results.Replace(vbCr, ""))
        Next
        ' With no ProcessType given, the caption is the type 0 title.
        Dim dpi_run As HostRun = New HostRun().Run("", "EditingTileDPI=0")
        Assert.Contains("MSGBOX|Background Image Editor Error|Invalid editing DPI.", dpi_run.Log)
        Assert.DoesNotContain("Start=1" & vbLf & "Completed=1", dpi_run.Results.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub ShowParamsListsTheValuesReceived()
        ' TileSize 500 is listed although this run does not pass it.
        Dim run As HostRun = New HostRun().Run("", "ShowParams=1", "DataGUID={0F8FAD5B-D9CB-469F-A165-70867728950E}", "SourceImageScale=1.5")
        Assert.Contains("ProcessType: 0", run.Log)
        Assert.Contains("DataGUID: {0F8FAD5B-D9CB-469F-A165-70867728950E}", run.Log)
        Assert.Contains("SourceImageScale: 1.5", run.Log)
        Assert.Contains("TileSize: 500", run.Log)
    End Sub

    <Fact>
    Public Sub StartUpWithoutAProjectPathWritesTheErrorAndCloses()
        ' Without a ProjectPath, the error goes to the results file, the form still closes, and
        ' Startup never reaches Completed.
        Dim run As HostRun = New HostRun().Run("")
        Assert.Contains("[ERROR]" & vbLf & "Text=A project path was not specified.", run.Results.Replace(vbCr, ""))
        Assert.Contains("Closing Completed=1", run.Results)
        Assert.DoesNotContain("[Sub Startup]" & vbLf & "Start=1" & vbLf & "Completed", run.Results.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub AutoShutdownFollowsTheParentProcess()
        Dim run As New HostRun
        ' A copy of /bin/sleep under a random name gives a parent process whose name nothing else
        ' uses. Sleeping for 120 seconds outlasts the checks, so the program must keep running
        ' until the copy is killed, then close within 15 seconds.
        Dim parent_name As String = "rv" & Guid.NewGuid.ToString("N").Substring(0, 8)
        File.Copy("/bin/sleep", Path.Combine(run.Folder, parent_name))
        Using parent As Process = Process.Start(Path.Combine(run.Folder, parent_name), "120"),
              p As Process = run.Launch("TestHost.exe", "", "AppProcessName=" & parent_name, "ProcessType=2")
            Assert.False(p.WaitForExit(8000), "The program closed while its parent was running.")
            parent.Kill()
            Assert.True(p.WaitForExit(15000), "The program stayed open after its parent ended.")
        End Using
        ' Without AppProcessName, the program must not close on its own.
        Using p As Process = New HostRun().Launch("TestHost.exe", "", "ProcessType=2")
            Assert.False(p.WaitForExit(8000), "AppProcessName=DEBUG closed the program.")
            p.Kill()
        End Using
    End Sub

End Class
