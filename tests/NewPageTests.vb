Imports RenneVan

'Job 7 (a new page from a PDF, ProcessType 1) and job 8 (a new project from a PDF, ProcessType 2),
'and the rules they rest on.
Public Class NewPageTests

    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets a fresh temporary folder
    ''' from a HostRun that is never run. The runs below keep their own folders. Only what is passed
    ''' in by path lands here: the PDFs, INI, data file and tiles base.
    ''' </summary>
    Private ReadOnly Folder As String = New HostRun().Folder
    ''' <summary>
    ''' These are the steps of one PDF import. {0} is the file for the dialog, the wait gives the
    ''' dialog time before OK, and the trailing bar lets more steps be appended directly.
    ''' </summary>
    Private Const Import As String = "click ButtonImageBrowse|file {0}|wait 500|click ButtonOk|"
    Private Const Fractions As String = "MeasurementDisplayFormatFraction=1"

    ''' <summary>
    ''' Writes a one-page 612 x 792 point (8.5 x 11 inch) PDF turned by the given rotation. The
    ''' rotation is in the file name, so Pdf(0) and Pdf(90) can sit side by side in the folder.
    ''' </summary>
    Private Function Pdf(ByVal rotation As Integer) As String
        Return Samples.WritePdf(Folder, "page" & rotation & ".pdf", {{612, 792, rotation}})
    End Function

    'The log without the lines of the "call" steps that move the focus.
    Private Function Lines(ByVal run As HostRun) As String
        ' Carriage returns are dropped and the joined text ends in a line feed, so a check written
        ' as value & vbLf also matches the last line. Dropping the focus lines makes log lines
        ' from either side of a call step adjacent.
        Return String.Join(vbLf, run.Log.Replace(vbCr, "").Split(vbLf).Where(Function(l) Not l.Contains(".Focus returned "))) & vbLf
    End Function

    <Fact>
    Public Sub NewPageMakesThePaperFromThePageAndWritesTheDataFile()
        ' Both runs in this test get the same INI path, so the second run starts with what the
        ' first one saved.
        Dim ini As String = "INIPath=" & Path.Combine(Folder, "settings.ini")
        Dim data_path As String = Path.Combine(Folder, "data.txt")
        'A page turned 90 degrees gives an 11 x 8.5 paper, kept upright as 8.5 x 11 in landscape.
        Dim run As HostRun = New HostRun().Run(String.Format(Import, Pdf(90)) & "log GLB_PaperObject.Width|log GLB_PaperOrientation|" &
            "call txtMarginHorizontal.Focus|set txtMarginHorizontal.Text=2 Inches|call txtMarginVertical.Focus|set txtMarginVertical.Text=25.4 mm|" &
            "call TxtPageName.Focus|log txtMarginVertical.Text|log GLB_PaperWorkAreaObject.Width|log GLB_PaperWorkAreaObject.Height|" &
            "set TxtPageName.Text=Plan A|set ComboBoxScaleRatio.SelectedIndex=4|log TextEditScaleRatioRight.Text|log TextEditScaleRatioRight.Enabled|" &
            "set ComboBoxScaleRatio.SelectedIndex=12|call TextEditScaleRatioRight.Focus|set TextEditScaleRatioRight.Text=150|call TxtPageName.Focus|click ButtonOk",
            "ProcessType=1", "PageId=7", ini, "ReturnDataFilePath=" & data_path)
        ' The 90-degree page reports an 11 inch width, and 25.4 mm shows back as 1 inch. The work
        ' area is 11 - 2 x 2 = 7 by 8.5 - 2 x 1 = 6.5. Entry 4 of the scale list gives 48 and
        ' leaves the right-hand box disabled.
        For Each line As String In {"GLB_PaperObject.Width=11", "GLB_PaperOrientation=PaperOrientationLandscape", "txtMarginVertical.Text=1""",
                                    "GLB_PaperWorkAreaObject.Width=7", "GLB_PaperWorkAreaObject.Height=6.5", "TextEditScaleRatioRight.Text=48", "TextEditScaleRatioRight.Enabled=False"}
            Assert.Contains(line & vbLf, Lines(run))
        Next
        ' No message box was shown anywhere in the run.
        Assert.DoesNotContain("MSGBOX", run.Log)
        Dim tiles_dat As String = Path.Combine(run.TilesPath, "7", "7_Tiles.dat")
        ' The data file's lines, joined with bars, hold the upright 8.5 x 11 paper, orientation 1,
        ' the 2 inch side margins, the 1 inch top and bottom margins and the custom ratio of 150.
        ' Its DataGUID must equal the second line of the page's tiles data file.
        Assert.Equal("PageId:7|PageName:Plan A|PaperWidth:8.5|PaperHeight:11|PaperOrientation:1|PaperMarginLeft:2|PaperMarginRight:2|PaperMarginTop:1|" &
                     "PaperMarginBottom:1|ScaleRatioRight:150|DataGUID:" & File.ReadAllLines(tiles_dat)(1), String.Join("|", File.ReadAllLines(data_path)))
        ' The final tiles are built in the folder named by the page id.
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(run.TilesPath, "7", "Final"), "7_*_Tile.jpg"))

        'The margins and the custom scale ratio come back at the next start; a data file that cannot be written gives the
        'controls back; closing without OK asks first.
        run = New HostRun().Run(String.Format(Import, Pdf(0)) & "log txtMarginHorizontal.Text|log ComboBoxScaleRatio.Text|log TextEditScaleRatioRight.Text|" &
            "click ButtonOk|log PanelProperties1.Enabled|log PanelProperties7.Enabled|answer No|close|log Form.Text|close", "ProcessType=1", ini,
            "ReturnDataFilePath=" & Path.Combine(Folder, "none", "data.txt"))
        ' The second run reads back the 2 inch margin and the custom ratio of 150. A data file
        ' path in a missing folder makes OK fail and re-enables both panels. Answering No to the
        ' cancel question leaves the form open.
        For Each line As String In {"txtMarginHorizontal.Text=2""", "ComboBoxScaleRatio.Text=Custom Scale Ratio", "TextEditScaleRatioRight.Text=150",
                                    "PanelProperties1.Enabled=True" & vbLf & "PanelProperties7.Enabled=True",
                                    "MSGBOX|Cancel New Page|Do you wish to cancel the new page?" & vbLf & "Form.Text=New Page From PDF"}
            Assert.Contains(line & vbLf, Lines(run))
        Next
        ' The last close still ends the run with Closing Completed=1 in the results file.
        Assert.Contains("Closing Completed=1", run.Results)
    End Sub

    <Fact>
    Public Sub MarginEntriesOverAThirdOrNoMeasurementAndOkWithoutARatioAreRefused()
        ' Entries are checked when the focus leaves a box, which is why each set step is followed
        ' by a focus call; fractions are shown for this run.
        Dim run As HostRun = New HostRun().Run(String.Format(Import, Pdf(0)) &
            "call txtMarginHorizontal.Focus|set txtMarginHorizontal.Text=3|call txtMarginVertical.Focus|log txtMarginHorizontal.Focused|log txtMarginHorizontal.Text|" &
            "set txtMarginHorizontal.Text=1|call txtMarginVertical.Focus|set txtMarginVertical.Text=4|call txtMarginHorizontal.Focus|" &
            "set txtMarginVertical.Text=2|call txtMarginHorizontal.Focus|call txtMarginVertical.Focus|set txtMarginVertical.Text=abc|call txtMarginHorizontal.Focus|" &
            "log txtMarginVertical.Text|log GLB_PaperMarginBottom|set txtMarginVertical.Text=|call txtMarginHorizontal.Focus|log txtMarginVertical.Text|" &
            "log GLB_PaperWorkAreaObject.Width|log GLB_PaperWorkAreaObject.Height|call txtMarginVertical.Focus|set txtMarginVertical.Text=0|" &
            "call txtMarginHorizontal.Focus|click ButtonHorizontalMarginClear|log GLB_PaperWorkAreaObject.Width|log GLB_PaperWorkAreaObject.Height|" &
            "set ComboBoxScaleRatio.SelectedIndex=12|set TextEditScaleRatioRight.Text=|click ButtonOk|log Form.Text|close", "ProcessType=1", Fractions, "MeasurementDisplayFormatAccuracy=4")
        ' The pattern starts at the bar after MSGBOX and covers the title, the text and the line
        ' feed that ends the message line.
        Dim over As String = "|Margin Error|The {0} margin value cannot exceed {1}.  Please enter a new margin value." & vbLf
        ' A third of the 8.5 inch width is 2.833, shown as 2 13/16 (45/16 is the nearest
        ' sixteenth). After the refusal the focus stays in the box with the 3 still in it.
        Assert.Contains(String.Format(over, "horizontal", "2 13/16""") & "txtMarginHorizontal.Focused=True" & vbLf & "txtMarginHorizontal.Text=3" & vbLf, Lines(run))
        ' A third of 11 inches is 3.667, shown as 3 11/16 (59/16), so the vertical entry of 4 is
        ' refused.
        Assert.Contains(String.Format(over, "vertical", "3 11/16"""), Lines(run))
        'Text that is no measurement brings the old value back; an empty box keeps it.
        Assert.Contains("|Measurement Error|The value you entered is not in a valid measurement format.  Any common measurement format can be used such as " &
                        "2 Feet 3 Inches, 2' 3"", 27.25 Inches, 450 mm, 450 millimeters, etc.  To clear the margin enter a '0'." & vbLf &
                        "txtMarginVertical.Text=2""" & vbLf & "GLB_PaperMarginBottom=2" & vbLf & "txtMarginVertical.Text=2""" & vbLf, Lines(run))
        ' With 1 inch side margins and 2 inch top and bottom margins, the work area is 8.5 - 2 =
        ' 6.5 by 11 - 4 = 7. A vertical 0 and the clear button bring it back to the full 8.5 x 11.
        Assert.Contains("GLB_PaperWorkAreaObject.Width=6.5" & vbLf & "GLB_PaperWorkAreaObject.Height=7" & vbLf &
                        "GLB_PaperWorkAreaObject.Width=8.5" & vbLf & "GLB_PaperWorkAreaObject.Height=11" & vbLf, Lines(run))
        ' OK with the custom entry chosen and its box empty is refused, and the form stays open.
        Assert.Contains("|Please select a floor plan scale ratio for this page." & vbLf & "Form.Text=New Page From PDF" & vbLf, Lines(run))
    End Sub

    <Fact>
    Public Sub ChoosingADifferentPdfAsksThenClearsTheEarlierPage()
        'Tiles of an earlier page are in the page's folders.
        Dim tiles As String = Path.Combine(Folder, "tiles", "1")
        ' These files stand in for page 1's data file and its editing and final tiles. The
        ' TilesBasePath passed below points the run here and overrides HostRun's own, since later
        ' values win.
        For Each file_path As String In {"1_Tiles.dat", "Editing/1_1_1_Tile.jpg", "Final/1_1_1_Tile.jpg"}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(tiles, file_path)))
            File.WriteAllText(Path.Combine(tiles, file_path), "")
        Next
        ' The turned PDF is written before the run so its path can go into both the steps and the
        ' checks.
        Dim turned As String = Pdf(90)
        ' Each answer is queued before the browse click that raises its question. After Yes the
        ' file dialog is already open, so the second import cuts Import at its first bar to drop
        ' the browse click.
        Dim run As HostRun = New HostRun().Run(String.Format(Import, Pdf(0)) & "answer No|click ButtonImageBrowse|log GLB_PaperObject.Width|" &
            "answer Yes|click ButtonImageBrowse|log GLB_PaperObject|log GLB_BackgroundImageInsert|log GLB_SourceImagePath|log GLB_PaperHeight|" &
            String.Format(Import.Substring(Import.IndexOf("|") + 1), turned) & "log GLB_PaperObject.Width|log GLB_SourceImagePath|close",
            "ProcessType=1", "TilesBasePath=" & Path.Combine(Folder, "tiles"))
        Dim question As String = "MSGBOX|Select PDF Document|Do you wish to select a different PDF document to use for the new project?" & vbLf
        ' No keeps the first page (width 8.5). Yes empties the paper object, background insert and
        ' source path and sets the height to 0; the 90-degree PDF then gives an 11 inch width.
        Assert.Contains(question & "GLB_PaperObject.Width=8.5" & vbLf & question & "GLB_PaperObject=" & vbLf & "GLB_BackgroundImageInsert=" & vbLf &
                        "GLB_SourceImagePath=" & vbLf & "GLB_PaperHeight=0" & vbLf & "GLB_PaperObject.Width=11" & vbLf & "GLB_SourceImagePath=" & turned, Lines(run))
        ' After Yes, every file of the earlier page is gone, including those in subfolders.
        Assert.Empty(Directory.GetFiles(tiles, "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub NewProjectImportsAPageAndBuildsItsTiles()
        Dim data_path As String = Path.Combine(Folder, "data.txt")
        ' This is ProcessType 2 with page id 3, and properties panel 7 is hidden here.
        Dim run As HostRun = New HostRun().Run(String.Format(Import, Pdf(0)) & "log GLB_PaperObject.Width|log PanelProperties7.Visible|click ButtonOk",
                                               "ProcessType=2", "PageId=3", "ReturnDataFilePath=" & data_path)
        Assert.Contains("GLB_PaperObject.Width=8.5" & vbLf & "PanelProperties7.Visible=False" & vbLf, Lines(run))
        Assert.DoesNotContain("MSGBOX", run.Log)
        Assert.Contains("Closing Completed=1", run.Results)
        'Letter at 96 and 200 dpi in 500 pixel tiles: 2 x 3 editing and 4 x 5 final tiles, and no new project data file.
        Assert.Equal(6, Directory.GetFiles(Path.Combine(run.TilesPath, "3", "Editing"), "3_*_Tile.jpg").Length)
        ' At 200 DPI Letter is 1700 x 2200 pixels: 1700 / 500 = 3.4 rounds up to 4 columns and
        ' 2200 / 500 = 4.4 to 5 rows.
        Assert.Equal(20, Directory.GetFiles(Path.Combine(run.TilesPath, "3", "Final"), "3_*_Tile.jpg").Length)
        Assert.True(File.Exists(Path.Combine(run.TilesPath, "3", "3_Tiles.dat")))
        ' The data file path given is not written for a new project.
        Assert.False(File.Exists(data_path))
    End Sub

    'The program's own rules, in this process, on the default FrmMain.
    <Fact>
    Public Sub PaperIsKeptUprightWithItsMarginsWithinAThird()
        ' These globals are shared by the whole process, so the test sets every margin it relies
        ' on before building the paper.
        Declare_Module.GLB_PageId = "1"
        Declare_Module.GLB_PaperMarginLeft = 5
        Declare_Module.GLB_PaperMarginRight = 1
        Declare_Module.GLB_PaperMarginTop = -1
        Declare_Module.GLB_PaperMarginBottom = 1
        ' This builds an 11 x 8.5 paper whose left margin of 5 is over a third of 11 and whose top
        ' margin is negative.
        Module1.CreatePaperObjects(11, 8.5, 0, 0)
        ' The left margin is cut to 11 / 3 and the top margin raised to 0. The boundary starts at
        ' the left margin, and the work area is 8.5 - 0 - 1 = 7.5 high.
        Assert.Equal(11 / 3, Declare_Module.GLB_PaperMarginLeft, 9)
        Assert.Equal(0, Declare_Module.GLB_PaperMarginTop, 9)
        Assert.Equal(11 / 3, Declare_Module.GLB_PageBoundary.x1, 9)
        Assert.Equal(7.5, Declare_Module.GLB_PaperWorkAreaObject.Height, 9)
        'GetPaperSize: the paper's side across (portrait) or along (landscape) the orientation, less its margins.
        Dim landscape As Integer = Declare_Module.PaperOrientationEnum.PaperOrientationLandscape
        ' A second argument of 0 gives the full side and 1 the side less its margins. Landscape
        ' gives 8.5 and 8.5 - 0 - 1 = 7.5; portrait gives 11 less the 11 / 3 left margin and the 1
        ' right margin.
        Assert.Equal(8.5, Module1.GetPaperSize(1, 0, landscape), 5)
        Assert.Equal(7.5, Module1.GetPaperSize(1, 1, landscape), 5)
        Assert.Equal(11 - 11 / 3 - 1, Module1.GetPaperSize(1, 1, 0), 5)
        ' With a fourth argument of 1 the result is 0.
        Assert.Equal(0, Module1.GetPaperSize(1, 0, landscape, 1), 5)
        ' 8.5 - 0 - 9 is below zero, and the result comes back as 0.
        Declare_Module.GLB_PaperMarginBottom = 9
        Assert.Equal(0, Module1.GetPaperSize(1, 1, landscape), 5)
        ' The paper objects are removed so later tests in this process do not see them.
        Module1.RemovePaperObjects()
    End Sub

    <Fact>
    Public Sub ScaleRatioIsTheEntrysOrTheCustomBoxs()
        ' The ratio is read from the entry's text, so "1:96 ..." gives 96 and the custom entry
        ' gives 0.
        Assert.Equal(96, Module1.GetScaleRatioRightValueFromText("1:96 (1/8"" = 1')"))
        Assert.Equal(0, Module1.GetScaleRatioRightValueFromText("Custom Scale Ratio"))
        ' This is the default FrmMain instance, the one whose controls Module1 sets.
        Dim form As FrmMain = Global.RenneVan.My.MyProject.Forms.FrmMain
        For Each ratio As Double In {48, 150, 0}
            Declare_Module.GLB_ScaleRatioRight = ratio
            Module1.SetScaleRatioComboBoxSelection(True)
            Module1.SetScaleRatioRightTextEditText(True)
            'The SelectedIndexChanged handler does not run while the code sets the entry.
            Assert.Equal(ratio, Declare_Module.GLB_ScaleRatioRight)
            ' 48 selects entry 4 and 150 selects entry 12, the custom entry; 0 leaves the index at
            ' -1.
            Assert.Equal(If(ratio = 48, 4, If(ratio = 150, 12, -1)), form.ComboBoxScaleRatio.SelectedIndex)
            ' Only 150 counts as a custom ratio, yet in every case the selected ratio reads back
            ' as the value set.
            Assert.Equal(ratio = 150, Module1.IsCustomScaleRatioSelected)
            Assert.Equal(ratio, Module1.GetSelectedScaleRatio)
        Next
    End Sub

End Class
