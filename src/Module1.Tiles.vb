Imports RWP564
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Control
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Render
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdFigures

Partial Module Module1

    'removes all tile files and source image from the specified folder
    Public Function ClearTileFolder(ByVal tile_path As String,
                                    Optional no_progress As Boolean = False) As String
        Try
            Dim errstr As String = ""

            ' A Nothing path throws on Trim; the exception is caught and its message returned.
            If tile_path.Trim = "" Then Return "Tile path not specified."
            ' A missing folder counts as nothing to clear, not as an error.
            If Not IO.Directory.Exists(tile_path) Then Return ""

            'get tile.dat
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*_Tiles.dat")
                ' A file that cannot be deleted stops the clearing with its error.
                errstr = DeleteFile(filePath)
                If errstr > "" Then Return errstr
                If Not no_progress Then IncrementProgressbar(1)
            Next

            'erase all tile files
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*.jpg")
                errstr = DeleteFile(filePath)
                If errstr > "" Then Return errstr
                If Not no_progress Then IncrementProgressbar(1)
            Next

            'Erase all aditional pdf files
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*.pdf")
                errstr = DeleteFile(filePath)
                If errstr > "" Then Return errstr
                If Not no_progress Then IncrementProgressbar(1)
            Next

        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    'counts all tile files and source images in the specified folder
    Public Function GetTileFileCountInFolder(ByVal tile_path As String, ByRef ret_count As Integer) As String
        Try

            If tile_path.Trim = "" Then Return "Tile path not specified."
            If Not IO.Directory.Exists(tile_path) Then Return ""

            'get tile.dat
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*_Tiles.dat")
                ' Adds to ret_count without resetting it, so the caller must start it at 0; the
                ' running total lets several counts be summed into one progress bar size.
                ret_count += 1
            Next

            'count all tile files
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*.jpg")
                ret_count += 1
            Next

            'count all aditional pdf files
            For Each filePath In IO.Directory.EnumerateFiles(tile_path, "*.pdf")
                ret_count += 1
            Next

        Catch ex As Exception
            Return ex.Message
        End Try

        Return ""
    End Function

    Public Function ClearDataFilesInFolder(ByVal dat_folder As String,
                                           Optional ByVal ignore_name As String = "") As String
        Try
            ' The kept file is matched by file name only, trimmed and case-insensitive; with the
            ' default empty name every .dat file is deleted.
            ignore_name = ignore_name.Trim.ToUpper
            If dat_folder.Trim = "" Then Return "Tile path not specified."
            If Not IO.Directory.Exists(dat_folder) Then Return ""

            ' GetFiles takes the full list before any deletion starts.
            For Each dat_path In System.IO.Directory.GetFiles(dat_folder, "*.dat")
                If ignore_name <> System.IO.Path.GetFileName(dat_path).Trim.ToUpper Then DeleteFile(dat_path)
                ' Progress advances for every .dat file found, including the kept one.
                IncrementProgressbar(1)
            Next
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    Public Function GetDataFileCountInFolder(ByVal dat_folder As String,
                                             ByRef ret_count As Integer,
                                             Optional ByVal ignore_name As String = "") As String
        Try
            ' Same case-insensitive file name match as ClearDataFilesInFolder; the kept file is
            ' not counted, and ret_count is added to, not reset.
            ignore_name = ignore_name.Trim.ToUpper
            If dat_folder.Trim = "" Then Return "Tile path not specified."
            If Not IO.Directory.Exists(dat_folder) Then Return ""

            For Each dat_path In System.IO.Directory.GetFiles(dat_folder, "*.dat")
                If ignore_name <> System.IO.Path.GetFileName(dat_path).Trim.ToUpper Then
                    ret_count += 1
                End If
            Next
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function
    Public Function DeleteFile(file_path As String) As String
        Try
            ' A file that is already gone is not an error; other failures come back as the message
            ' instead of being thrown.
            If IO.File.Exists(file_path) Then
                IO.File.Delete(file_path)
            End If
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    Public Function CreateDirectory(folder_path As String) As String
        Try
            ' Also creates missing parent folders and does nothing if the folder already exists.
            IO.Directory.CreateDirectory(folder_path)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    'returns a y-value based on up or down direction
    Public Function GetY(y As Integer, Optional direction As Int32 = 0) As Integer
        If direction = 0 Then
            Return y
        Else
            ' Flips y for the other direction: with a source height of 5000 and a tile size of
            ' 1000, y = 0 gives 3999; values below 0 are clamped to 0.
            Dim val As Integer = CInt(GLB_SourceImageHeight - y - 1 - GLB_TileSize)
            If val < 0 Then val = 0
            Return val
        End If
    End Function
    Public Function SaveClippedImage() As String
        With FrmMain.VDMain.BaseControl
            Try
                'fill the image
                .ActiveDocument.RenderingQuality = vdRender.RenderingQualityMode.HighQuality
                .ActiveDocument.RenderMode = vdRender.Mode.Render

                If IO.File.Exists(GLB_SourceImagePath) Then DeleteFile(GLB_SourceImagePath)

                ' The export area is fixed at 2,2 to 8,8 in world coordinates and converted to
                ' view coordinates before rendering.
                Dim clippingBox As New Box(New gPoint(2, 2), New gPoint(8, 8))
                ' A 12000 x 12000 bitmap at 4 bytes per pixel needs about 576 MB of memory.
                Using bitmap As New System.Drawing.Bitmap(12000, 12000)
                    Using graphic As Graphics = Graphics.FromImage(bitmap)

                        clippingBox.TransformBy(.ActiveDocument.ActiveLayOut.World2ViewMatrix)

                        .ActiveDocument.ActiveLayOut.RenderToGraphics(graphic, clippingBox, bitmap.Width, bitmap.Height)
                        Dim myEncoderParameter As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L)
                        Dim myImageCodecInfo As ImageCodecInfo = GetEncoderInfo("image/jpeg")

                        Dim myEncoderParameters As New EncoderParameters(1)
                        myEncoderParameters.Param(0) = myEncoderParameter

                        bitmap.SetResolution(GLB_TilesDPI(1), GLB_TilesDPI(1))
                        bitmap.Save(GLB_SourceImagePath, myImageCodecInfo, myEncoderParameters)
                    End Using
                End Using
            Catch ex As Exception
                MsgBox("ex error: " & ex.Message)
                Return ex.Message
            End Try
        End With
        ' An empty string is success; an error is shown in a message box and returned above.
        Return ""
    End Function
    Public Function LoadBackgroundImage(ByRef vd_pro As VectorDrawBaseControl,
                                        ByVal fit_page As Boolean,
                                        ByRef tiles_info As BackgroundImageTilesInfoType,
                                        redraw_screen As Boolean) As String
        Dim ret As String = ""

        ' The global block is replaced even when tile creation fails, but it is only added to the
        ' document on success.
        GLB_BackgroundImageBlock = New vdBlock

        'create the tiles
        ret = CreateBackgroundImageTilesVDBlock(vd_pro, GLB_TilesTempPath, tiles_info, "0", GLB_BackgroundImageBlock)

        If ret = "" Then
            vd_pro.ActiveDocument.Blocks.Add(GLB_BackgroundImageBlock)

            GLB_BackgroundImageInsert = New vdInsert(vd_pro.ActiveDocument, GLB_BackgroundImageBlock,
                                                     New gPoint(GLB_PageBoundary.x1,
                                                                GLB_PageBoundary.y1), 0, 1,
                                                                1, 1)
            vd_pro.ActiveDocument.ActiveLayOut.Entities.AddItem(GLB_BackgroundImageInsert)

            'set the scale to fit the image inside the page bounds
            Dim page_width As Double = 0
            Dim page_height As Double = 0

            Dim image_xscale As Double = 0
            Dim image_yscale As Double = 0
            Dim image_finalscale As Double = 0

            Dim bb As Box = Nothing

            If fit_page Then
                'calculate the image scale to fit the page bounds
                page_width = GLB_PageBoundary.x2 - GLB_PageBoundary.x1
                page_height = GLB_PageBoundary.y2 - GLB_PageBoundary.y1
                ' The insert still has scale 1 here, so the bounding box is the unscaled block
                ' size that the page ratios are taken from.
                bb = GLB_BackgroundImageInsert.BoundingBox
                image_xscale = page_width / bb.Width
                image_yscale = page_height / bb.Height
                ' The smaller ratio keeps the aspect ratio and fits both sides; a 420 x 297 page
                ' and a 1000 x 500 image give 0.42 and 0.594, so 0.42 is used.
                If image_xscale < image_yscale Then
                    image_finalscale = image_xscale
                Else
                    image_finalscale = image_yscale
                End If
            Else
                image_finalscale = tiles_info.SourceImageScale
            End If

            GLB_BackgroundImageInsert.Xscale = image_finalscale
            GLB_BackgroundImageInsert.Yscale = image_finalscale
            GLB_BackgroundImageInsert.Update()

            ' The insertion point is replaced by the stored position after scaling; the page
            ' boundary point given at creation does not affect the width and height read above.
            GLB_BackgroundImageInsert.InsertionPoint = New gPoint(tiles_info.SourceImageX, tiles_info.SourceImageY)

            GLB_BackgroundImageInsert.Update()
            GLB_BackgroundImageInsert.Layer = vd_pro.ActiveDocument.Layers.FindName("BACKGROUNDIMAGE")
            GLB_BackgroundImageInsert.Update()
            GLB_BackgroundImageInsert.Label = "BACKGROUNDIMAGE_" & GLB_PageId
            GLB_BackgroundImageInsert.Update()
            GLB_BackgroundImageInsert.ShowGrips = False
            GLB_BackgroundImageInsert.Update()

            ' Read before rotation is applied, so width and height are the unrotated size; the
            ' outline then gets the same rotation as the insert so the two stay aligned.
            bb = GLB_BackgroundImageInsert.BoundingBox

            'Draw cropbox
            Dim outline_box As New vdRect(vd_pro.ActiveDocument, GLB_BackgroundImageInsert.InsertionPoint, bb.Width, bb.Height, 0)
            outline_box.Layer = vd_pro.ActiveDocument.Layers.FindName("BACKGROUNDIMAGEOUTLINE")
            outline_box.PenColor = New vdColor(Drawing.Color.Black)
            outline_box.PenWidth = 0
            outline_box.ShowGrips = True
            outline_box.visibility = vdFigure.VisibilityEnum.Visible
            outline_box.HighLight = False
            outline_box.Rotation = tiles_info.SourceImageRotation

            GLB_OutlineRect = outline_box
            GLB_OutlineRect.Update()

            GLB_BackgroundImageInsert.Rotation = tiles_info.SourceImageRotation
            GLB_BackgroundImageInsert.Update()

            'add the bounds to the drawing
            vd_pro.ActiveDocument.ActiveLayOut.Entities.AddItem(GLB_OutlineRect)

            'get all other categories page and giveit to back
            MoveAllCategoryPagesToBack(vd_pro)

            'update the source image vars
            SetSourceImageVariables()

            If redraw_screen Then vd_pro.Redraw()
        Else
            ' Errors from block creation are prefixed so the caller can tell them from other
            ' messages.
            Return "Create block error: " & ret
        End If

        Return ret
    End Function

    'returns the  of rows and colums when splitting the suppplied rect to tiles with DPI accounted for
    Public Function CalcTilesRowColCount(ByVal dpi_value As Integer, crop_box As System.Drawing.RectangleF, full_tilesize As Integer, ByRef ret_rowcount As Integer, ByRef ret_colcount As Integer) As String
        ' A dpi_value of 0, or a tile size that rounds to 0 points, raises an exception here that
        ' is returned as the message, with both counts left at 0.
        Try
            ret_rowcount = 0
            ret_colcount = 0

            'row counter
            Dim dpi_tilesize As Integer = full_tilesize * (72 / dpi_value)

            ' Ceiling division so a partial tile at the edge still gets its own column; 1190 \ 500
            ' is 2, the remainder 190 adds a third.
            Dim col_count As Integer = crop_box.Width \ dpi_tilesize
            If crop_box.Width Mod dpi_tilesize <> 0 Then col_count = col_count + 1

            Dim row_count As Integer = crop_box.Height \ dpi_tilesize
            If crop_box.Height Mod dpi_tilesize <> 0 Then row_count = row_count + 1

            'set the origin
            ret_rowcount = row_count
            ret_colcount = col_count

        Catch ex As Exception
            Return ex.Message
        End Try

        Return ""
    End Function

    'captures a pdf page to jpg files for use als background image tiles
    'increment_progressbar - increments the progressbar for every capture made
    '[ret_rowcount and col_count are started from 1 and have the last row/col number in them); 
    Public Function CreateTilesFromPDFPage(ByVal file_path As String,
                                           ByVal password As String,
                                           ByVal page_number As Integer,
                                           ByVal dpi_value As Integer,
                                           ByVal tile_path As String,
                                           ByVal tile_basename As String,
                                           ByVal crop_box As System.Drawing.RectangleF,
                                           ByVal pdf_rotate As Integer,
                                           ByVal tile_size As Integer,
                                           ByVal increment_progressbar As Boolean,
                                           ByRef ret_rowcount As Integer,
                                           ByRef ret_colcount As Integer,
                                           ByRef ret_tileinfo() As TileInfoType,
                                           Optional ByVal print_debug As Boolean = False) As String
        Dim handle As Integer
        Dim scale As Double
        Dim pdf As New DebenuPDFLibrary64AX1811.PDFLibrary

        Try
            ret_rowcount = 0
            ret_colcount = 0
            If pdf Is Nothing Then Return "Unable to create PDF object."

            With pdf
                If .UnlockKey("YOUR-PDF-UNLOCK-KEY") <> 1 Then Return "Invalid PDF unlock key."

                'make sure the destination is ready
                If Not IO.Directory.Exists(tile_path) Then
                    CreateDirectory(tile_path)
                    If Not IO.Directory.Exists(tile_path) Then Return "The destination directory does not exist."
                End If

                scale = dpi_value / 72

                'Work out how to split the image into its tiles.
                Dim rows As Integer = 0
                Dim cols As Integer = 0

                'set compression
                .SetJPEGQuality(80)


                'Loop vars
                Dim current_pagenumber As Integer
                Dim new_pdfpage As Integer = 0
                Dim capture_pageid As Integer = 0
                Dim filename As String = ""
                Dim tile_filepath As String = ""
                Dim page_width As Integer = 0
                Dim page_height As Integer = 0
                Dim tiles As Integer = 0
                Dim tile_x As Integer = 0
                Dim tile_y As Integer = 0

                'get tile size at this DPI
                Dim dpi_tilesize As Integer = tile_size * (72 / dpi_value)
                Dim tile_width As Integer = 0
                Dim tile_height As Integer = 0


                'get our handle to the current pdf file.
                handle = .DAOpenFileReadOnly(file_path, password)
                If handle = 0 Then Return "Error opening the PDF file."

                'find the current page in the file (we will alway be using page 1 in the destination)
                current_pagenumber = .DAFindPage(handle, page_number)
                .DACloseFile(handle)

                CalcTilesRowColCount(dpi_value, crop_box, tile_size, rows, cols)

                'since the info values are filled with values from index 1, make it N + 1
                ReDim ret_tileinfo(rows * cols)

                Try
                    'set the origin
                    tile_y = CInt(crop_box.Y)
                    page_height = CInt(crop_box.Height)

                    ' Widths and heights here are in PDF points (72 per inch), so a tile of
                    ' dpi_tilesize points renders to about tile_size pixels; at 144 DPI, 500
                    ' points becomes 1000 pixels.
                    tile_height = dpi_tilesize
                    If tile_height > page_height Then tile_height = page_height

                    'loop through the rows
                    For y = 1 To rows
                        tile_x = CInt(crop_box.X)
                        page_width = CInt(crop_box.Width)

                        ' Width is reset at the start of every row because the column loop shrinks
                        ' it down to the last column's remainder.
                        tile_width = dpi_tilesize
                        If tile_width > page_width Then tile_width = page_width

                        'loop through the columns
                        For x = 1 To cols
                            tiles = tiles + 1

                            'make label name
                            filename = tile_basename & "_" & y.ToString & "_" & x.ToString & "_Tile.jpg"
                            tile_filepath = IO.Path.Combine(tile_path, filename)

                            'open the handle with every page, seems to be needed
                            handle = .DAOpenFileReadOnly(file_path, password)
                            If handle = 0 Then Return "Error opening the PDF file for capturing."

                            'Find the current page within the pdf again
                            current_pagenumber = .DAFindPage(handle, page_number)

                            ' Set the page box on the page to the rectangle of the clip.
                            ' We should do all the page boxes to make sure that changes
                            ' of ALL of them are reflected when drawn to a larger version.
                            .DASetPageBox(handle, current_pagenumber, 1, tile_x, tile_y, tile_x + tile_width, tile_y + tile_height)   ' Media box
                            .DASetPageBox(handle, current_pagenumber, 2, tile_x, tile_y, tile_x + tile_width, tile_y + tile_height)   ' Crop box
                            .DASetPageBox(handle, current_pagenumber, 3, tile_x, tile_y, tile_x + tile_width, tile_y + tile_height)   ' Bleed box
                            .DASetPageBox(handle, current_pagenumber, 4, tile_x, tile_y, tile_x + tile_width, tile_y + tile_height)   ' Trim box
                            .DASetPageBox(handle, current_pagenumber, 5, tile_x, tile_y, tile_x + tile_width, tile_y + tile_height)   ' ArtBox

                            ' Capture the page for later re-use.
                            capture_pageid = .DACapturePageEx(handle, current_pagenumber, 0)

                            ' Create a new page with the second part of the clip.
                            new_pdfpage = .DANewPage(handle)
                            ' Get the entire back page count for reference.
                            Dim total_pages As Integer = .DAGetPageCount(handle)

                            ' Set the actual page size for the large PDF.
                            .DASetPageSize(handle, new_pdfpage, tile_width, tile_height)
                            ' Draw the defined CAPTURE box on the page.

                            .DADrawCapturedPage(handle, capture_pageid, new_pdfpage, 0, 0, tile_width, tile_height)
                            ' Render the PDF to a Jpeg file.
                            .DARenderPageToFile(handle, new_pdfpage, 1, dpi_value, tile_filepath)
                            ' Close the PDF handle for the clip PDF.
                            .DACloseFile(handle)

                            'Store the tile width and height
                            ret_tileinfo(tiles).FileName = filename
                            ret_tileinfo(tiles).FileSize = CInt(FileLen(tile_filepath))
                            ret_tileinfo(tiles).TileWidth = tile_width
                            ret_tileinfo(tiles).TileHeight = tile_height

                            'increment the x origin
                            tile_x = tile_x + tile_width

                            'decrement the full width
                            page_width = page_width - tile_width

                            'change the width again when the width is smaller than the current tile width
                            If tile_width > page_width Then tile_width = page_width
                            If increment_progressbar Then IncrementProgressbar(1)
                        Next
                        'increment the y origin
                        tile_y = tile_y + tile_height

                        'decrement the full height
                        page_height = page_height - tile_height

                        'change the height again when the height is smaller than the current tile height
                        If tile_height > page_height Then tile_height = page_height
                    Next
                Catch ex As Exception
                    If handle <> 0 Then .DACloseFile(handle)
                    Return ex.Message
                End Try

                ' The row and column counts are only handed back after every tile was written; on
                ' any error they stay 0.
                ret_rowcount = rows
                ret_colcount = cols
            End With
        Catch ex As Exception
            If pdf IsNot Nothing Then
                If handle <> 0 Then pdf.DACloseFile(handle)
            End If
            Return ex.Message
        End Try


        Return ""
    End Function

    Public Function PrintPDFInfo(ByVal file_path As String, Optional ByVal caption As String = "") As String
        Dim handle As Integer
        Dim page_handle As Integer
        Dim page_count As Integer
        Dim width As Integer
        Dim height As Integer
        Dim hastrimbox As Integer, fShowTrimbox As Boolean = True
        Dim px1 As Integer, py1 As Integer, px2 As Integer
        Dim py2 As Integer
        Dim pdf As New DebenuPDFLibrary64AX1811.PDFLibrary

        Dim box As ByteArray

        Try
            If caption = "" Then caption = file_path

            If pdf Is Nothing Then Return "Unable to create PDF object."
            With pdf
                If .UnlockKey("YOUR-PDF-UNLOCK-KEY") <> 1 Then Return "Invalid PDF unlock key."

                Dim current_pagenumber = 0

                'get our handle to the current pdf file.
                handle = .DAOpenFileReadOnly(file_path, "")
                If handle = 0 Then Return "Error opening the PDF file."

                'go through each page
                page_count = .DAGetPageCount(handle)
                For i = 1 To page_count
                    ' Find the first page.
                    page_handle = .DAFindPage(handle, i)
                    If page_handle = 0 Then Continue For
                    'Get page size
                    width = CInt(.DAGetPageWidth(handle, page_handle))
                    height = CInt(.DAGetPageHeight(handle, page_handle))

                    'Save the Media Box if present
                    If .DAHasPageBox(handle, page_handle, 1) = 0 Then
                        px1 = CInt(.DAGetPageBox(handle, page_handle, 1, 2))
                        py1 = CInt(.DAGetPageBox(handle, page_handle, 1, 3))
                    End If

                    'Save the Crop Box if present
                    If (.DAHasPageBox(handle, page_handle, 2) = 0) Then  'If there is a crop box, use it.
                        px1 = CInt(.DAGetPageBox(handle, page_handle, 2, 2))
                        py1 = CInt(.DAGetPageBox(handle, page_handle, 2, 3))
                    End If
                    'Save the TrimBox if present
                    If (.DAHasPageBox(handle, page_handle, 3) = 0) Then  'If there is a Trim box, use it.
                        px1 = CInt(.DAGetPageBox(handle, page_handle, 3, 2))
                        py1 = CInt(.DAGetPageBox(handle, page_handle, 3, 3))
                    End If
                    'Save the BleedBox if present
                    If (.DAHasPageBox(handle, page_handle, 4) = 0) Then  'If there is Bleed box, use it.
                        px1 = CInt(.DAGetPageBox(handle, page_handle, 4, 2))
                        py1 = CInt(.DAGetPageBox(handle, page_handle, 4, 3))
                    End If
                    'Save the ArtBox if present
                    If (.DAHasPageBox(handle, page_handle, 5) = 0) Then  'If there is Art box, use it.
                        px1 = CInt(.DAGetPageBox(handle, page_handle, 5, 2))
                        py1 = CInt(.DAGetPageBox(handle, page_handle, 5, 3))
                    End If

                    box = New ByteArray

                Next
                .DACloseFile(handle)
            End With
        Catch ex As Exception
            If pdf IsNot Nothing Then
                If handle <> 0 Then pdf.DACloseFile(handle)
            End If
            Return ex.Message
        End Try

        Return ""
    End Function


    'fills the tileinfo array based on the tileinfo string, the string contains records separated by ; and
    'each record contains filename:size:width:height
    'returns an array of types where index 0 is empty, index 1 is the first tile
    Public Function FillTileInfoFromString(ByVal tileinfo_string As String) As TileInfoType()
        Dim acum_infos(0) As TileInfoType
        ' Empty or blank input gives a one-element array holding only slot 0.
        If tileinfo_string.Trim = "" Then Return acum_infos

        Dim infos() = tileinfo_string.Split(";"c)
        ' One slot per record plus slot 0, so record n lands at index n;
        ' "a.jpg:1200:500:500;b.jpg:800:190:500" gives 3 entries.
        ReDim acum_infos(infos.Count)
        acum_infos(0).Clear()
        For f = 0 To infos.GetUpperBound(0)
            acum_infos(f + 1).Clear()
            Dim vals() = infos(f).Split(":"c)
            ' A record without exactly four fields, such as the empty one after a trailing ";" or
            ' a name containing ":", is left cleared but keeps its slot, so the indices still line
            ' up with the tile numbers.
            If vals.Count = 4 Then
                acum_infos(f + 1).FileName = vals(0).Trim
                ' Val reads the leading number and gives 0 for text that is not numeric.
                acum_infos(f + 1).FileSize = CInt(Val(vals(1)))
                acum_infos(f + 1).TileWidth = CInt(Val(vals(2)))
                acum_infos(f + 1).TileHeight = CInt(Val(vals(3)))
            End If
        Next

        Return acum_infos
    End Function
    Public Sub FillTilesInfoWithCurrentValues(ByRef tiles_info As BackgroundImageTilesInfoType, tile_info As TileInfoType())
        Try
            tiles_info.Version = 1
            tiles_info.GUID = GLB_DataGUID
            tiles_info.EditingRowCount = GLB_TilesRowCount(0)
            tiles_info.EditingColCount = GLB_TilesColCount(0)
            tiles_info.EditingTileDPI = GLB_TilesDPI(0)
            tiles_info.SourceImagePath = GLB_SourceImagePath
            tiles_info.SourceImagePageNumber = GLB_SourceImagePageNumber
            tiles_info.SourceImageScale = GLB_SourceImageScale
            tiles_info.SourceImageRotation = GLB_SourceImageRotation
            tiles_info.SourceImageX = GLB_SourceImageX
            tiles_info.SourceImageY = GLB_SourceImageY
            tiles_info.SourceImageCropbox.X = GLB_SourceImageCropBox.X
            tiles_info.SourceImageCropbox.Y = GLB_SourceImageCropBox.Y
            tiles_info.SourceImageCropbox.Width = GLB_SourceImageCropBox.Width
            tiles_info.SourceImageCropbox.Height = GLB_SourceImageCropBox.Height
            tiles_info.TileSize = GLB_TileSize
            tiles_info.TileDirection = GLB_TileDirection
            tiles_info.TileJPGQuality = GLB_TileJPGQuality

            ReDim tiles_info.EditingTileFileInfo(0)
            If tile_info IsNot Nothing Then
                ' Same upper bound as the source, so CopyTo copies every entry, including slot 0.
                ReDim tiles_info.EditingTileFileInfo(tile_info.GetUpperBound(0))
                tile_info.CopyTo(tiles_info.EditingTileFileInfo, 0)
            End If

        Catch ex As Exception
            ' On any failure the whole record is cleared instead of being left half filled.
            tiles_info.Clear()
        End Try
    End Sub
End Module
