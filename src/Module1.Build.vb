' Turns one page of a source PDF into the drawing's background tiles, and keeps the drawing's
' layers, paper lookup and form controls in step with that background. BuildAll drives the main
' path. It extracts the page to a temporary PDF in the second tiles folder and clears the page's
' own rotation. AdjustPDFPageInFile then rotates, offsets and resizes it to match the background
' insert. Finally it removes the insert, block and images from the document and rasterises the
' page once per tiles DPI setting, writing the tiles data file. Most methods read and write shared
' GLB_ globals and FrmMain controls, so ValidateBackgroundTileFiles, SetControlsEnabled and
' GetPaperObject depend on state left by the build and by CreateLayers.
Imports System.IO
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdPrimaries

Partial Module Module1

    ''' <summary>
    ''' Opens the file in direct-access mode and adds a new page that holds a rotated capture of the
    ''' chosen page, sized to the rotated page's bounding box. The new page is then reshaped by
    ''' proportion and scale, and the changes are appended to the same file. It returns "" on
    ''' success or an error text. The ByRef sizes come back as the final new page size in points.
    ''' </summary>
    Public Function AdjustPDFPageInFile(ByVal file_path As String, ByVal page_number As Integer, ByVal final_proportion As Single, ByVal final_scale As Double, ByVal page_xofs72dpi As Double, ByVal page_yofs72dpi As Double, ByVal rotate_degrees As Double, ByVal rotatepivot_index As Integer, ByRef ret_pagewidth As Integer, ByRef ret_pageheight As Integer) As String
        Dim pdf_lib As New DebenuPDFLibrary64AX1811.PDFLibrary
        Dim pdf_id As Integer = 0
        Dim orig_page_id As Integer = 0
        Dim new_page_id As Integer = 0
        Dim new_page_width As Integer
        Dim new_page_height As Integer
        Dim result As Double
        Dim capture_id As Integer

        Try

            If pdf_lib Is Nothing Then
                Return "Unable to create PDF object."
            End If

            With pdf_lib
                ' The library must be unlocked before any DA call, and 1 is the only success value
                ' accepted.
                result = .UnlockKey("YOUR_PDF_LIBRARY_UNLOCK_KEY")
                If result <> 1 Then
                    Return "Invalid PDF unlock key."
                End If

                pdf_id = .DAOpenFile(file_path, "")
                If pdf_id = 0 Then
                    Return "Invalid PDF Id."
                End If
                Dim page_count As Integer = .DAGetPageCount(pdf_id)

                ' Only the upper bound is tested here; a page id of 0 from DAFindPage is rejected
                ' just below.
                If page_number > page_count Then
                    Return "Page number out of range."
                End If

                orig_page_id = .DAFindPage(pdf_id, page_number)

                If orig_page_id = 0 Then
                    Return "Page not found." & vbCrLf
                End If

                ' The ByRef outputs briefly hold the original page size, rounded by CInt. They are
                ' reused as the capture's draw size before being replaced by the rotated size.
                ret_pagewidth = CInt(.DAGetPageWidth(pdf_id, orig_page_id))
                ret_pageheight = CInt(.DAGetPageHeight(pdf_id, orig_page_id))

                .DASetPageBox(pdf_id, orig_page_id, 1, 0.0, 0.0, ret_pagewidth, ret_pageheight)

                new_page_id = .DANewPage(pdf_id)
                .DASetPageSize(pdf_id, new_page_id, ret_pagewidth, ret_pageheight)

                ' The rectangle is never added to a document; it only measures the page's extents
                ' after rotation.
                Dim rect_page As New VectorDraw.Professional.vdFigures.vdRect(Nothing, New gPoint(0.0, 0.0), ret_pagewidth, ret_pageheight, 0.0)

                'rotate
                Dim rot_pivotpt As gPoint
                ' Index 0, which is what BuildAll passes, rotates about the page centre; any other
                ' value rotates about the rectangle's insertion point at (0,0).
                If rotatepivot_index = 0 Then
                    rot_pivotpt = rect_page.BoundingBox.MidPoint
                Else
                    rot_pivotpt = rect_page.InsertionPoint
                End If
                ' Translating the pivot to the origin, rotating, then translating back gives a
                ' rotation about the pivot. For example, a 612×792 page turned 90° about its
                ' centre ends with a 792×612 bounding box.
                Using trans As New Matrix
                    trans.TranslateMatrix(-1.0 * rot_pivotpt)
                    trans.RotateZMatrix(DegreesToRadians(rotate_degrees))
                    trans.TranslateMatrix(rot_pivotpt)
                    rect_page.Transformby(trans)
                    rect_page.Update()
                End Using
                Dim page_new_bb = rect_page.BoundingBox
                new_page_width = CInt(page_new_bb.Width)
                new_page_height = CInt(page_new_bb.Height)
                ' The new page is resized only when rotation changed the rounded extents, as at
                ' 90° or 45°.
                If (new_page_width <> ret_pagewidth) Or (new_page_height <> ret_pageheight) Then
                    .DASetPageSize(pdf_id, new_page_id, new_page_width, new_page_height)
                End If
                ' Rotation about the centre can push the box below zero: the 612×792 page at 90°
                ' has Left -90 and Bottom 90. Subtracting these places the rotated page's
                ' lower-left corner on the new page's origin.
                Dim orig_page_xofs As Double = page_new_bb.Left
                Dim orig_page_yofs As Double = page_new_bb.Bottom

                capture_id = .DACapturePageEx(pdf_id, orig_page_id, 0)
                ' The captured page is drawn at its unrotated size and turned by the same angle.
                ' The anchor is the rotated insertion point relative to the box corner, shifted by
                ' the caller's point offsets.
                .DADrawRotatedCapturedPage(pdf_id, capture_id, new_page_id, rect_page.InsertionPoint.x - orig_page_xofs + page_xofs72dpi, rect_page.InsertionPoint.y - orig_page_yofs + page_yofs72dpi, ret_pagewidth, ret_pageheight, rotate_degrees)

                ret_pagewidth = new_page_width
                ret_pageheight = new_page_height

                ' A proportion of 0 keeps the rotated size. Below or above 1 the width becomes
                ' height × proportion, so 1224 × 0.75 gives 918 (the caller's scale is taken from
                ' the heights). Exactly 1 squares both sides to the larger one.
                If final_proportion <> 0 Then
                    If CSng(ret_pagewidth / ret_pageheight) <> final_proportion Then
                        If final_proportion < 1.0 Then
                            ret_pagewidth = CInt(ret_pageheight * final_proportion)
                        ElseIf final_proportion > 1.0 Then
                            ret_pagewidth = CInt(ret_pageheight * final_proportion)
                        Else
                            If ret_pagewidth > ret_pageheight Then
                                ret_pageheight = ret_pagewidth
                            ElseIf ret_pageheight > ret_pagewidth Then
                                ret_pagewidth = ret_pageheight
                            End If
                        End If
                        .DASetPageSize(pdf_id, new_page_id, ret_pagewidth, ret_pageheight)
                    End If
                End If

                ' Both sides are multiplied and rounded; a 918×1224 page at 0.5 becomes 459×612.
                If final_scale <> 1.0 Then
                    ret_pagewidth = CInt(ret_pagewidth * final_scale)
                    ret_pageheight = CInt(ret_pageheight * final_scale)
                    .DASetPageSize(pdf_id, new_page_id, ret_pagewidth, ret_pageheight)
                End If

                ' Zeroing the id after a successful append skips the close in Finally. Every
                ' earlier return leaves it set, so the file is closed there.
                result = .DAAppendFile(pdf_id)
                If result <> 1.0 Then
                    Return "Error saving the pdf file changes. Error code (" & vbCrLf & vbCrLf & .LastErrorCode & ")."
                End If
                pdf_id = 0
            End With

        Catch ex As Exception
            ' Exceptions become the returned message, and Finally still closes an open file.
            Return ex.Message

        Finally
            If pdf_id <> 0 Then pdf_lib.DACloseFile(pdf_id)
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Draws random base names and appends the extension until none exists in the folder, then
    ''' returns the bare name or the full path. A blank extension becomes "tmp". Any exception, such
    ''' as a Nothing extension failing on Trim, yields "".
    ''' </summary>
    Public Function GetUniqueRandomFilename(ByVal file_path As String, ByVal file_extension As String, ByVal return_fullpath As Boolean) As String
        Try
            Dim file_name As String = ""
            If file_extension.Trim = "" Then file_extension = "tmp"
            Do
                file_name = Path.GetFileNameWithoutExtension(Path.GetRandomFileName()) & "." & file_extension
            Loop While File.Exists(Path.Combine(file_path, file_name))
            If return_fullpath Then file_name = Path.Combine(file_path, file_name)
            Return file_name
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Checks every tile listed in tile_info against the files in tile_path. Returns 0 when all
    ''' match. A blank or different GUID gives -1, a missing file -2, a size mismatch -3, a Nothing
    ''' bitmap -4, and wrong pixel dimensions or any exception -5.
    ''' </summary>
    Public Function ValidateBackgroundTileFiles(ByVal tile_path As String,
                                                ByVal data_guid As String,
                                                ByRef tile_info As BackgroundImageTilesInfoType) As Integer
        Try
            Dim row_loop As Integer = 0
            Dim col_loop As Integer = 0
            Dim tile_count As Integer = 0
            Dim file_path As String = ""

            tile_count = 0
            If (data_guid.Trim = "") Or (tile_info.GUID.Trim = "") Or (data_guid <> tile_info.GUID) Then
                Return -1
            End If
            ' Tiles are numbered from 1 in row-major order, so with 3 columns, row 2 column 1 is
            ' entry 4. The first failing tile stops the check.
            For row_loop = 1 To tile_info.EditingRowCount
                For col_loop = 1 To tile_info.EditingColCount
                    tile_count += 1
                    file_path = Path.Combine(tile_path, tile_info.EditingTileFileInfo(tile_count).FileName)
                    If (Not File.Exists(file_path)) Then
                        Return -2
                    End If
                    If (FileLen(file_path) <> tile_info.EditingTileFileInfo(tile_count).FileSize) Then
                        Return -3
                    End If
                    ' Decoding each bitmap is what makes an unreadable image file land in the -5
                    ' catch.
                    Using bmp As New System.Drawing.Bitmap(file_path)
                        If (bmp Is Nothing) Then
                            Return -4
                        End If
                        If (bmp.Width <> tile_info.EditingTileFileInfo(tile_count).TileWidth) Or (bmp.Height <> tile_info.EditingTileFileInfo(tile_count).TileHeight) Then
                            Return -5
                        End If
                    End Using
                    ' The progress bar advances once per fully checked tile.
                    IncrementProgressbar(1)
                Next col_loop
            Next row_loop
            Return 0

        Catch ex As Exception
            Return -5
        End Try

    End Function

    ''' <summary>
    ''' Marks the drawing modified and takes the outline rectangle and background insert out of the
    ''' active layout. The image definitions used by vdImage entities in the background block are
    ''' removed from the document's Images before the block itself is removed.
    ''' </summary>
    Public Sub RemoveBackgroundImage()
        GLB_Modified = True
        With FrmMain.VDMain.BaseControl.ActiveDocument
            If (Not GLB_OutlineRect Is Nothing) Then
                .ActiveLayOut.Entities.RemoveItem(GLB_OutlineRect)
                GLB_OutlineRect = Nothing
            End If
            If (Not GLB_BackgroundImageInsert Is Nothing) Then
                .ActiveLayOut.Entities.RemoveItem(GLB_BackgroundImageInsert)
                GLB_BackgroundImageInsert = Nothing
            End If
            If (Not GLB_BackgroundImageBlock Is Nothing) Then
                Dim index As Integer
                For index = 0 To GLB_BackgroundImageBlock.Entities.Count - 1
                    If (GLB_BackgroundImageBlock.Entities(index)._TypeName.ToUpper = "VDIMAGE") Then
                        Dim imgdef As vdImageDef = CType(GLB_BackgroundImageBlock.Entities(index), VectorDraw.Professional.vdFigures.vdImage).ImageDefinition
                        .Images.RemoveItem(imgdef)
                    End If
                Next index
                .Blocks.RemoveItem(GLB_BackgroundImageBlock)
            End If
        End With
    End Sub

    ''' <summary>
    ''' An invalid path gives "" instead of an exception. A root or Nothing path returns whatever
    ''' the framework call gives, which is Nothing.
    ''' </summary>
    Public Function GetDirectoryName(ByVal temp_path As String) As String
        Dim s As String = ""
        Try
            s = System.IO.Path.GetDirectoryName(temp_path)
        Catch ex As Exception
            s = ""
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Items are added in the enumeration order of GLB_DPI.Items, so a combo index lines up with
    ''' that position.
    ''' </summary>
    Public Sub FillDPICombobox(ByRef combo_box As ComboBox)
        combo_box.Items.Clear()
        With GLB_DPI
            For Each itm In .Items
                combo_box.Items.Add(itm.Description)
            Next itm
        End With
    End Sub

    Public Sub SetControlsEnabled(Optional force_setting As Integer = -1)

        ' Any negative value means -1 and any positive value means 1. So 1 enables everything, 0
        ' disables everything, and -1 (the default) derives each group from current state.
        If force_setting < 0 Then
            force_setting = -1
        ElseIf force_setting > 0 Then
            force_setting = 1
        End If
        With FrmMain
            Dim enable1 As Boolean = False
            Dim enable2 As Boolean = False
            Dim enable3 As Boolean = False
            Dim enable4 As Boolean = False
            If (force_setting = 1) Then
                enable1 = True
                enable2 = True
                enable3 = True
                enable4 = True
            ElseIf (force_setting <> 0) Then
                ' Removing and the main property panels need a background insert and block, and
                ' process type 3 turns them off.
                enable1 = ((Not ((GLB_ProcessType = 3) Or (GLB_BackgroundImageInsert Is Nothing) Or (GLB_BackgroundImageBlock Is Nothing))))
                ' GLB_PaperObject.Width is read only after the null test passes, because AndAlso
                ' skips its right side when the combined left side is False.
                enable2 = ((GLB_ProcessType = 0) And (Not GLB_PaperObject Is Nothing) AndAlso (GLB_PaperObject.Width > 0))
                enable3 = ((GLB_ProcessType = 1) And (Not GLB_PaperObject Is Nothing) AndAlso (GLB_PaperObject.Width > 0))
                enable4 = ((Not GLB_ProcessType = 3) AndAlso (Not GLB_PaperObject Is Nothing) AndAlso (GLB_PaperObject.Width > 0))
            End If
            .ButtonImageRemove.Enabled = enable1
            .PanelProperties2.Enabled = enable1
            .PanelProperties3.Enabled = enable1
            .PanelProperties4.Enabled = enable1
            .PanelProperties5.Enabled = enable1
            .PanelProperties6.Enabled = enable2
            .PanelProperties7.Enabled = enable3
            .PanelProperties8.Enabled = enable1
            ' While enable4 is False the document's FreezeActions is set, and zoom is disabled
            ' alongside it.
            .VDMain.BaseControl.ActiveDocument.FreezeActions = (Not enable4)
            .ToolStripZoom.Enabled = enable4
            .ButtonOk.Enabled = enable1
        End With

    End Sub

    ''' <summary>
    ''' The label and right-hand text box are usable only while the custom scale ratio is selected.
    ''' </summary>
    Public Sub SetScaleRatioControlsEnabled()
        With FrmMain
            Dim enable1 As Boolean = IsCustomScaleRatioSelected()
            .LabelScaleRatioLeft.Enabled = enable1
            .TextEditScaleRatioRight.Enabled = enable1
        End With
    End Sub

    Public Function BuildAll() As String
        Dim s As String = ""
        Dim temp_filepath As String = ""
        Try
            ' Without a background insert there is nothing to build and no error is reported.
            If GLB_BackgroundImageInsert Is Nothing Then Return ""
            Dim tile_row_count As Integer = 0
            Dim tile_col_count As Integer = 0
            Dim img_rotation As Double = 0.0
            ' Both passes' counts start at zero, so a pass that fails or never runs leaves 0 rows
            ' and columns.
            GLB_TilesRowCount(0) = 0
            GLB_TilesColCount(0) = 0
            GLB_TilesRowCount(1) = 0
            GLB_TilesColCount(1) = 0
            Dim page_boundary As RectDoubleType = GLB_PageBoundary
            ' The boundary is shifted so its lower-left corner is the origin; x1=10, x2=110
            ' becomes 0 and 100.
            With page_boundary
                Dim xs_diff As Double = .x1
                .x1 = 0.0
                .x2 -= xs_diff
                Dim ys_diff As Double = .y1
                .y1 = 0.0
                .y2 -= ys_diff
            End With
            ' Drawing lengths are turned into PDF points by length × 72 × pdf_to_page_scale. With
            ' Xscale 0.01 and DPI 200, page_to_pdf_scale is 2, so a 10-unit offset becomes 360
            ' points. A zero scale or DPI makes the inverse infinite.
            Dim page_to_pdf_scale As Double = Math.Abs(GLB_BackgroundImageInsert.Xscale) * GLB_TilesDPI(0)
            Dim pdf_to_page_scale As Double = 1 / page_to_pdf_scale
            Dim pdf_width As Integer = 0
            Dim pdf_height As Integer = 0
            Dim orig_pdf_rotation As Integer = 0
            Dim adjusted_pdf_width As Integer = 0
            Dim adjusted_pdf_height As Integer = 0
            Dim bbox As Box
            Dim bbox2 As Box

            bbox = GLB_BackgroundImageInsert.BoundingBox
            ' The insert's bounds are expressed relative to the paper margin corner, matching the
            ' shifted page boundary.
            bbox2 = New Box(New gPoint(bbox.Left - GLB_PaperMarginLeft, bbox.Bottom - GLB_PaperMarginBottom), New gPoint(bbox.Right - GLB_PaperMarginLeft, bbox.Top - GLB_PaperMarginBottom))
            Dim final_scale As Double = 1.0
            Dim xofs72dpi As Double = 0.0
            Dim yofs72dpi As Double = 0.0
            Dim scale_proportion As Single = 0.0
            Dim prop As Double = 0.0

            ' When the image covers the whole page on both axes, the crop rectangle moves into the
            ' image instead of moving the page. A Left of -20 gives x1 = 20 and x2 = width + 20.
            If (bbox2.Left <= 0.0) And (bbox2.Left + bbox2.Width >= page_boundary.x2) And
               (bbox2.Bottom <= 0.0) And (bbox2.Bottom + bbox2.Height >= page_boundary.y2) Then
                If bbox2.Left < 0.0 Then
                    page_boundary.x1 += -bbox2.Left
                    page_boundary.x2 += -bbox2.Left
                ElseIf bbox2.Left > 0.0 Then
                    page_boundary.x1 = 0.0
                    page_boundary.x2 = page_boundary.x2 - bbox2.Left
                End If
                If bbox2.Bottom < 0.0 Then
                    page_boundary.y1 += -bbox2.Bottom
                    page_boundary.y2 += -bbox2.Bottom
                ElseIf bbox2.Bottom > 0.0 Then
                    page_boundary.y1 = 0.0
                    page_boundary.y2 = page_boundary.y2 - bbox2.Bottom
                End If
            ElseIf ((bbox2.Left <= 0.0) Or (bbox2.Left + bbox2.Width >= page_boundary.x2)) And
                   ((bbox2.Bottom <= 0.0) Or (bbox2.Bottom + bbox2.Height >= page_boundary.y2)) Then
                ' When the image reaches or passes at least one edge on each axis, only its
                ' offset, in points, is passed on.
                xofs72dpi = bbox2.Left * 72.0 * pdf_to_page_scale
                yofs72dpi = bbox2.Bottom * 72.0 * pdf_to_page_scale
            Else
                ' Otherwise the image lies inside the page, so the page's width-to-height
                ' proportion and a fitting scale are passed as well.
                xofs72dpi = bbox2.Left * 72.0 * pdf_to_page_scale
                yofs72dpi = bbox2.Bottom * 72.0 * pdf_to_page_scale
                Dim page_width As Double = page_boundary.x2 - page_boundary.x1
                Dim page_height As Double = page_boundary.y2 - page_boundary.y1
                scale_proportion = CSng(page_width / page_height)
                ' For a page of 800×600 units and an image of 400×400, scale_proportion is 1.333.
                ' The width-based scale of 2 is replaced by the height-based 1.5.
                final_scale = page_width / bbox2.Width
                If page_height / bbox2.Height / final_scale <> 0.0 Then
                    final_scale = page_height / bbox2.Height
                End If
                If final_scale > 1.0 Then
                    prop *= 1.0 / final_scale
                End If
            End If

            ' The temporary PDF goes to the second tiles folder as a full path, so Finally can
            ' delete it on every exit.
            temp_filepath = GetUniqueRandomFilename(GLB_TilesPath(1), "pdf", True)
            ' Extraction reports the page size and its own rotation; any non-empty result deletes
            ' the temp file and ends the build.
            s = ExtractPDFPageFromFile(GLB_SourceImagePath, GLB_SourceImagePassword, GLB_SourceImagePageNumber, temp_filepath, pdf_width, pdf_height, orig_pdf_rotation)
            If s > "" Then
                DeleteFile(temp_filepath)
                Return "Error extracting the PDF page."
            End If
            ' The page's own rotation is cleared first so that only the insert's rotation is
            ' applied by AdjustPDFPageInFile. The extracted file holds the page as its page 1.
            If orig_pdf_rotation <> 0 Then
                SetPDFPageRotationInFile(temp_filepath, 1, 0)
            End If
            ' The insert's rotation is stored in radians, while the PDF call takes degrees. The
            ' pivot index 0 rotates about the page centre.
            img_rotation = RadiansToDegrees(GLB_BackgroundImageInsert.Rotation)
            s = AdjustPDFPageInFile(temp_filepath, 1, scale_proportion, final_scale, xofs72dpi, yofs72dpi, img_rotation, 0, adjusted_pdf_width, adjusted_pdf_height)
            If s > "" Then
                DeleteFile(temp_filepath)
                Return "Error positioning the PDF page."
            End If

            ' The insert, its block and every image are removed once the PDF page is ready, so the
            ' tiles built below replace the raster background.
            With FrmMain.VDMain.BaseControl.ActiveDocument
                .ActiveLayOut.Entities.RemoveItem(GLB_BackgroundImageInsert)
                GLB_BackgroundImageInsert = Nothing
                .Blocks.RemoveItem(GLB_BackgroundImageBlock)
                GLB_BackgroundImageBlock = Nothing
                .Blocks.Purge()
                .Images.RemoveAll()
                .Images.Purge()
            End With
            ClearTileFolder(GLB_TilesPath(0), True)
            Dim tile_index As Integer
            ' Two passes, one per tiles folder and DPI setting. prop is reused here to hold that
            ' pass's DPI.
            For tile_index = 0 To 1
                prop = GLB_TilesDPI(tile_index)
                Dim page_rect As RectangleF = Nothing
                ' A proportion means the adjusted page was reshaped, so the whole page is tiled.
                ' Otherwise the page boundary converted to points is the crop: with a factor of
                ' 0.5, a 0–100 unit width becomes 3600 points.
                If scale_proportion <> 0 Then
                    page_rect = New RectangleF(0.0F, 0.0F, adjusted_pdf_width, adjusted_pdf_height)
                Else
                    page_rect = New RectangleF(CSng(page_boundary.x1 * 72.0 * pdf_to_page_scale),
                                               CSng(page_boundary.y1 * 72.0 * pdf_to_page_scale),
                                               CSng((page_boundary.x2 - page_boundary.x1) * 72.0 * pdf_to_page_scale),
                                               CSng((page_boundary.y2 - page_boundary.y1) * 72.0 * pdf_to_page_scale))
                End If

                ' Row and column counts come from the crop and tile size, and the progress bar is
                ' sized to their product.
                CalcTilesRowColCount(CInt(prop), page_rect, GLB_TileSize, tile_row_count, tile_col_count)
                SetPanelProgressbar(tile_row_count * tile_col_count * 1, 500, 74, SystemColors.Control, SystemColors.ControlText, New Font("Microsoft Sans Serif", 11))
                ShowPanelProgressbar(True, "Building the background image ...", 1, 0, -100)
                Wait(300)

                Dim new_tiles(0) As TileInfoType
                s = CreateTilesFromPDFPage(temp_filepath, GLB_SourceImagePassword, 1,
                                           CInt(prop),
                                           GLB_TilesPath(tile_index),
                                           GLB_PageId,
                                           page_rect,
                                           0, GLB_TileSize, True, tile_row_count, tile_col_count, new_tiles, False)

                ' Counts are stored only for a successful pass, and the data file is rewritten
                ' after each pass. A new GUID is drawn first while the drawing is marked modified.
                If s = "" Then
                    GLB_TilesRowCount(tile_index) = tile_row_count
                    GLB_TilesColCount(tile_index) = tile_col_count
                    If GLB_Modified Then
                        GLB_DataGUID = Guid.NewGuid.ToString("B")
                    End If
                    s = CreateTilesDataFile()
                End If
                ' A failed pass ends the build with its error.
                If s > "" Then Exit For
            Next
            ' The data file is written again with the GUID taken last, so the two still match.
            If (s = "") AndAlso (GLB_Modified) Then
                GLB_DataGUID = Guid.NewGuid.ToString("B")
                s = CreateTilesDataFile()
            End If
        Catch ex As Exception
            Return ex.Message
        Finally
            ' The temp PDF is removed whether the build succeeds, fails or throws.
            DeleteFile(temp_filepath)
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Purges unused layers, then finds or adds each fixed layer and sets its lock and freeze
    ''' state. Existing layers are reused rather than recreated. Layer "0" becomes the active layer,
    ''' the background image and paper layers are locked, and the page's category layers 0–5 and
    ''' PROPERTIES are frozen.
    ''' </summary>
    Public Sub CreateLayers()
        Dim layer_name As String
        Dim layer As vdLayer
        With FrmMain.VDMain.BaseControl.ActiveDocument
            .Layers.Purge()

            layer_name = "0"
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Lock = False
            layer.Frozen = False
            layer.Update()
            FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayer = layer

            layer_name = "BACKGROUNDIMAGEOUTLINE"
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Lock = False
            layer.Frozen = False
            layer.Update()

            layer_name = "BACKGROUNDIMAGE"
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Lock = True
            layer.Frozen = False
            layer.Lock = True
            layer.Update()

            layer_name = GetLayerNameForCategoryType(1, 0, "PAPER_" & GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = False
            layer.Lock = True

            layer_name = GetLayerNameForCategoryType(1, 0, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = GetLayerNameForCategoryType(1, 1, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = GetLayerNameForCategoryType(1, 2, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = GetLayerNameForCategoryType(1, 3, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = GetLayerNameForCategoryType(1, 4, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = GetLayerNameForCategoryType(1, 5, GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Frozen = True

            layer_name = "PROPERTIES"
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then layer = .Layers.Add(layer_name)
            layer.Lock = True
            layer.Frozen = True
            layer.Update()
        End With
    End Sub

    ''' <summary>
    ''' The header already holds text, so a blank line follows it and each image name gets its own
    ''' line.
    ''' </summary>
    Public Sub DisplayImageNames()
        Dim s As String = "Image Names:" & vbCrLf
        Dim imgs = FrmMain.VDMain.BaseControl.ActiveDocument.Images
        For index = 0 To imgs.Count - 1
            If (s > "") Then
                s &= vbCrLf
            End If
            s &= imgs.Item(index).Name
        Next index
        imgs = Nothing
        MsgBox(s)
    End Sub

    ''' <summary>
    ''' Each layer appears as its name followed by its Frozen and Lock values, one per line.
    ''' </summary>
    Public Sub DisplayLayerNames()
        Dim s As String = ""
        Dim layrs = FrmMain.VDMain.BaseControl.ActiveDocument.Layers
        For index = 0 To layrs.Count - 1
            If (s > "") Then
                s &= vbCrLf
            End If
            s &= layrs.Item(index).Name & " (" & layrs.Item(index).Frozen & ", " & layrs.Item(index).Lock & ")"
        Next index
        layrs = Nothing
        MsgBox(s)
    End Sub

    ''' <summary>
    ''' The entity count is shown in a separate box before the list of label and layer name pairs.
    ''' </summary>
    Public Sub DisplayEntitiesInfo()
        Dim s As String = "Entities:"
        Dim ents = FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities
        MsgBox("entity count: " & ents.Count)
        For index = 0 To ents.Count - 1
            If (s > "") Then
                s &= vbCrLf
            End If
            s &= ents.Item(index).Label & ", " & ents.Item(index).Layer.Name
        Next index
        ents = Nothing
        MsgBox(s)

    End Sub

    ''' <summary>
    ''' Looks on the page's paper layer for the rectangle labelled "PAPER_" plus the id, or
    ''' "PAPERWORKRECT_" plus the id when get_workrect is set. It returns Nothing when none matches.
    ''' </summary>
    Public Function GetPaperObject(ByVal page_id As String,
                                   Optional get_workrect As Boolean = False) As VectorDraw.Professional.vdFigures.vdRect

        Dim ret_val As VectorDraw.Professional.vdFigures.vdRect = Nothing

        Dim current_lock_layer_method As Integer
        With FrmMain.VDMain.BaseControl.ActiveDocument
            ' LockLayerMethod is set to 1 only for this selection, and the previous value is put
            ' back before returning.
            current_lock_layer_method = CInt(.LockLayerMethod)
            .LockLayerMethod = 1
            Using filter As New vdFilterObject
                filter.Layers.AddItem(GetLayerNameForCategoryType(1, 0, "PAPER_" & page_id))
                Using objs As New VectorDraw.Professional.vdCollections.vdSelection("temp_getpaperobject")
                    ' The temporary selection is unregistered from the document and emptied before
                    ' disposal, so it adds no named selection.
                    objs.SetUnRegisterDocument(FrmMain.VDMain.BaseControl.ActiveDocument)
                    objs.FilterSelect(filter)
                    With objs
                        ' Scanning from the end returns the match with the highest index, and
                        ' labels are uppercased before comparing.
                        For i = .Count - 1 To 0 Step -1
                            If get_workrect Then
                                If (objs.Item(i).Label.ToUpper = "PAPERWORKRECT_" & page_id) Then
                                    ret_val = objs.Item(i)
                                    Exit For
                                End If
                            Else
                                If (objs.Item(i).Label.ToUpper = "PAPER_" & page_id) Then
                                    ret_val = objs.Item(i)
                                    Exit For
                                End If
                            End If
                        Next i
                    End With
                    objs.RemoveAll()
                End Using
            End Using
            .LockLayerMethod = current_lock_layer_method
        End With

        Return ret_val

    End Function

End Module
