Imports RenneVan
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdFigures

'Job 2 (opening a project page, ProcessType 0) and job 5 (the view), and the rules they rest on.
Public Class ProjectPageTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own folder
    ''' from a fresh HostRun. Runs inside one test share it, which lets the INI test reopen the same
    ''' project with the same settings file.
    ''' </summary>
    Private ReadOnly Folder As String = New HostRun().Folder

    <Fact>
    Public Sub OpensThePageZoomedToFitWithItsPaperAtTheOrigin()
        ' The sample paper lies at 10,20, yet the log expects its insertion point at x 0 and the
        ' page boundary's y1 at 0.5. Opening therefore shifts the page to the origin, and the
        ' boundary becomes the work area's half-inch margin. ViewSize 11 is the paper's height,
        ' fitted to the view.
        Dim run As HostRun = New HostRun().Run("log LabelImagePaper.Text|log CheckBoxAreaWalls.Enabled|log CheckBoxAreaWalls.Checked|" &
            "log VDMain.BaseControl.ActiveDocument.ViewSize|log GLB_PaperObject.InsertionPoint.x|log GLB_PageBoundary.y1|close",
            "ProjectPath=" & Samples.WriteLetterProject(Folder), "PaperWidth=8.5", "PaperHeight=11")
        Assert.Contains("[Sub Startup]" & vbLf & "Start=1" & vbLf & "Completed=1", run.Results.Replace(vbCr, ""))
        Assert.Contains("LabelImagePaper.Text=Page Size: Letter (8.5 x 11)", run.Log)
        Assert.Contains("CheckBoxAreaWalls.Enabled=True", run.Log)
        Assert.Contains("CheckBoxAreaWalls.Checked=True", run.Log)
        ' The trailing line feed pins the exact value, so a longer number starting with 11 would
        ' not match.
        Assert.Contains("ViewSize=11" & vbLf, run.Log.Replace(vbCr, ""))
        Assert.Contains("GLB_PaperObject.InsertionPoint.x=0" & vbLf, run.Log.Replace(vbCr, ""))
        Assert.Contains("GLB_PageBoundary.y1=0.5" & vbLf, run.Log.Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub AProjectWithoutItsPaperOrMissingIsRefused()
        ' With_paper False leaves only PAPERWORKRECT_1, which the program refuses. The second run
        ' names a file that is never written.
        Dim run As HostRun = New HostRun().Run("", "ProjectPath=" & Samples.WriteLetterProject(Folder, False))
        Assert.Contains("Text=The paper object could not be found in the project file.", run.Results)
        Assert.Contains("Closing Completed=1", run.Results)
        run = New HostRun().Run("", "ProjectPath=" & Path.Combine(Folder, "none.vdml"))
        Assert.Contains("Text=The project specified could not be found.", run.Results)
    End Sub

    <Fact>
    Public Sub AreaCheckboxesFreezeTheirLayersAndComeBackFromTheIniFile()
        Dim project As String = Samples.WriteLetterProject(Folder)
        Dim ini As String = "INIPath=" & Path.Combine(Folder, "settings.ini")
        Dim before As String = Path.Combine(Folder, "before.png"), after As String = Path.Combine(Folder, "after.png")
        ' Before and after snapshots must differ, so freezing WALLS_1 has to change what is drawn:
        ' its red line disappears. The second run reads the same INI, so the unchecked box and the
        ' frozen layer are restored while the drawing area stays on.
        Dim run As HostRun = New HostRun().Run("snap VDMain.BaseControl " & before & "|set CheckBoxAreaWalls.Checked=False|" &
            "log VDMain.BaseControl.ActiveDocument.Layers.FindName(WALLS_1).Frozen|snap VDMain.BaseControl " & after & "|close", "ProjectPath=" & project, ini)
        Assert.Contains("FindName(WALLS_1).Frozen=True", run.Log)
        Assert.NotEqual(File.ReadAllBytes(before), File.ReadAllBytes(after))
        run = New HostRun().Run("log CheckBoxAreaWalls.Checked|log CheckBoxAreaDrawing.Checked|log VDMain.BaseControl.ActiveDocument.Layers.FindName(WALLS_1).Frozen|close", "ProjectPath=" & project, ini)
        Assert.Contains("CheckBoxAreaWalls.Checked=False", run.Log)
        Assert.Contains("CheckBoxAreaDrawing.Checked=True", run.Log)
        Assert.Contains("FindName(WALLS_1).Frozen=True", run.Log)
    End Sub

    <Fact>
    Public Sub ZoomButtonsAndTheWheelChangeTheView()
        Dim run As HostRun = New HostRun().Run("click ToolStripButtonZoomIn|log VDMain.BaseControl.ActiveDocument.ViewSize|" &
            "click ToolStripButtonZoomOut|click ToolStripButtonZoomOut|log VDMain.BaseControl.ActiveDocument.ViewSize|" &
            "click ToolStripButtonZoomFit|log VDMain.BaseControl.ActiveDocument.ViewSize|wheel VDMain.BaseControl 120|" &
            "log VDMain.BaseControl.ActiveDocument.ViewSize|set VDMain.BaseControl.ActiveDocument.ViewSize=0.3|click ToolStripButtonZoomOut|" &
            "log VDMain.BaseControl.ActiveDocument.ViewSize|close", "ProjectPath=" & Samples.WriteLetterProject(Folder), "MouseWheelDirection=-1")
        ' Every log line is parsed as a number, so this relies on the run logging only the five
        ' ViewSize lines. Trace: zoom in gives 11/1.2; two zoom outs give 11/1.2*1.2*1.2 = 11*1.2;
        ' fit gives 11 again. The wheel with MouseWheelDirection -1 gives 11/1.2. Zoom out from
        ' 0.3 gives 0.36.
        Dim sizes() As Double = run.Log.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) Double.Parse(l.Substring(l.IndexOf("="c) + 1), Globalization.CultureInfo.InvariantCulture)).ToArray
        'Zoom out also works from zoom in's floor of 0.3.
        Assert.Equal({11 / 1.2, 11 * 1.2, 11, 11 / 1.2, 0.36}, sizes, New Near)
    End Sub

    'The program's own rules, in this process: the default FrmMain's drawing holds the project.
    Private Function OpenProject(Optional ByVal with_paper As Boolean = True) As VectorDraw.Professional.vdObjects.vdDocument
        ' This uses the default FrmMain instance inside the test process, not a launched program,
        ' so state persists between tests in this class. GLB_PageId is set to "1" because page 1
        ' is the only page the sample holds.
        Dim doc As VectorDraw.Professional.vdObjects.vdDocument = Global.RenneVan.My.MyProject.Forms.FrmMain.VDMain.BaseControl.ActiveDocument
        doc.Open(Samples.WriteLetterProject(Folder, with_paper))
        Declare_Module.GLB_PageId = "1"
        Return doc
    End Function

    <Fact>
    Public Sub GetPaperObjectTellsThePaperFromTheWorkAreaByLabel()
        OpenProject()
        ' The second argument True picks the work area by its PAPERWORKRECT label instead of
        ' PAPER. Page 2 has neither, and once the paper is left out, page 1 yields Nothing even
        ' though its work area remains.
        Assert.Equal("PAPER_1", Module1.GetPaperObject("1").Label)
        Assert.Equal("PAPERWORKRECT_1", Module1.GetPaperObject("1", True).Label)
        Assert.Null(Module1.GetPaperObject("2"))
        OpenProject(False)
        Assert.Null(Module1.GetPaperObject("1"))
    End Sub

    <Fact>
    Public Sub GetBackgroundImageInsertFindsThePagesInsertOnItsLayer()
        Dim doc As VectorDraw.Professional.vdObjects.vdDocument = OpenProject()
        ' CreateLayers runs first so that FindName("BACKGROUNDIMAGE") finds a layer to assign.
        ' Page 2's insert is added first and OTHER_1 also ends in _1, so the result depends on the
        ' full label, not on order or suffix.
        Module1.CreateLayers()
        Dim block As New VectorDraw.Professional.vdPrimaries.vdBlock
        doc.Blocks.Add(block)
        For Each label As String In {"BACKGROUNDIMAGE_2", "BACKGROUNDIMAGE_1", "OTHER_1"}
            Dim insert As New vdInsert(doc, block, New gPoint(0, 0), 0, 1, 1, 1) With {.Label = label, .Layer = doc.Layers.FindName("BACKGROUNDIMAGE")}
            doc.ActiveLayOut.Entities.AddItem(insert)
        Next
        Assert.Equal("BACKGROUNDIMAGE_1", Module1.GetBackgroundImageInsert(Global.RenneVan.My.MyProject.Forms.FrmMain.VDMain.BaseControl, "1").Label)
        Assert.Null(Module1.GetBackgroundImageInsert(Global.RenneVan.My.MyProject.Forms.FrmMain.VDMain.BaseControl, "3"))
    End Sub

    <Fact>
    Public Sub GetVDRectRectangularCornersTurnsTheCornersWithTheRect()
        ' Worked case: the corner at (1,2) with width 4 turned a quarter. The width then runs up
        ' to (1,6), the height of 3 runs left to (-2,6), and the last corner is back down at
        ' (-2,2).
        Dim rect As New vdRect(OpenProject(), New gPoint(1, 2), 4, 3, Math.PI / 2)
        Dim corners As Vertexes = Module1.GetVDRectRectangularCorners(rect)
        Dim expected(,) As Double = {{1, 2}, {1, 6}, {-2, 6}, {-2, 2}}
        For i As Integer = 0 To 3
            Assert.Equal(expected(i, 0), corners(i).x, 6)
            Assert.Equal(expected(i, 1), corners(i).y, 6)
        Next
    End Sub

    <Fact>
    Public Sub CreateLayersFreezesThePagesAreasAndLocksItsPaper()
        ' POWER_1 is not in the sample file, so CreateLayers must create it frozen. The paper
        ' layer stays locked but visible, and the active layer is left at "0".
        Dim doc As VectorDraw.Professional.vdObjects.vdDocument = OpenProject()
        Module1.CreateLayers()
        Assert.True(doc.Layers.FindName("FLOORPLAN_PAPER_1").Lock)
        Assert.False(doc.Layers.FindName("FLOORPLAN_PAPER_1").Frozen)
        Assert.True(doc.Layers.FindName("POWER_1").Frozen)
        Assert.True(doc.Layers.FindName("BACKGROUNDIMAGE").Lock)
        Assert.Equal("0", doc.ActiveLayer.Name)
    End Sub

End Class
