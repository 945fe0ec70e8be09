Imports System.IO
Imports VectorDraw
Imports VectorDraw.Actions
Imports VectorDraw.Geometry
Imports VectorDraw.Professional
Imports VectorDraw.Professional.ActionUtilities
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Professional.Control
Imports VectorDraw.Professional.Extensions.General
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Render
Imports VectorDraw.Serialize
Imports RWP564.RWPDLL

Partial Module Module1

#Region " PROCEDURES "
    ''' <summary>
    ''' Returns an empty string on success, otherwise a message for the first problem found. The
    ''' data file is only written after every tile has passed its checks.
    ''' </summary>
    Public Function CreateTilesDataFile() As String

        Try

            Dim tiles_file_path As String = ""
            Dim file_name As String = ""
            ' Tile entries are 1-based, so element 0 stays unused and rows*cols+1 elements are
            ' allocated. A 3x4 grid fills entries 1 to 12.
            Dim tiles_info(GLB_TilesRowCount(0) * GLB_TilesColCount(0)) As TileInfoType
            Dim file_info As System.IO.FileInfo
            Dim file_index As Integer = 0

            file_index = 0
            ' Tiles are visited row by row, then column by column. The second loop below,
            ' ReadTilesDataFile and CreateBackgroundImageTilesVDBlock all rebuild the same 1-based
            ' index in this order.
            For i As Integer = 1 To GLB_TilesRowCount(0)
                For j As Integer = 1 To GLB_TilesColCount(0)

                    file_name = GLB_PageId & "_" & i.ToString & "_" & j.ToString & "_Tile.jpg"

                    tiles_file_path = Path.Combine(GLB_TilesPath(0), file_name)

                    If System.IO.File.Exists(tiles_file_path) = False Then
                        Return "The editing tile '" & file_name & "' does not exist."
                    End If

                    file_info = New System.IO.FileInfo(tiles_file_path)

                    If file_info.Length = 0 Then
                        Return "The editing tile '" & file_name & "' is empty."
                    End If

                    file_index += 1

                    tiles_info(file_index).FileName = file_name
                    ' CInt throws an OverflowException for a file larger than Integer.MaxValue
                    ' bytes, and the Catch below turns it into the returned message.
                    tiles_info(file_index).FileSize = CInt(file_info.Length)

                    ' The Bitmap constructor throws on a file that is not a readable image, and
                    ' that also ends up as the returned message.
                    Using bmp As Bitmap = New Bitmap(tiles_file_path)

                        If bmp.Width = 0 Or bmp.Height = 0 Then
                            Return "The image size of the editing tile '" & file_name & "' is invalid."
                        End If

                        tiles_info(file_index).TileWidth = bmp.Width
                        tiles_info(file_index).TileHeight = bmp.Height

                    End Using

                Next
            Next

            Using sw As StreamWriter = New StreamWriter(Path.Combine(GLB_TilesPagePath, GLB_PageId & "_Tiles.dat"))

                Dim line_value As String = ""
                ' The line order written here is the order ReadTilesDataFile reads back, one value
                ' per line, so adding, removing or reordering a field means changing both
                ' functions together. Index 0 of the row, column and DPI arrays holds the editing
                ' tiles and index 1 holds the final result. Decimals are written with a dot, as Val
                ' reads them.
                line_value = "1.0" & vbCrLf _
                    & GLB_DataGUID & vbCrLf _
                    & GLB_PageId & vbCrLf _
                    & GLB_TilesRowCount(0).ToString & vbCrLf _
                    & GLB_TilesColCount(0).ToString & vbCrLf _
                    & GLB_TilesDPI(0).ToString & vbCrLf _
                    & GLB_SourceImagePath & vbCrLf _
                    & GLB_SourceImagePageNumber.ToString & vbCrLf _
                    & GLB_SourceImageScale.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageRotation.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageX.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageY.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageCropBox.X.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageCropBox.Y.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageCropBox.Width.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_SourceImageCropBox.Height.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf _
                    & GLB_TileSize.ToString & vbCrLf _
                    & GLB_TileDirection.ToString & vbCrLf _
                    & GLB_TileJPGQuality.ToString & vbCrLf _
                    & GLB_TilesRowCount(1).ToString & vbCrLf _
                    & GLB_TilesColCount(1).ToString & vbCrLf _
                    & GLB_TilesDPI(1).ToString & vbCrLf

                sw.Write(line_value)

                file_index = 0
                For i As Integer = 1 To GLB_TilesRowCount(0)
                    For j As Integer = 1 To GLB_TilesColCount(0)

                        file_index += 1

                        sw.Write(tiles_info(file_index).FileName.Trim & vbCrLf)
                        sw.Write(tiles_info(file_index).FileSize.ToString & vbCrLf)
                        sw.Write(tiles_info(file_index).TileWidth.ToString & vbCrLf)
                        sw.Write(tiles_info(file_index).TileHeight.ToString & vbCrLf)

                    Next
                Next

            End Using

        Catch ex As Exception
            ' Any exception, including one thrown while writing, is returned as its message rather
            ' than raised.
            Return ex.Message
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Returns an empty string on success or the first validation message. ret_tilesinfo is cleared
    ''' first, so after a failure it holds only the fields read before the bad line.
    ''' </summary>
    Public Function ReadTilesDataFile(ByVal file_path As String, ByRef ret_tilesinfo As BackgroundImageTilesInfoType) As String

        Try

            ret_tilesinfo.Clear()

            Dim file_index As Integer = 0

            Using sr As StreamReader = New StreamReader(file_path)

                ' Val returns 0 for an empty or non-numeric line, so such a line fails the range
                ' checks instead of throwing. It also stops at the first non-numeric character, so
                ' "3abc" reads as 3.
                ret_tilesinfo.Version = Val(sr.ReadLine) 'file version
                If ret_tilesinfo.Version < 1 Or ret_tilesinfo.Version > 2 Then
                    Return "Invalid version number."
                End If

                ' ReadLine returns Nothing at the end of the stream, and calling Length or Trim on
                ' it throws. The Catch then returns that exception's message.
                ret_tilesinfo.GUID = sr.ReadLine 'GUID
                If ret_tilesinfo.GUID.Length <> 38 Then 'VD GUIDs are 38 characters in length
                    Return "Invalid GUID."
                End If

                ret_tilesinfo.BaseName = sr.ReadLine 'base layout name
                If ret_tilesinfo.BaseName.Trim = "" Then
                    Return "Invalid base name."
                End If

                ' CInt rounds half to even, so a line of "2.5" becomes 2 and passes.
                ret_tilesinfo.EditingRowCount = CInt(Val(sr.ReadLine)) 'rows
                If ret_tilesinfo.EditingRowCount < 1 Or ret_tilesinfo.EditingRowCount > 99 Then
                    Return "Invalid editing row count."
                End If

                ret_tilesinfo.EditingColCount = CInt(Val(sr.ReadLine)) 'columns
                If ret_tilesinfo.EditingColCount < 1 Or ret_tilesinfo.EditingColCount > 99 Then
                    Return "Invalid editing column count."
                End If

                ret_tilesinfo.EditingTileDPI = CInt(Val(sr.ReadLine)) 'tiles dpi
                If ret_tilesinfo.EditingTileDPI < 72 Or ret_tilesinfo.EditingTileDPI > 700 Then
                    Return "Invalid editing tile dpi setting."
                End If

                ret_tilesinfo.SourceImagePath = sr.ReadLine 'source image file path
                If ret_tilesinfo.SourceImagePath.Trim = "" Then
                    Return "Invalid source image path."
                End If

                ret_tilesinfo.SourceImagePageNumber = CInt(Val(sr.ReadLine)) 'source image page number
                If ret_tilesinfo.SourceImagePageNumber < 1 Then
                    Return "Invalid source image page number."
                End If

                ret_tilesinfo.SourceImageScale = Val(sr.ReadLine) 'source image scale value
                ' Zero is accepted here, and only negative scales are rejected.
                If ret_tilesinfo.SourceImageScale < 0.0 Then
                    Return "Invalid source image scale value."
                End If

                ' Rotation, insertion point and crop box are taken as read, with no range check.
                ret_tilesinfo.SourceImageRotation = Val(sr.ReadLine) 'source image rotation angle in radians
                ret_tilesinfo.SourceImageX = Val(sr.ReadLine) 'source image insertion pt x coordinate
                ret_tilesinfo.SourceImageY = Val(sr.ReadLine) 'source image insertion pt y coordinate

                ret_tilesinfo.SourceImageCropbox.X = CSng(Val(sr.ReadLine)) 'source image cropbox bounds
                ret_tilesinfo.SourceImageCropbox.Y = CSng(Val(sr.ReadLine)) 'source image cropbox bounds
                ret_tilesinfo.SourceImageCropbox.Width = CSng(Val(sr.ReadLine)) 'source image cropbox bounds
                ret_tilesinfo.SourceImageCropbox.Height = CSng(Val(sr.ReadLine)) 'source image cropbox bounds

                ret_tilesinfo.TileSize = CInt(Val(sr.ReadLine)) 'tile size value in inches
                If ret_tilesinfo.TileSize < 1 Then
                    Return "Invalid tile size."
                End If

                ret_tilesinfo.TileDirection = CInt(Val(sr.ReadLine)) 'direction in which to tile across image (0 = top down, 1 = bottom up)
                If ret_tilesinfo.TileDirection < 0 Or ret_tilesinfo.TileDirection > 1 Then
                    Return "Invalid tile direction."
                End If

                ret_tilesinfo.TileJPGQuality = CInt(Val(sr.ReadLine)) 'tile jpg quality setting
                If ret_tilesinfo.TileJPGQuality < 1 Or ret_tilesinfo.TileJPGQuality > 100 Then
                    Return "Invalid jpg quality."
                End If

                ret_tilesinfo.FinalRowCount = CInt(Val(sr.ReadLine)) 'number of rows in the result after jointing the tiles
                If ret_tilesinfo.FinalRowCount < 1 Or ret_tilesinfo.FinalRowCount > 99 Then
                    Return "Invalid row count."
                End If

                ret_tilesinfo.FinalColCount = CInt(Val(sr.ReadLine)) 'number of columns in the result after jointing the tiles
                If ret_tilesinfo.FinalColCount < 1 Or ret_tilesinfo.FinalColCount > 99 Then
                    Return "Invalid col count."
                End If

                ret_tilesinfo.FinalTileDPI = CInt(Val(sr.ReadLine)) 'tiles dpi
                If ret_tilesinfo.FinalTileDPI < 72 Or ret_tilesinfo.FinalTileDPI > 700 Then
                    Return "Invalid final tile dpi setting."
                End If

                ' The layout matches CreateTilesDataFile: entry 0 is unused and entries 1 to
                ' rows*cols are read in row-major order. Both counts are bounded to 1..99 above,
                ' so the array holds at most 9802 elements.
                ReDim ret_tilesinfo.EditingTileFileInfo(ret_tilesinfo.EditingRowCount * ret_tilesinfo.EditingColCount)

                file_index = 0
                For i As Integer = 1 To ret_tilesinfo.EditingRowCount
                    For j As Integer = 1 To ret_tilesinfo.EditingColCount

                        file_index += 1

                        ret_tilesinfo.EditingTileFileInfo(file_index).FileName = sr.ReadLine.Trim
                        ret_tilesinfo.EditingTileFileInfo(file_index).FileSize = CInt(Val(sr.ReadLine))
                        ret_tilesinfo.EditingTileFileInfo(file_index).TileWidth = CInt(Val(sr.ReadLine))
                        ret_tilesinfo.EditingTileFileInfo(file_index).TileHeight = CInt(Val(sr.ReadLine))

                    Next
                Next

            End Using

        Catch ex As Exception
            Return ex.Message
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Places one image figure per tile, left to right within a row and row after row in increasing
    ''' y. Returns an empty string on success; after a failure, ret_block keeps the tiles added so
    ''' far.
    ''' </summary>
    Public Function CreateBackgroundImageTilesVDBlock(ByRef vd_pro As VectorDrawBaseControl, _
                                          ByVal source_folder As String, _
                                          ByRef tiles_info As BackgroundImageTilesInfoType, _
                                          ByVal layer_name As String, _
                                          ByRef ret_block As vdPrimaries.vdBlock) As String

        CreateBackgroundImageTilesVDBlock = ""

        Dim file_path As String = ""
        Dim file_name As String = ""

        Dim img_width As Double = 0
        Dim img_height As Double = 0

        Dim x_loc As Double = 0
        Dim y_loc As Double = 0

        Dim total_images As Integer = 0

        If ret_block Is Nothing Then
            CreateBackgroundImageTilesVDBlock = "The return vdBlock has not been specified."
            Exit Function
        End If

        If tiles_info.EditingRowCount = 0 Or tiles_info.EditingColCount = 0 Then
            CreateBackgroundImageTilesVDBlock = "No rows or columns are specified."
            Exit Function
        End If

        With vd_pro

            ' This sets the JPG quality on the whole active document, not only on these tiles.
            .ActiveDocument.ImageSaveJPGQuality = 100

            For i As Integer = 1 To tiles_info.EditingRowCount
                ' Each row restarts at x 0, while y keeps accumulating.
                x_loc = 0

                For j As Integer = 1 To tiles_info.EditingColCount 'reference tile array list for file name on how to arrange in the block

                    total_images += 1

                    ' total_images follows the same 1-based row-major numbering as the data file,
                    ' so row i, column j reads entry (i-1)*cols+j.
                    file_name = tiles_info.EditingTileFileInfo(total_images).FileName

                    file_path = Path.Combine(source_folder, file_name)

                    If System.IO.File.Exists(file_path) = False Then
                        CreateBackgroundImageTilesVDBlock = "The tile " & file_name & " could not be found."
                        Exit Function
                    End If

                    Dim tmp_vd_layer As vdPrimaries.vdLayer = .ActiveDocument.Layers.FindName(layer_name)
                    If tmp_vd_layer Is Nothing Then 'layer not found so create it
                        tmp_vd_layer = New vdPrimaries.vdLayer(.ActiveDocument, layer_name)
                        .ActiveDocument.Layers.AddItem(tmp_vd_layer)
                    End If

                    Using tmp_img As vdFigures.vdImage = New vdFigures.vdImage() 'create an empty image figure
                        tmp_img.SetUnRegisterDocument(.ActiveDocument)
                        tmp_img.setDocumentDefaults()
                        tmp_img.Label = "BACKGROUNDIMAGE_TILE_" & i.ToString & "_" & j.ToString
                        tmp_img.Layer = tmp_vd_layer
                        tmp_img.InsertionPoint = New gPoint(x_loc, y_loc)
                        tmp_img.HighLight = False

                        tmp_img.ImageDefinition = .ActiveDocument.Images.Add(file_path) 'set the raster image
                        tmp_img.Display = VdConstImg.ImageAndFrame
                        tmp_img.Update()

                        img_width = tmp_img.ImageDefinition.Width
                        img_height = tmp_img.ImageDefinition.Height

                        tmp_img.Width = img_width
                        tmp_img.Update()

                        ' The figure built here is disposed at End Using, so only its clone is
                        ' kept in the block.
                        ret_block.Entities.AddItem(tmp_img.Clone(vd_pro.ActiveDocument)) 'create a temp copy of the raster image figure

                    End Using

                    ' The next tile starts at this tile's right edge, so tile widths of 800 and
                    ' 600 place the third tile at x 1400.
                    x_loc += img_width
                    IncrementProgressbar(1)

                Next

                ' The row step is the height of the last tile in the row, so the tiles of a row
                ' are expected to share one height.
                y_loc += img_height

            Next

        End With

    End Function

    ''' <summary>
    ''' Returns the grip index under the point only when that grip belongs to vd_figure, otherwise
    ''' -1. For a dimension, grip 2 also gives -1.
    ''' </summary>
    Public Function GetVDObjectGripIndex(ByRef vd_pro As VectorDrawBaseControl, _
                                         ByRef vd_figure As vdPrimaries.vdFigure, _
                                         ByVal X As Double, _
                                         ByVal Y As Double) As Integer
        Dim grip_index As Integer

        If vd_figure Is Nothing = False Then
            If vd_figure Is vd_pro.ActiveDocument.GetGripFromPoint(New gPoint(X, Y), grip_index) Then
                If vd_figure._TypeName = "VDDIMENSION" Then
                    If grip_index = 2 Then 'we shouldn't track arrow grips, they are linked to the line start and end grips so we'll just let the rectangle handle grip 1, and the dim line handle grip 0
                        Return -1 'do nothing
                    Else
                        Return grip_index
                    End If
                Else
                    Return grip_index
                End If
            Else
                Return -1 'do nothing
            End If

        End If

        Return -1 'do nothing

    End Function

    ''' <summary>
    ''' Counts the selected items, with each text box or dimension box counted once however many of
    ''' its parts are selected. Returns 0 when the named selection does not exist.
    ''' </summary>
    Public Function GetTotalObjectsInSelectionSet(ByRef vd_pro As VectorDrawBaseControl, _
                                 Optional ByVal set_name As String = "0") As Integer

        Dim total_in_set As Integer = 0

        Dim total_dim_boxes As Integer = 0

        Dim found_index As Integer = 0

        Dim obj_state As Integer = 0

        Dim dim_box_value As String = ""

        Dim dim_boxes_added(0) As String

        With vd_pro

            Using sset As vdSelection = .ActiveDocument.Selections.FindName(set_name)

                If sset Is Nothing Then 'the selection set does not exists
                    Return 0
                End If

                With sset

                    For i = 0 To .Count - 1

                        obj_state = ConvertProjectModule.IsObjectPartOfTextBox(.Item(i).URL)

                        Select Case obj_state

                            Case 0 'object is not a sub-component of a vdtextbox figure

                            Case ConvertProjectModule.MLTB_primary 'object is sub-component of textbox figure and is the default line of text 

                                dim_box_value = .Item(i).Handle.ToString

                            Case Else 'object is sub-component of a dimension box that has a leader line

                                ' Parts of a box with a leader share the second Chr(127)-separated
                                ' field of their URL, which serves as the key for that box.
                                dim_box_value = GetStringPartFromStringByPosition(.Item(i).URL, 2, Chr(127))

                        End Select

                        Select Case obj_state

                            Case Is <> 0

                                ' dim_boxes_added collects the keys seen so far, and a result of 0
                                ' means this key is new.
                                found_index = IsStringInStringArray(dim_box_value, dim_boxes_added, 0)

                                If found_index = 0 Then 'we added only once for every dim_box_value
                                    AddStringToStringArray(dim_box_value, dim_boxes_added)
                                    total_dim_boxes += 1
                                End If

                            Case 0

                                ' Plain objects are counted one each, with no de-duplication.
                                total_dim_boxes += 1

                        End Select

                    Next

                End With

            End Using

        End With

        Return total_dim_boxes

    End Function

    ''' <summary>
    ''' Drags vd_rect while the left button is held, then moves vd_insert to the rectangle's final
    ''' insertion point. During the drag the original is hidden, a blue copy stays at the start
    ''' position, and the moving rectangle is drawn only as a temporary overlay.
    ''' </summary>
    Public Sub MoveOutlineRectWithMouseProcedure(ByRef vd_rect As vdFigures.vdRect, _
                                                 ByRef vd_insert As vdFigures.vdInsert, _
                                                 ByRef cursor_pt As gPoint)

        If GetMouseButton() <> 1 Then Exit Sub

        If vd_insert Is Nothing Then Exit Sub
        If vd_rect Is Nothing Then Exit Sub

        GLB_Modified = True

        vd_rect.ShowGrips = False
        vd_rect.visibility = vdFigure.VisibilityEnum.Invisible
        vd_rect.Update()

        Using copy_rect As vdFigures.vdRect = vd_rect.Clone(Nothing)

            With copy_rect

                .visibility = vdFigure.VisibilityEnum.Visible
                .PenColor.FromRGB(0, 0, 255)
                .Update()

                vd_rect.Document.ActiveLayOut.Entities.AddItem(copy_rect)
                copy_rect.Invalidate()

            End With

            Dim orthomode As Integer

            If GetAsyncKeyState(Keys.ShiftKey) <> 0 Then
                orthomode = -1 'orthomode on
            Else
                orthomode = -2 'orthomode off
            End If

            Dim ccs_pt As gPoint = cursor_pt
            ' Offsets are applied as the change since the previous position, so the total movement
            ' is the sum of these steps.
            Dim ccs_pt_prev As gPoint = ccs_pt

            System.Windows.Forms.Application.DoEvents()

            Using sset As vdSelection = New vdSelection("0")

                sset.AddItem(vd_rect, False)

                Do While GetMouseButton() <> 0 'mouse button is down

                    ccs_pt = vd_rect.Document.CCS_CursorPos

                    If ccs_pt.x <> ccs_pt_prev.x Or ccs_pt.y <> ccs_pt_prev.y Then 'only draw when point has changed

                        If orthomode = -1 Then 'orthomode is on

                            ' Ortho keeps whichever axis has moved less since the drag began at
                            ' its previous value. A drag of 10 across and 3 up keeps only the
                            ' horizontal movement.
                            If Math.Abs(ccs_pt.x - cursor_pt.x) < Math.Abs(ccs_pt.y - cursor_pt.y) Then
                                ccs_pt.x = ccs_pt_prev.x
                            Else
                                ccs_pt.y = ccs_pt_prev.y
                            End If

                        End If

                        OffsetSelectionSet(sset, ccs_pt.x - ccs_pt_prev.x, ccs_pt.y - ccs_pt_prev.y)

                        SetPositionLabel(vd_rect, 0)
                        vd_rect.Document.DrawScreenTemporary(sset)
                        ccs_pt_prev = CType(ccs_pt.Clone, gPoint)

                    End If

                    ' A short pause keeps the loop from spinning at full speed while the button is
                    ' held.
                    Wait(2)

                Loop

                ' The reference copy is removed from the layout before the Using block disposes
                ' it.
                vd_rect.Document.ActiveLayOut.Entities.RemoveItem(copy_rect)

            End Using

        End Using

        ' The layer is unlocked only for this move, and its previous lock state is restored
        ' afterwards.
        Dim saved_lock As Boolean = vd_insert.Layer.Lock
        vd_insert.Layer.Lock = False
        vd_insert.InsertionPoint = vd_rect.InsertionPoint
        vd_insert.Update()
        vd_insert.Layer.Lock = saved_lock

        vd_rect.ShowGrips = True
        vd_rect.visibility = vdFigure.VisibilityEnum.Visible
        vd_rect.Update()

        vd_rect.Document.Redraw(True)
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Reports the size as if unrotated by setting Rotation to 0 on a clone, leaving the object
    ''' itself untouched. A 10 by 5 rectangle rotated 90 degrees reports 10 by 5 instead of its 5 by
    ''' 10 bounding box.
    ''' </summary>
    Public Sub GetVDObjectSize(ByRef vd_rect As Object, _
                                            ByRef ret_width As Double, _
                                            ByRef ret_height As Double)


        Using copy_vd_rect As Object = vd_rect.Clone(Nothing)

            ' Objects without a Rotation member throw here; the error is ignored and their
            ' bounding box is measured as it is.
            Try
                copy_vd_rect.Rotation = 0
            Catch ex As Exception

            End Try

            copy_vd_rect.update()

            Dim bbox As Geometry.Box = copy_vd_rect.BoundingBox

            ret_width = bbox.Right - bbox.Left
            ret_height = bbox.Top - bbox.Bottom

        End Using

    End Sub

    ''' <summary>
    ''' Builds the four corners from insertion point, width and height, then rotates them about the
    ''' insertion point by Rotation. Vertex 0 is the insertion corner and vertex 2 the opposite one.
    ''' </summary>
    Public Function GetVDRectRectangularCorners(ByRef vd_rect As vdFigures.vdRect) As Geometry.Vertexes

        Dim pts(1) As gPoint

        Using rect_poly As vdFigures.vdPolyline = New vdFigures.vdPolyline

            'do this to not rotate the rect clockwise when resizing
            '    Here    Here

            '  |-------------|
            '  |             |
            '  |             |
            '  |-------------|
            '    Here    Here

            pts(0) = vd_rect.InsertionPoint
            rect_poly.AppendVertex(New Vertex(pts(0)))

            pts(1) = New gPoint(pts(0).x + vd_rect.Width, pts(0).y)
            rect_poly.AppendVertex(New Vertex(pts(1)))

            pts(0) = New gPoint(pts(1).x, pts(1).y + vd_rect.Height)
            rect_poly.AppendVertex(New Vertex(pts(0)))

            pts(1) = New gPoint(pts(0).x - vd_rect.Width, pts(0).y)
            rect_poly.AppendVertex(New Vertex(pts(1)))

            Using mat As Geometry.Matrix = New Geometry.Matrix

                mat.TranslateMatrix(-1.0 * vd_rect.InsertionPoint)
                mat.RotateZMatrix(vd_rect.Rotation)
                mat.TranslateMatrix(vd_rect.InsertionPoint)

                rect_poly.Transformby(mat)

            End Using

            Return rect_poly.VertexList

        End Using

    End Function

    ''' <summary>
    ''' Returns 1 when radian_value lies in the arc from radian_start to radian_end, otherwise 0.
    ''' Values are expected within 0 to 2π.
    ''' </summary>
    Public Function IsRadianValueInRange(ByVal radian_start As Double, _
                                         ByVal radian_end As Double, _
                                         ByVal radian_value As Double) As Integer

        ' A start above the end means the arc crosses 0: start 5.5 and end 0.5 accept 6.0 and 0.3
        ' but reject 1.0. Here the end is exclusive, while in the other branch both ends are
        ' inclusive.
        If radian_end < radian_start Then 'pass over radian 0 value

            If radian_value >= radian_start And radian_value < 2 * Math.PI Then
                Return 1
            ElseIf radian_value < radian_end Then
                Return 1
            End If

        Else

            If radian_value >= radian_start And radian_value <= radian_end Then
                Return 1
            End If

        End If

        Return 0

    End Function

    ''' <summary>
    ''' Returns the cursor's distance from the chosen corner along the rectangle's rotated width and
    ''' height axes, less the current size. grip_index 1 measures from vertex 0 and any other value
    ''' from vertex 2. Returns (0, 0) when the lines do not intersect.
    ''' </summary>
    Public Function GetVDObjectOffsetsFromCursor(ByRef vd_rect As vdFigures.vdRect, _
                                                 ByRef cursor_gpt As gPoint, _
                                                 ByVal grip_index As Integer, _
                                                 Optional ByVal rotate_radians As Double = -99999) As gPoint

        Dim vertexes As Vertexes = New Vertexes 'will hold the vertexes setting of the vdRect
        Dim ret_mouse_offset As gPoint = New gPoint(0, 0) 'will hold the new offset value between the vdRect corner grip and the cursor_gpt.  It will indicate how far out of line and distance the vdRect is from the cursor_gpt

        Dim cursor_corner_radians As Double = 0.0 'will hold the radian value of the angle between the last rect corner and the cursor_gpt.  It will be used to check if the x offset is within the bounds of the rectangle
        Dim intersect_gpts As gPoints = New gPoints

        ' -99999 marks an angle that was not passed in, and the angle is then read from the ninth
        ' comma-separated field of the label.
        If rotate_radians = -99999 Then rotate_radians = GetValueFromStringByPosition(vd_rect.Label, 9, ",")

        vertexes = GetVDRectRectangularCorners(vd_rect) 'i simulate the rectangle's actual corner grip points with the addition of the code above.  The actual grip point is a little whacky

        Using cursor_line As New vdFigures.vdLine(vd_rect.Document), _
              corner_line As New vdFigures.vdLine(vd_rect.Document)

            'back perpendicular from corner grip to cursor

            If grip_index = 1 Then
                cursor_corner_radians = Globals.GetAngle(cursor_gpt, New gPoint(vertexes(0).x, vertexes(0).y))
            Else
                cursor_corner_radians = Globals.GetAngle(cursor_gpt, New gPoint(vertexes(2).x, vertexes(2).y))
            End If

            With cursor_line
                .StartPoint = cursor_gpt
                .EndPoint = New gPoint(cursor_gpt.x + 1.0, cursor_gpt.y)
                .Rotate(.StartPoint, rotate_radians - (Math.PI / 2))
                cursor_line.Update()
            End With

            With corner_line

                If grip_index = 1 Then
                    .StartPoint = vertexes(0)
                    .EndPoint = New gPoint(vertexes(0).x + 1.0, vertexes(0).y)
                Else
                    .StartPoint = vertexes(2)
                    .EndPoint = New gPoint(vertexes(2).x - 1.0, vertexes(2).y)
                End If

                .Rotate(.StartPoint, rotate_radians)
                corner_line.Update()

            End With

            ' VdIntExtendBoth treats both one-unit lines as unbounded, so their meeting point, the
            ' foot of the perpendicular from the cursor, is found even outside them.
            cursor_line.IntersectWith(corner_line, VdConstInters.VdIntExtendBoth, intersect_gpts) 'get the intersection of tmp and _tmp line, it will be the point on the cursor_line where the cursor_gpt is perpendicular(90 degree angle) to

            If intersect_gpts Is Nothing = True OrElse intersect_gpts.Count = 0 Then

                Return New gPoint(0, 0)

            End If

            If grip_index = 1 Then

                ret_mouse_offset.x = intersect_gpts(0).Distance2D(New gPoint(vertexes(0).x, vertexes(0).y)) 'distance perpendicular from the starting corner grip to cursor

                If IsRadianValueInRange(RotateRadiansValue(rotate_radians, Math.PI / 2), _
                                        RotateRadiansValue(RotateRadiansValue(rotate_radians, Math.PI / 2), Math.PI), _
                                        cursor_corner_radians) = 0 Then

                    ret_mouse_offset.x = -1.0 * ret_mouse_offset.x

                End If

                ' From the insertion corner the result is the change in width, so a foot 12 units
                ' along a 10 unit wide rectangle gives an x offset of 2.
                ret_mouse_offset.x = ret_mouse_offset.x - vd_rect.Width

                'get the distance from cursor to the first corner vertex point.  The result will be used to basically resize the object from the movement of the mouse.  The size of the object will be handled by moving the corner grip by the change in positioning of the mouse.

                ret_mouse_offset.y = intersect_gpts(0).Distance2D(cursor_gpt)

                ' The Integer result is used as a condition here, with any non-zero value counting
                ' as True.
                If IsRadianValueInRange(rotate_radians, RotateRadiansValue(rotate_radians, Math.PI), cursor_corner_radians) Then
                    ret_mouse_offset.y = -1.0 * ret_mouse_offset.y
                End If

                ret_mouse_offset.y = ret_mouse_offset.y - vd_rect.Height

            Else

                ret_mouse_offset.x = intersect_gpts(0).Distance2D(New gPoint(vertexes(2).x, vertexes(2).y)) 'distance perpendicular from the starting corner grip to cursor

                If IsRadianValueInRange(RotateRadiansValue(rotate_radians, Math.PI / 2), _
                                        RotateRadiansValue(RotateRadiansValue(rotate_radians, Math.PI / 2), Math.PI), _
                                        cursor_corner_radians) Then

                    ret_mouse_offset.x = -1.0 * ret_mouse_offset.x

                End If

                ' From the opposite corner the measured distance is subtracted from the width
                ' instead.
                ret_mouse_offset.x = vd_rect.Width - ret_mouse_offset.x


                'get the distance from cursor to the first corner vertex point.  The result will be used to basically resize the object from the movement of the mouse.  The size of the object will be handled by moving the corner grip by the change in positioning of the mouse.

                ret_mouse_offset.y = intersect_gpts(0).Distance2D(cursor_gpt)

                If IsRadianValueInRange(rotate_radians, RotateRadiansValue(rotate_radians, Math.PI), cursor_corner_radians) = 0 Then
                    ret_mouse_offset.y = -1.0 * ret_mouse_offset.y
                End If

                ret_mouse_offset.y = vd_rect.Height - ret_mouse_offset.y

            End If

            Return ret_mouse_offset

        End Using

    End Function
#End Region

End Module
