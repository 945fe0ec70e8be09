Imports System.Globalization
Imports RenneVan
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

'Job 4 (placing the background image: move, align, size, rotate) and the export DPI of job 6, with a
'Letter PDF page imported on the Letter project page (ProcessType 0), and the rules they rest on.
'After the import the view fits the 11-inch paper into the drawing control's 647 pixels around its
'centre (4.25, 5.5), which is also the centre of the image: the image's insertion corner (0.5, 0.647)
'is at pixel (79, 609) and its opposite corner (8, 10.353) at pixel (520, 38).
Public Class PlacingTests

    Private Const Import As String = "click ButtonImageBrowse|file %PDF%|wait 500|click ButtonOk|"
    Private Const Outline As String = "GLB_OutlineRect.InsertionPoint"
    Private Const Image As String = "GLB_BackgroundImageInsert.InsertionPoint"
    'A click on a tool strip button: its MouseDown handler makes one step and repeats while the button is held.
    Private Const Press As String = " 8 8 8 8 0|"

    Private Shared Function RunPlaced(ByVal steps As String) As HostRun
        Dim run As New HostRun
        Dim pdf As String = Samples.WritePdf(run.Folder, "page.pdf", {{612, 792, 0}})
        run.Run(steps.Replace("%PDF%", pdf), "ProjectPath=" & Samples.WriteLetterProject(run.Folder), "PaperWidth=8.5", "PaperHeight=11",
                "MeasurementDisplayFormat=1", "MeasurementDisplayFormatFraction=0", "MeasurementDisplayFormatAccuracy=4")
        Assert.False(run.Log.Contains("MSGBOX") OrElse run.Log.Contains("STEPERROR"), run.Log)
        Return run
    End Function

    'The values the log steps wrote for the path, in order.
    Private Shared Function Logged(ByVal run As HostRun, ByVal name As String) As String()
        Return run.Log.Replace(vbCr, "").Split(vbLf(0)).Where(Function(l) l.StartsWith(name & "=")).Select(Function(l) l.Substring(name.Length + 1)).ToArray
    End Function

    Private Shared Function Numbers(ByVal run As HostRun, ByVal name As String) As Double()
        Return Logged(run, name).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray
    End Function

    'The steps between the logged values in screen pixels.
    Private Shared Function Steps(ByVal values() As Double, ByVal pixel As Double) As Double()
        Return Enumerable.Range(1, values.Length - 1).Select(Function(i) Math.Round((values(i) - values(i - 1)) / pixel, 3)).ToArray
    End Function

    'Inches as the labels show them (MeasurementDisplayFormat 1, four decimals).
    Private Shared Function Inches(ByVal value As Double) As String
        Return Math.Round(value, 4).ToString(CultureInfo.InvariantCulture) & """"
    End Function

    Private Shared Function TilesData(ByVal run As HostRun) As String()
        Return File.ReadAllLines(Path.Combine(run.TilesPath, "1", "1_Tiles.dat"))
    End Function

    <Fact>
    Public Sub MoveButtonsArrowKeysAndDragMoveOutlineAndImageTogether()
        Dim place As String = "|log " & Outline & ".x|log " & Outline & ".y|"
        Dim run As HostRun = RunPlaced(Import & "log VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize" & place &
            "drag ToolStripPositionMoveLeft" & Press & "drag ToolStripPositionMoveUp" & Press.TrimEnd("|"c) & place & "key VDMain.BaseControl Left" & place &
            "key VDMain.BaseControl Down" & place & "drag ToolStripPositionMoveRight 8 8 8 8 1000" & place & "drag VDMain.BaseControl 300 324 350 300 500" & place & "drag VDMain.BaseControl 350 300 400 276 500 Shift_L" & place &
            "log " & Image & ".x|log " & Image & ".y|log GLB_OutlineRect.Height|log LabelPositionLeft.Text|log LabelPositionTop.Text|click ButtonOk")
        Dim pixel As Double = Numbers(run, "VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize")(0)
        Dim xs() As Double = Numbers(run, Outline & ".x"), ys() As Double = Numbers(run, Outline & ".y")
        'Left and up by a click each, left and down by a key each, right while held, then dragged 50 pixels right and 24 up,
        'then the same with Shift held: only along the axis that moved most.
        Dim held As Double = Steps(xs, pixel)(3)
        Assert.True(held > 1 AndAlso held = Math.Round(held), "held: " & held)
        Assert.Equal({-1, -1, 0, held, 50, 50}, Steps(xs, pixel))
        Assert.Equal({1.0, 0, -1, 0, 24, 0}, Steps(ys, pixel))
        Assert.Equal(xs.Last, Numbers(run, Image & ".x")(0), 9)
        Assert.Equal(ys.Last, Numbers(run, Image & ".y")(0), 9)
        Assert.Equal(Inches(xs.Last), Logged(run, "LabelPositionLeft.Text")(0))
        Assert.Equal(Inches(11 - ys.Last - Numbers(run, "GLB_OutlineRect.Height")(0)), Logged(run, "LabelPositionTop.Text")(0))
        Dim data() As String = TilesData(run)
        Assert.Equal(xs.Last, Double.Parse(data(10)), 9)
        Assert.Equal(ys.Last, Double.Parse(data(11)), 9)
    End Sub

    <Fact>
    Public Sub AlignButtonsPutTheImageAtThePageCornersAndCentre()
        Dim box As String = "", buttons() As String = {"LowerLeft", "UpperLeft", "UpperRight", "LowerRight", "Center"}
        For Each button As String In buttons
            box &= "drag ToolStripPositionAlign" & button & Press & "log GLB_BackgroundImageInsert.BoundingBox.Left|log GLB_BackgroundImageInsert.BoundingBox.Bottom|" &
                   "log GLB_BackgroundImageInsert.BoundingBox.Right|log GLB_BackgroundImageInsert.BoundingBox.Top|log " & Outline & ".x|log " & Image & ".x|log LabelPositionLeft.Text|"
        Next
        'Held, the - button makes the image smaller than the work area (0.5, 0.5 to 8, 10.5) first.
        Dim run As HostRun = RunPlaced(Import & "drag ToolStripSizeDecrease 8 8 8 8 1000|" & box & "close")
        Dim left() As Double = Numbers(run, "GLB_BackgroundImageInsert.BoundingBox.Left"), bottom() As Double = Numbers(run, "GLB_BackgroundImageInsert.BoundingBox.Bottom")
        Dim right() As Double = Numbers(run, "GLB_BackgroundImageInsert.BoundingBox.Right"), top() As Double = Numbers(run, "GLB_BackgroundImageInsert.BoundingBox.Top")
        Assert.True(right(0) - left(0) < 7.4, "width " & (right(0) - left(0)))
        Dim corners(,) As Double = {{0.5, 0.5}, {0.5, 10.5}, {8, 10.5}, {8, 0.5}}
        For i As Integer = 0 To 3
            Assert.Equal(corners(i, 0), If(i < 2, left(i), right(i)), 9)
            Assert.Equal(corners(i, 1), If(i Mod 3 = 0, bottom(i), top(i)), 9)
        Next
        Assert.Equal(4.25, (left(4) + right(4)) / 2, 9)
        Assert.Equal(5.5, (bottom(4) + top(4)) / 2, 9)
        Assert.Equal(Numbers(run, Image & ".x"), Numbers(run, Outline & ".x"))
        Assert.Equal(Numbers(run, Outline & ".x").Select(AddressOf Inches), Logged(run, "LabelPositionLeft.Text"))
    End Sub

    <Fact>
    Public Sub SizeButtonsAndGripDragsScaleTheImageInProportion()
        Dim size As String = "log GLB_OutlineRect.Width|log GLB_OutlineRect.Height|log GLB_BackgroundImageInsert.BoundingBox.Width|log LabelSizeWidth.Text|log LabelSizeHeight.Text|log " & Outline & ".x|"
        'The grip drags: the opposite corner 50 pixels in and 62 down, then almost onto the insertion corner.
        Dim run As HostRun = RunPlaced(Import & size & "drag ToolStripSizeIncrease" & Press & size & "drag ToolStripSizeDecrease" & Press & size &
            "click ToolStripSizeToHeight|" & size & "click ToolStripSizeToWidth|" & size & "drag VDMain.BaseControl 520 38 470 100 500|" & size &
            "drag VDMain.BaseControl 470 103 81 606 500|" & size & "log VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize|close")
        Dim widths() As Double = Numbers(run, "GLB_OutlineRect.Width"), heights() As Double = Numbers(run, "GLB_OutlineRect.Height")
        Dim pixel As Double = Numbers(run, "VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize")(0)
        Assert.Equal({7.5, 7.5 + pixel, 7.5, 10 * 7.5 / heights(0), 7.5}, widths.Take(5), New Near)
        Assert.Equal(10, heights(3), 9)
        'The first drag follows the pointer's 50 pixels in; the second stops at the last size within the 1 inch minimum.
        Assert.InRange(widths(5), 7.5 - 51 * pixel, 7.5 - 49 * pixel)
        Assert.InRange(widths(6), 1, 2)
        Assert.Equal(widths.Select(Function(w) w * heights(0) / 7.5), heights, New Near)
        Assert.Equal(widths, Numbers(run, "GLB_BackgroundImageInsert.BoundingBox.Width"), New Near)
        Assert.Equal(widths.Select(AddressOf Inches), Logged(run, "LabelSizeWidth.Text"))
        Assert.Equal(heights.Select(AddressOf Inches), Logged(run, "LabelSizeHeight.Text"))
        Assert.Equal(0.5, Numbers(run, Outline & ".x")(6), 9)
    End Sub

    <Fact>
    Public Sub RotateButtonsSetResetAndRDragTurnTheImageAboutItsCentre()
        Dim turns As String = ""
        For Each button As String In {"CCW1", "CCW15", "CCW45", "CCW90", "CW90", "CW45", "CW15", "CW1"}
            turns &= "drag ToolStripButtonRotate" & button & Press & "log LabelAngle.Text|"
        Next
        'R held, the pointer goes from straight above the centre to straight right of it: a quarter turn clockwise.
        Dim run As HostRun = RunPlaced(Import & turns & "set NumericUpDownRotation.Value=30|click ButtonAngleSetDegrees|log LabelAngle.Text|" &
            "click ButtonAngleReSet|log LabelAngle.Text|drag VDMain.BaseControl 300 100 500 324 800 r|log LabelAngle.Text|" &
            "log GLB_OutlineRect.BoundingBox.MidPoint.x|log GLB_OutlineRect.BoundingBox.MidPoint.y|log GLB_OutlineRect.Rotation|log GLB_SourceImageRotation|click ButtonOk")
        Dim angles() As String = Logged(run, "LabelAngle.Text")
        Assert.Equal({"1°", "15°", "45°", "90°", "0°", "315°", "300°", "299°", "30°", "0°"}, angles.Take(10))
        Assert.Equal(270, Double.Parse(angles(10).TrimEnd("°"c), CultureInfo.InvariantCulture), 0)
        Assert.Equal(4.25, Numbers(run, "GLB_OutlineRect.BoundingBox.MidPoint.x")(0), 6)
        Assert.Equal(5.5, Numbers(run, "GLB_OutlineRect.BoundingBox.MidPoint.y")(0), 6)
        Dim rotation As Double = Numbers(run, "GLB_SourceImageRotation")(0)
        Assert.Equal(Numbers(run, "GLB_OutlineRect.Rotation")(0), rotation)
        Assert.Equal(rotation, Double.Parse(TilesData(run)(9)), 9)
    End Sub

    <Fact>
    Public Sub ExportDpiComboboxSetsTheDpiAndMarksThePageModified()
        'FinalTileDPI=200 is item 1 (Medium); item 2 is High, 300 DPI.
        Dim run As HostRun = RunPlaced("set ComboBoxExportDPI.SelectedIndex=1|log GLB_Modified|set ComboBoxExportDPI.SelectedIndex=2|log GLB_Modified|" & Import & "click ButtonOk")
        Assert.Equal({"False", "True"}, Logged(run, "GLB_Modified"))
        Dim data() As String = TilesData(run)
        'The 612 x 792 point page at 300 DPI in tiles of 500 pixels: 7 rows of 6.
        Assert.Equal({"7", "6", "300"}, data.Skip(19).Take(3))
        Assert.Equal(42, Directory.GetFiles(Path.Combine(run.TilesPath, "1", "Final")).Length)
    End Sub

    '---- the program's own rules, in this process ----

    'A 2 x 1 picture block inserted at 3,3 on a locked layer, and its outline.
    Private Shared Function PlacedInsert(ByRef outline_rect As vdRect) As vdInsert
        Dim doc As New vdDocument
        Dim block As New vdBlock
        doc.Blocks.Add(block)
        block.Entities.AddItem(New vdRect(doc, New gPoint(0, 0), 2, 1, 0))
        Dim layer As vdLayer = doc.Layers.Add("BACKGROUNDIMAGE")
        layer.Lock = True
        outline_rect = New vdRect(doc, New gPoint(3, 3), 2, 1, 0)
        Return New vdInsert(doc, block, New gPoint(3, 3), 0, 1, 1, 1) With {.Layer = layer}
    End Function

    <Fact>
    Public Sub AlignOutlineRectToPageMovesTheInsertsBoxAndTheOutlineFollows()
        Declare_Module.GLB_PageBoundary = New Declare_Module.RectDoubleType With {.x1 = 0.5, .y1 = 0.5, .x2 = 8, .y2 = 10.5}
        'Types 1 to 5: lower left, upper left, upper right, lower right, centre; any other leaves it.
        Dim expected(,) As Double = {{0.5, 0.5}, {0.5, 9.5}, {6, 9.5}, {6, 0.5}, {3.25, 5}, {3.25, 5}}
        Dim rect As vdRect = Nothing
        Dim insert As vdInsert = PlacedInsert(rect)
        For align_type As Integer = 1 To 6
            Module1.AlignOutlineRectToPage(rect, insert, align_type, False)
            Assert.Equal(expected(align_type - 1, 0), insert.BoundingBox.Left, 9)
            Assert.Equal(expected(align_type - 1, 1), insert.BoundingBox.Bottom, 9)
            Assert.Equal(insert.InsertionPoint.x, rect.InsertionPoint.x, 9)
            Assert.Equal(insert.InsertionPoint.y, rect.InsertionPoint.y, 9)
        Next
        Assert.True(insert.Layer.Lock)
        'Turned a quarter, the box (not the insertion point) goes to the corner.
        insert.Rotation = Math.PI / 2
        insert.Update()
        Module1.AlignOutlineRectToPage(rect, insert, 1, False)
        Assert.Equal(0.5, insert.BoundingBox.Left, 9)
        Assert.Equal(1.5, insert.InsertionPoint.x, 9)
        Assert.Equal(1.5, rect.InsertionPoint.x, 9)
    End Sub

    <Fact>
    Public Sub ScaleVDInsertToVDRectSizeMatchesTheOutlinesWidthAndPlace()
        Dim rect As vdRect = Nothing
        Dim insert As vdInsert = PlacedInsert(rect)
        rect.Width = 8
        rect.Height = 3
        rect.InsertionPoint = New gPoint(1, 2)
        Module1.ScaleVDInsertToVDRectSize(insert, rect)
        Assert.Equal({4.0, 4.0, 1, 2}, {insert.Xscale, insert.Yscale, insert.InsertionPoint.x, insert.InsertionPoint.y})
        Assert.True(insert.Layer.Lock)
    End Sub

    <Fact>
    Public Sub IsRadianValueInRangeIncludesBothEndsUnlessTheRangeCrossesZero()
        Assert.Equal({1, 1, 1, 0, 0}, {1.0, 1.5, 2.0, 0.9, 2.1}.Select(Function(v) Module1.IsRadianValueInRange(1, 2, v)))
        Assert.Equal({1, 1, 1, 0, 0}, {5.5, 6.0, 0.3, 0.5, 1.0}.Select(Function(v) Module1.IsRadianValueInRange(5.5, 0.5, v)))
    End Sub

    <Fact>
    Public Sub GetVDObjectOffsetsFromCursorMeasuresAlongTheRectsTurnedSides()
        Dim doc As New vdDocument
        Dim rect As New vdRect(doc, New gPoint(0, 0), 4, 2, 0)
        'From the insertion corner (grip 1): the change in width and height that puts the far corner at the cursor.
        Dim cases(,) As Double = {{5, 3, 1, 1}, {3, 1, -1, -1}, {-1, 1, -5, -1}}
        For i As Integer = 0 To 2
            Dim offset As gPoint = Module1.GetVDObjectOffsetsFromCursor(rect, New gPoint(cases(i, 0), cases(i, 1)), 1, 0)
            Assert.Equal({cases(i, 2), cases(i, 3)}, {offset.x, offset.y}, New Near)
        Next
        'From the opposite corner (any other grip): the width and height with that corner moved to the cursor.
        Dim far As gPoint = Module1.GetVDObjectOffsetsFromCursor(rect, New gPoint(3, 1), 0, 0)
        Assert.Equal({3.0, 1.0}, {far.x, far.y}, New Near)
        far = Module1.GetVDObjectOffsetsFromCursor(rect, New gPoint(5, 3), 0, 0)
        Assert.Equal({5.0, 3.0}, {far.x, far.y}, New Near)
        'Turned a quarter (the width going up), with the angle read from the label's ninth field when none is passed.
        Dim turned As New vdRect(doc, New gPoint(0, 0), 4, 2, Math.PI / 2) With {.Label = "0,0,0,0,0,0,0,0," & (Math.PI / 2).ToString("R", CultureInfo.InvariantCulture)}
        Dim offset_turned As gPoint = Module1.GetVDObjectOffsetsFromCursor(turned, New gPoint(-3, 5), 1)
        Assert.Equal({1.0, 1.0}, {offset_turned.x, offset_turned.y}, New Near)
    End Sub

End Class
