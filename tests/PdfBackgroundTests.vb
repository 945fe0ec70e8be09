Imports System.Drawing
Imports RenneVan

'Jobs 3 and 6 and the background rebuild of job 2: a PDF page as the background of a project page
'(ProcessType 0), through the host, and the tile and data file rules they rest on.
Public Class PdfBackgroundTests

    ''' <summary>
    ''' Width, height and rotation of each page in points: an upright Letter page, a 1224 x 792 page
    ''' turned 90 degrees, and a small 300 x 200 page.
    ''' </summary>
    Private Shared ReadOnly PageSizes(,) As Integer = {{612, 792, 0}, {1224, 792, 90}, {300, 200, 0}}

    'Runs the program on the Letter project page, with pages.pdf in the run's folder (%DIR% in the steps).
    Private Shared Function RunOnPage(ByVal run As HostRun, ByVal steps As String, ParamArray extra() As String) As HostRun
        ' The PDF is written into the run's own folder before the run, where %DIR% in the steps
        ' points.
        Samples.WritePdf(run.Folder, "pages.pdf", PageSizes)
        ' The Letter project and its 8.5 x 11 paper come first and the extra parameters after, so
        ' a test can override them.
        Return run.Run(steps.Replace("%DIR%", run.Folder), {"ProjectPath=" & Samples.WriteLetterProject(run.Folder), "PaperWidth=8.5", "PaperHeight=11"}.Concat(extra).ToArray)
    End Function

    'Browse, then the page selection dialog moves to page 2 (rotated) and Ok imports it.
    Private Const ImportPage2 As String = "click ButtonImageBrowse|file %DIR%/pages.pdf|click ToolStripPositionMoveRight|wait 500|click ButtonOk|"

    'The values the log steps wrote for the path, joined by "|".
    Private Shared Function Logged(ByVal run As HostRun, ByVal name As String) As String
        ' A log line reads name=value. Splitting on line feeds leaves a carriage return at the
        ' end, which is trimmed. Repeated log steps for one name give their values in order, for
        ' example "3|2|1|2".
        Return String.Join("|", run.Log.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith(name & "=")).Select(Function(l) l.Substring(name.Length + 1).TrimEnd(vbCr(0))))
    End Function

    Private Shared Function ImageSize(ByVal file_path As String) As Size
        ' The bitmap is disposed before the size is returned, so the tile file is not left open.
        Using bmp As New Bitmap(file_path)
            Return bmp.Size
        End Using
    End Function

    Private Shared Function TilePath(ByVal run As HostRun, ByVal name As String) As String
        ' Page id 1 is HostRun's default, so the page's tiles live under tiles/1.
        Return Path.Combine(run.TilesPath, "1", name)
    End Function

    <Fact>
    Public Sub BrowseShowsThePagesAndImportsTheChosenPage()
        ' The run is made first so the extra files go into its folder.
        Dim run As New HostRun
        ' A one-page PDF written with a password, to reach the password check.
        Samples.WritePdf(run.Folder, "locked.pdf", {{612, 792, 0}}, "secret")
        ' A text file, to reach the format check.
        File.WriteAllText(Path.Combine(run.Folder, "notes.txt"), "not a PDF")
        RunOnPage(run, "click ButtonImageBrowse|file %DIR%/pages.pdf|log PanelPageNumbersInnerContainer.Controls.Count|log PanelPageNumbersInnerContainer.Width|" &
                       "click ToolStripPositionMoveLast|log PRV_RetPageNumber|click ToolStripPositionMoveLeft|log PRV_RetPageNumber|click ToolStripPositionMoveFirst|log PRV_RetPageNumber|" &
                       "click ToolStripPositionMoveRight|log PRV_RetPageNumber|log PRV_RetWidth|log PRV_RetHeight|set ComboBoxEditingDPI.SelectedIndex=2|log PRV_RetEditingDPI|wait 500|click ButtonOk|" &
                       "log VDMain.BaseControl.ActiveDocument.Images.Count|log VDMain.BaseControl.ActiveDocument.Images.Last.Name|log VDMain.BaseControl.ActiveDocument.Images.Last.Width|" &
                       "log VDMain.BaseControl.ActiveDocument.Images.Last.Height|log GLB_OutlineRect.BoundingBox.Bottom|log GLB_OutlineRect.BoundingBox.Top|log LabelSizeWidth.Text|" &
                       "log LabelEditingResolution.Text|log LabelImageFileName.Text|log LabelImagePaper.Text|" &
                       "click ButtonImageBrowse|file %DIR%/locked.pdf|click ButtonImageBrowse|file %DIR%/notes.txt|close")
        ' Every step found its control or value.
        Assert.DoesNotContain("STEPERROR", run.Log)
        'Three page labels of 20 pixels; last, previous, first and next move between them; page 2 stands upright.
        Assert.Equal("3 60", Logged(run, "PanelPageNumbersInnerContainer.Controls.Count") & " " & Logged(run, "PanelPageNumbersInnerContainer.Width"))
        ' Last goes to page 3, left to 2, first to 1 and right to 2.
        Assert.Equal("3|2|1|2", Logged(run, "PRV_RetPageNumber"))
        ' Page 2 is 1224 x 792 points turned 90 degrees, so it is reported 792 wide and 1224 high.
        ' Entry 2 of the DPI list sets 300.
        Assert.Equal("792x1224 300", Logged(run, "PRV_RetWidth") & "x" & Logged(run, "PRV_RetHeight") & " " & Logged(run, "PRV_RetEditingDPI"))
        'Page 2 (1224 x 792 points) at 300 DPI in tiles of 120 points: 7 rows of 11, the last one 24 x 72 points.
        Assert.Equal("77", Logged(run, "VDMain.BaseControl.ActiveDocument.Images.Count"))
        ' The last tile is row 7, column 11, in the page's Temp folder.
        Assert.Equal(Path.Combine(run.TilesPath, "1", "Temp", "1_7_11_Tile.jpg"), Logged(run, "VDMain.BaseControl.ActiveDocument.Images.Last.Name"))
        ' The last tile's 24 x 72 points at 300 DPI are 24 x 300 / 72 = 100 by 72 x 300 / 72 = 300
        ' pixels.
        Assert.Equal("100x300", Logged(run, "VDMain.BaseControl.ActiveDocument.Images.Last.Width") & "x" & Logged(run, "VDMain.BaseControl.ActiveDocument.Images.Last.Height"))
        'Turned back upright and sized to the height of the work area (half-inch margins).
        Assert.Equal(0.5, CDbl(Logged(run, "GLB_OutlineRect.BoundingBox.Bottom")), 6)
        Assert.Equal(10.5, CDbl(Logged(run, "GLB_OutlineRect.BoundingBox.Top")), 6)
        Assert.Equal("10""", Logged(run, "LabelSizeWidth.Text"))
        Assert.Equal("300 (High)", Logged(run, "LabelEditingResolution.Text"))
        Assert.Equal("File: " & Path.Combine(run.Folder, "pages.pdf"), Logged(run, "LabelImageFileName.Text"))
        Assert.Equal("Page Size: Letter (8.5 x 11)", Logged(run, "LabelImagePaper.Text"))
        Assert.Contains("MSGBOX|Password Protected|The PDF file you selected is password protected", run.Log)
        Assert.Contains("MSGBOX|Image Format Error|The file format must be a PDF file.", run.Log)
    End Sub

    <Fact>
    Public Sub OkBuildsTheTilesAndTheDataFileAndTheBackgroundIsRebuiltFromThem()
        Const old_guid As String = "{0F8FAD5B-D9CB-469F-A165-70867728950E}"
        ' The run starts with a known DataGUID so the check below can see that a new one was
        ' written. The outline position is logged to compare with the later runs.
        Dim build As HostRun = RunOnPage(New HostRun, ImportPage2 & "log GLB_OutlineRect.BoundingBox.Left|log GLB_OutlineRect.BoundingBox.Bottom|click ButtonOk", "DataGUID=" & old_guid)
        Assert.Contains("Closing Completed=1", build.Results)
        ' The page's tiles data file holds one value per line.
        Dim data() As String = File.ReadAllLines(TilePath(build, "1_Tiles.dat"))
        Dim fresh As Guid
        ' data(1) must be a braced GUID of 38 characters (32 hex digits, 4 hyphens and 2 braces)
        ' that parses and differs from the one passed in. The assertion message shows the value
        ' read.
        Assert.True(data(1).Length = 38 AndAlso Guid.TryParse(data(1), fresh) AndAlso data(1) <> old_guid, data(1))
        'The 7.5 x 10 inch work area is 918 x 1224 points at the image's scale: editing tiles of 375
        'points at 96 DPI (4 rows of 3), final tiles of 180 points at 200 DPI (7 rows of 6).
        Assert.Equal({"4", "3", "96"}, data.Skip(3).Take(3))
        ' data(19) to data(21) hold the final rows, columns and DPI. A final tile is 500 x 72 /
        ' 200 = 180 points; 918 / 180 = 5.1 gives 6 columns and 1224 / 180 = 6.8 gives 7 rows.
        Assert.Equal({"7", "6", "200"}, data.Skip(19).Take(3))
        ' 4 x 3 = 12 editing tiles, and 7 x 6 = 42 final ones.
        Assert.Equal(12, Directory.GetFiles(TilePath(build, "Editing")).Length)
        Assert.Equal(42, Directory.GetFiles(TilePath(build, "Final")).Length)
        Assert.Equal(New Size(500, 500), ImageSize(TilePath(build, "Editing/1_1_1_Tile.jpg")))
        ' The last editing tile is 918 - 2 x 375 = 168 by 1224 - 3 x 375 = 99 points. At 96 DPI
        ' that is 168 x 96 / 72 = 224 by 99 x 96 / 72 = 132 pixels.
        Assert.Equal(New Size(224, 132), ImageSize(TilePath(build, "Editing/1_4_3_Tile.jpg")))
        ' The last final tile is 918 - 5 x 180 = 18 by 1224 - 6 x 180 = 144 points. At 200 DPI
        ' that is 50 by 400 pixels.
        Assert.Equal(New Size(50, 400), ImageSize(TilePath(build, "Final/1_7_6_Tile.jpg")))
        ' The file ends with the last editing tile's name, its size in bytes, its width and its
        ' height.
        Assert.Equal({"1_4_3_Tile.jpg", CStr(New FileInfo(TilePath(build, "Editing/1_4_3_Tile.jpg")).Length), "224", "132"}, data.Skip(data.Length - 4))

        'Started again with the saved values, the background comes back at the same place; with
        'another DataGUID the data file is not the page's, and nothing is rebuilt.
        Dim source() As String = {"SourceImagePath=" & data(6), "SourceImagePageNumber=" & data(7), "SourceImageScale=" & data(8), "SourceImageRotation=" & data(9),
                                  "SourceImageX=" & data(10), "SourceImageY=" & data(11), "SourceImageCropX=" & data(12), "SourceImageCropY=" & data(13),
                                  "SourceImageCropWidth=" & data(14), "SourceImageCropHeight=" & data(15), "EditingTileDPI=" & data(5)}
        ' The source array above turns data(6) to data(15) back into start parameters: path, page,
        ' scale, rotation, position and crop box. It also sends data(5) as the editing DPI.
        Dim runs As New List(Of HostRun)
        ' The first run passes the GUID the build wrote, and the second the GUID the build started
        ' with.
        For Each guid_value As String In {data(1), old_guid}
            Dim run As New HostRun
            Directory.CreateDirectory(Path.Combine(run.TilesPath, "1"))
            ' Only the data file is copied into the fresh run, not the tile images.
            File.Copy(TilePath(build, "1_Tiles.dat"), TilePath(run, "1_Tiles.dat"))
            runs.Add(RunOnPage(run, "log VDMain.BaseControl.ActiveDocument.Images.Count|log GLB_BackgroundImageInsert.Rotation|log GLB_OutlineRect.BoundingBox.Left|log GLB_OutlineRect.BoundingBox.Bottom|close",
                               source.Concat({"DataGUID=" & guid_value}).ToArray))
        Next
        ' With the matching GUID, the 12 editing tiles are shown again at the saved rotation.
        Assert.Equal("12", Logged(runs(0), "VDMain.BaseControl.ActiveDocument.Images.Count"))
        Assert.Equal(data(9), Logged(runs(0), "GLB_BackgroundImageInsert.Rotation"))
        ' The left edge must match the build's exactly as logged, and the bottom to 6 decimal
        ' places.
        Assert.Equal(Logged(build, "GLB_OutlineRect.BoundingBox.Left"), Logged(runs(0), "GLB_OutlineRect.BoundingBox.Left"))
        Assert.Equal(CDbl(Logged(build, "GLB_OutlineRect.BoundingBox.Bottom")), CDbl(Logged(runs(0), "GLB_OutlineRect.BoundingBox.Bottom")), 6)
        ' With the other GUID, no image is loaded.
        Assert.Equal("0", Logged(runs(1), "VDMain.BaseControl.ActiveDocument.Images.Count"))
    End Sub

    <Fact>
    Public Sub RemoveClearsTheImageAndTheTilesAndCancelClosesWithoutBuilding()
        Dim remove As New HostRun
        ' Old files go in page 1's data file, Editing and Final places, to see that removing
        ' clears them as well.
        For Each name As String In {"1_Tiles.dat", "Editing/1_1_1_Tile.jpg", "Final/1_1_1_Tile.jpg"}
            Directory.CreateDirectory(Path.GetDirectoryName(TilePath(remove, name)))
            File.WriteAllText(TilePath(remove, name), "old")
        Next
        ' Yes is queued before the remove click raises its question.
        RunOnPage(remove, ImportPage2 & "answer Yes|click ButtonImageRemove|log VDMain.BaseControl.ActiveDocument.Images.Count|log ButtonImageRemove.Enabled|close")
        Assert.Contains("MSGBOX|Remove Background Image|Do you wish to remove the background image?", remove.Log)
        ' The drawing has no images left, and the remove button is disabled.
        Assert.Equal("0 False", Logged(remove, "VDMain.BaseControl.ActiveDocument.Images.Count") & " " & Logged(remove, "ButtonImageRemove.Enabled"))
        Assert.Empty(Directory.GetFiles(Path.Combine(remove.TilesPath, "1"), "*", SearchOption.AllDirectories))

        ' Before cancel 12 images are shown: 500 pixels at 96 DPI is 375 points, and 1224 x 792
        ' points need 4 columns and 3 rows.
        Dim cancel As HostRun = RunOnPage(New HostRun, ImportPage2 & "log VDMain.BaseControl.ActiveDocument.Images.Count|click ButtonCancel")
        Assert.Equal("12", Logged(cancel, "VDMain.BaseControl.ActiveDocument.Images.Count"))
        ' Cancel still ends the run with Closing Completed=1, and it leaves no tile files behind.
        Assert.Contains("Closing Completed=1", cancel.Results)
        Assert.Empty(Directory.GetFiles(Path.Combine(cancel.TilesPath, "1"), "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub TileRowsAndColumnsCoverTheBoxAtTheDpi()
        Dim rows, cols As Integer
        'At 96 DPI a 500 pixel tile is 375 points: 612 x 792 needs 2 columns and 3 rows.
        Assert.Equal("", Module1.CalcTilesRowColCount(96, New RectangleF(0, 0, 612, 792), 500, rows, cols))
        Assert.Equal({3, 2}, {rows, cols})
        'An exact fit adds no partial tile.
        Assert.Equal("", Module1.CalcTilesRowColCount(72, New RectangleF(10, 20, 1000, 500), 500, rows, cols))
        Assert.Equal({1, 2}, {rows, cols})
        'A DPI of 0 or a tile size of 0 points is an error, with no counts.
        Assert.NotEqual("", Module1.CalcTilesRowColCount(0, New RectangleF(0, 0, 612, 792), 500, rows, cols))
        Assert.Equal({0, 0}, {rows, cols})
        ' A 1 pixel tile at 300 DPI is 1 x 72 / 300 = 0.24 points, which the call refuses.
        Assert.NotEqual("", Module1.CalcTilesRowColCount(300, New RectangleF(0, 0, 612, 792), 1, rows, cols))
    End Sub

    <Fact>
    Public Sub PdfPageTilesAreCutFromTheCropBoxWithSmallerTilesAtTheEdges()
        ' The PDF library runs inside this process here, so its test unlock flag is set first.
        DebenuPDFLibrary64AX1811.PDFLibrary.UnlockedForTests = True
        Dim folder As String = Path.Combine(Path.GetTempPath, "rv_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Dim pdf_path As String = Samples.WritePdf(folder, "pages.pdf", PageSizes)
        Dim rows, cols As Integer
        ' Tiles are stored from index 1, so Skip(1) lists them and tiles(4) is the fourth.
        Dim tiles(0) As TileInfoType
        'Page 2 at 144 DPI: tiles of 250 points over a 400 x 300 point box from 100, 50.
        Assert.Equal("", Module1.CreateTilesFromPDFPage(pdf_path, "", 2, 144, Path.Combine(folder, "tiles"), "P", New RectangleF(100, 50, 400, 300), 0, 500, False, rows, cols, tiles))
        Assert.Equal({2, 2}, {rows, cols})
        ' Tiles run row by row, and the edge tiles keep what is left: 400 - 250 = 150 points wide
        ' and 300 - 250 = 50 points high.
        Assert.Equal({"P_1_1_Tile.jpg 250x250", "P_1_2_Tile.jpg 150x250", "P_2_1_Tile.jpg 250x50", "P_2_2_Tile.jpg 150x50"},
                     tiles.Skip(1).Select(Function(t) t.FileName & " " & t.TileWidth & "x" & t.TileHeight))
        ' 150 x 50 points at 144 DPI are 150 x 2 = 300 by 50 x 2 = 100 pixels.
        Assert.Equal(New Size(300, 100), ImageSize(Path.Combine(folder, "tiles", "P_2_2_Tile.jpg")))
        ' The recorded file size is the tile file's length in bytes.
        Assert.Equal(New FileInfo(Path.Combine(folder, "tiles", "P_2_2_Tile.jpg")).Length, CLng(tiles(4).FileSize))
        'A file that cannot be opened: no counts.
        Assert.Equal("Error opening the PDF file.", Module1.CreateTilesFromPDFPage(Path.Combine(folder, "tiles", "P_1_1_Tile.jpg"), "", 1, 144, folder, "P", New RectangleF(0, 0, 300, 200), 0, 500, False, rows, cols, tiles))
        Assert.Equal({0, 0}, {rows, cols})
    End Sub

    'Globals as a build leaves them for page 7 with 1 x 2 editing tiles in folder/Editing.
    Private Shared Function SetBuildGlobals() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, "rv_" & Guid.NewGuid.ToString("N"))
        ' Only the Editing folder is made; the Final folder does not exist.
        Directory.CreateDirectory(Path.Combine(folder, "Editing"))
        ' The two editing tiles are 500 and 120 pixels wide and 500 high, matching the 1 row of 2
        ' editing tiles set below.
        For Each tile In {New With {.Name = "7_1_1_Tile.jpg", .Width = 500}, New With {.Name = "7_1_2_Tile.jpg", .Width = 120}}
            Using bmp As New Bitmap(tile.Width, 500)
                bmp.Save(Path.Combine(folder, "Editing", tile.Name), Imaging.ImageFormat.Jpeg)
            End Using
        Next
        GLB_PageId = "7"
        GLB_TilesPagePath = folder
        ' Index 0 of each array is the editing set and index 1 the final set. That gives 1 x 2
        ' editing tiles at 96 DPI and 3 x 4 final tiles at 200 DPI.
        GLB_TilesPath = {Path.Combine(folder, "Editing"), Path.Combine(folder, "Final")}
        GLB_TilesDPI = {96, 200}
        GLB_TilesRowCount = {1, 3}
        GLB_TilesColCount = {2, 4}
        GLB_DataGUID = "{0F8FAD5B-D9CB-469F-A165-70867728950E}"
        GLB_SourceImagePath = "/plans/floor.pdf"
        GLB_SourceImagePageNumber = 2
        GLB_SourceImageScale = 0.25
        GLB_SourceImageRotation = 1.5
        GLB_SourceImageX = 1.25
        GLB_SourceImageY = -2.5
        GLB_SourceImageCropBox = New RectangleF(10, 20, 600, 700)
        GLB_TileSize = 500
        GLB_TileDirection = 1
        GLB_TileJPGQuality = 80
        ' CreateTilesDataFile writes 7_Tiles.dat into this folder.
        Return folder
    End Function

    <Fact>
    Public Sub TheDataFileReadsBackAsWritten()
        Dim folder As String = SetBuildGlobals()
        'Written where a comma is the decimal separator, read back the same.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under a German culture, default formatting writes 0.25 as 0,25, so the data file is
        ' written under it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Assert.Equal("", Module1.CreateTilesDataFile())
        ' The culture is restored before reading, so the values must come back whichever culture
        ' wrote them.
        Threading.Thread.CurrentThread.CurrentCulture = culture
        Dim info As BackgroundImageTilesInfoType
        Assert.Equal("", Module1.ReadTilesDataFile(Path.Combine(folder, "7_Tiles.dat"), info))
        ' The expected values are in file order, turned to text with the invariant culture. The
        ' crop box comes back as one RectangleF.
        Assert.Equal({"1", GLB_DataGUID, "7", "1", "2", "96", "/plans/floor.pdf", "2", "0.25", "1.5", "1.25", "-2.5", "{X=10,Y=20,Width=600,Height=700}", "500", "1", "80", "3", "4", "200"},
                     New Object() {info.Version, info.GUID, info.BaseName, info.EditingRowCount, info.EditingColCount, info.EditingTileDPI, info.SourceImagePath, info.SourceImagePageNumber,
                                   info.SourceImageScale, info.SourceImageRotation, info.SourceImageX, info.SourceImageY, info.SourceImageCropbox, info.TileSize, info.TileDirection,
                                   info.TileJPGQuality, info.FinalRowCount, info.FinalColCount, info.FinalTileDPI}.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
        ' Editing tile 2 is the 120 x 500 tile 7_1_2.
        Dim tile As TileInfoType = info.EditingTileFileInfo(2)
        Assert.Equal({"7_1_2_Tile.jpg", New FileInfo(Path.Combine(folder, "Editing", "7_1_2_Tile.jpg")).Length.ToString, "120", "500"}, {tile.FileName, tile.FileSize.ToString, tile.TileWidth.ToString, tile.TileHeight.ToString})
        'A missing editing tile stops the data file.
        File.Delete(Path.Combine(folder, "Editing", "7_1_2_Tile.jpg"))
        ' The returned message names the missing tile.
        Assert.Equal("The editing tile '7_1_2_Tile.jpg' does not exist.", Module1.CreateTilesDataFile())
    End Sub

    <Fact>
    Public Sub ReadingRefusesEachValueOutOfRange()
        Dim folder As String = SetBuildGlobals()
        Module1.CreateTilesDataFile()
        ' These are the lines of a valid file, and each case below changes one of them.
        Dim good() As String = File.ReadAllLines(Path.Combine(folder, "7_Tiles.dat"))
        Dim bad_path As String = Path.Combine(folder, "bad.dat")
        Dim info As BackgroundImageTilesInfoType
        ' Each case gives a line index, a value that is out of range or unreadable there, and the
        ' message expected.
        For Each bad In {(0, "3", "Invalid version number."), (1, "{0F8FAD5B}", "Invalid GUID."), (2, " ", "Invalid base name."),
                         (3, "0", "Invalid editing row count."), (4, "100", "Invalid editing column count."), (5, "71", "Invalid editing tile dpi setting."),
                         (6, "", "Invalid source image path."), (7, "0", "Invalid source image page number."), (8, "-1", "Invalid source image scale value."),
                         (16, "0", "Invalid tile size."), (17, "2", "Invalid tile direction."), (18, "101", "Invalid jpg quality."),
                         (19, "0", "Invalid row count."), (20, "100", "Invalid col count."), (21, "701", "Invalid final tile dpi setting.")}
            ' A fresh copy is made for each case, so only one line differs from the valid file.
            Dim lines() As String = CType(good.Clone, String())
            lines(bad.Item1) = bad.Item2
            File.WriteAllLines(bad_path, lines)
            Assert.Equal(bad.Item3, Module1.ReadTilesDataFile(bad_path, info))
        Next
        'A file that ends before its tiles, or no file at all, gives the reading error.
        File.WriteAllLines(bad_path, good.Take(26))
        ' The first 26 lines keep every value checked above, up to data(21), but cut off the later
        ' tile lines. Both cases return a message.
        Assert.NotEqual("", Module1.ReadTilesDataFile(bad_path, info))
        Assert.NotEqual("", Module1.ReadTilesDataFile(Path.Combine(folder, "none.dat"), info))
    End Sub

End Class
