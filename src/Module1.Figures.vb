' Shared helpers for VectorDraw drawings: finding a labelled figure on the PROPERTIES layer,
' setting the document palette, keeping view checkboxes and editor settings in an INI file, moving
' and rotating figures while a mouse button or key is held, reading and writing hatch and rotation
' by figure type name, editing delimited strings and looking up image encoders. SetViewCheckboxes
' and SaveINIInfo use the same INI section and the same key names for the six
' GLB_DisplayCheckBoxes, so a saved state comes back on the next load. The move and rotate
' routines set GLB_Modified and use one repeat pattern: the first step waits up to repeatmm_start
' milliseconds, and each later step waits repeatmm_delay, for as long as mouse button 1 or the
' monitored key stays down.
Imports System.Drawing.Imaging
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Control
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

Partial Module Module1

    ''' <summary>
    ''' Finds the first figure on the PROPERTIES layer whose trimmed label matches property_id
    ''' without regard to case, and returns Nothing when there is none. Matching is done after an
    ''' unregistered selection is filled through a layer filter. The loop then checks the layer name
    ''' again, with exact case.
    ''' </summary>
    Public Function GetMainPropertyObject(ByRef vd_pro As VectorDrawBaseControl, ByVal property_id As String, Optional ByVal log_id As Integer = 0) As vdFigure
        property_id = Trim(UCase(property_id))
        Using property_selection As New vdSelection("temp_" & CStr(Environment.TickCount))
            Using property_filter As New vdFilterObject()
                property_filter.Layers.AddItem("PROPERTIES")
                With property_selection
                    .SetUnRegisterDocument(vd_pro.ActiveDocument)
                    .FilterSelect(property_filter)
                    For i As Integer = 0 To .Count - 1
                        If .Item(i).Layer.Name = "PROPERTIES" AndAlso Trim(UCase(.Item(i).Label)) = property_id Then
                            Return .Item(i)
                        End If
                    Next
                End With
            End Using
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 for RULER_0 or RULERGRID_0, 1 for RULER_1 or RULERGRID_1, and -1 for any other
    ''' name or a Nothing block. The names must match with exact case.
    ''' </summary>
    Public Function IsBlockARuler(ByRef vd_block As vdBlock) As Integer
        Dim ruler_index As Integer = -1
        If vd_block IsNot Nothing Then
            If vd_block.Name = "RULER_0" Or vd_block.Name = "RULERGRID_0" Then
                ruler_index = 0
            ElseIf vd_block.Name = "RULER_1" Or vd_block.Name = "RULERGRID_1" Then
                ruler_index = 1
            End If
        End If
        Return ruler_index
    End Function

    ''' <summary>
    ''' Builds the property id for a category pair, for example main 2 and sub 5 give
    ''' SUBCATEGORYPROPERTIES_2_5.
    ''' </summary>
    Public Function GetSubCategoryPropertyObjectId(ByVal main_cat As Integer, ByVal sub_cat As Integer) As String
        Return "SUBCATEGORYPROPERTIES_" & CStr(main_cat) & "_" & CStr(sub_cat)
    End Function

    ''' <summary>
    ''' Sets palette entries 0 to 5, 7 and 8 to greys that rise from black to white. Entry 253 is
    ''' set to the same ButtonFace colour as the background, and entry 254 to white. All other
    ''' entries stay as they are, and any exception is swallowed.
    ''' </summary>
    Public Sub SetVDrawColorPalette(ByRef vd_pro As VectorDrawBaseControl)
        Try
            With vd_pro.ActiveDocument
                .Background = SystemColors.ButtonFace
                .Palette(0).FromRGB(0, 0, 0)
                .Palette(1).FromRGB(39, 39, 39)
                .Palette(2).FromRGB(75, 75, 75)
                .Palette(3).FromRGB(111, 111, 111)
                .Palette(4).FromRGB(147, 147, 147)
                .Palette(5).FromRGB(183, 183, 183)
                .Palette(7).FromRGB(219, 219, 214)
                .Palette(8).FromRGB(255, 255, 255)
                .Palette(253).FromSystemColor(SystemColors.ButtonFace)
                .Palette(254).FromRGB(255, 255, 255)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each of the six categories, a checkbox is enabled only when its layer for the current
    ''' page exists and is not deleted. An enabled box takes its saved state from the INI file and
    ''' defaults to checked. A disabled box is unchecked. An exception stops the loop and leaves the
    ''' later boxes as they were.
    ''' </summary>
    Public Sub SetViewCheckboxes()
        Try
            Dim i As Integer
            With My.Forms.FrmMain.VDMain.BaseControl.ActiveDocument.Layers
                Dim layer_exists As Boolean = False
                Dim layer As vdLayer = Nothing
                Dim ini As New IniFile(GLB_INIFilePath)
                For i = 0 To 5
                    layer = .FindName(GetLayerNameForCategoryType(1, i, GLB_PageId))
                    layer_exists = layer IsNot Nothing
                    If layer_exists Then
                        layer_exists = Not layer.Deleted
                    End If
                    ' Enabled is set before it is read on the next line, so the branch follows the
                    ' layer check.
                    GLB_DisplayCheckBoxes(i).Enabled = layer_exists
                    If GLB_DisplayCheckBoxes(i).Enabled Then
                        GLB_DisplayCheckBoxes(i).Checked = ini.GetBoolean("Background Image Editor", GetLayerNameForCategoryType(1, i, "Checkbox"), True, "")
                    Else
                        GLB_DisplayCheckBoxes(i).Checked = False
                    End If
                Next
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both DPI values are always written. Process type 0 then saves the checkbox states, and any
    ''' other process type saves margins and the scale ratio instead. All errors are swallowed.
    ''' </summary>
    Public Sub SaveINIInfo()
        Try
            Dim ini As New IniFile(GLB_INIFilePath)
            ini.WriteInteger("Background Image Editor", "Last Used Editing DPI", GLB_TilesDPI(0), "")
            ini.WriteInteger("Background Image Editor", "Last Used Export DPI", GLB_TilesDPI(1), "")
            If GLB_ProcessType = 0 Then
                With My.Forms.FrmMain
                    For i As Integer = 0 To 5
                        If GLB_DisplayCheckBoxes(i).Enabled Then
                            ini.WriteBoolean("Background Image Editor", GetLayerNameForCategoryType(1, i, "Checkbox"), GLB_DisplayCheckBoxes(i).Checked, "")
                        Else
                            ' A disabled box is saved as checked, so it shows checked once its
                            ' layer exists again.
                            ini.WriteBoolean("Background Image Editor", GetLayerNameForCategoryType(1, i, "Checkbox"), True, "")
                        End If
                    Next
                End With
            Else
                ' CInt rounds to the nearest whole number with ties to even, so a margin of 12.5
                ' is saved as 12 and 13.5 as 14.
                ini.WriteInteger("Background Image Editor", "Last Used Left Margin", CInt(GLB_PaperMarginLeft), "")
                ini.WriteInteger("Background Image Editor", "Last Used Right Margin", CInt(GLB_PaperMarginRight), "")
                ini.WriteInteger("Background Image Editor", "Last Used Top Margin", CInt(GLB_PaperMarginTop), "")
                ini.WriteInteger("Background Image Editor", "Last Used Bottom Margin", CInt(GLB_PaperMarginBottom), "")
                ini.WriteInteger("Background Image Editor", "Last Used Scale Ratio Right", GLB_ScaleRatioRight, "")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves every item in the selection by x_ofs and y_ofs in drawing units. A Nothing or empty
    ''' selection is left alone and does not set GLB_Modified.
    ''' </summary>
    Public Sub OffsetSelectionSet(ByRef sset As vdSelection, ByVal x_ofs As Double, ByVal y_ofs As Double)
        If sset IsNot Nothing AndAlso sset.Count <> 0 Then
            GLB_Modified = True
            Using offset_matrix As New Matrix()
                offset_matrix.TranslateMatrix(x_ofs, y_ofs, 0)
                sset.Transformby(offset_matrix)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Direction 1 moves left, 2 right, 3 up (+y) and 4 down. Any other value moves nothing, but
    ''' the repeat loop still runs. With the defaults, holding the key for 700 ms gives a step at 0
    ''' ms, a second step at about 500 ms, and then one step about every 10 ms.
    ''' </summary>
    Public Sub MoveSelectionSet(ByRef sset As vdSelection, ByVal move_direction As Integer, ByVal move_value As Double, Optional ByVal monitor_key As Integer = 0, Optional ByVal repeatmm_start As Integer = 500, Optional ByVal repeatmm_delay As Integer = 10)
        If sset IsNot Nothing AndAlso sset.Count <> 0 Then
            GLB_Modified = True
            Dim repeat_started As Boolean = False
            Dim repeat_delay As Integer = repeatmm_start
            Dim repeat_watch As New Stopwatch()
            Do
                repeat_watch.Restart()
                If move_direction = 1 Then
                    OffsetSelectionSet(sset, -move_value, 0)
                ElseIf move_direction = 2 Then
                    OffsetSelectionSet(sset, move_value, 0)
                ElseIf move_direction = 3 Then
                    OffsetSelectionSet(sset, 0, move_value)
                ElseIf move_direction = 4 Then
                    OffsetSelectionSet(sset, 0, -move_value)
                End If
                ' The last item of the selection is cast to vdRect, so the selection must end with
                ' a rectangle or CType throws.
                SetPositionLabel(CType(sset.Last, vdRect), 0)
                Do
                    ' Keeps the UI responsive during the wait. It exits early when both button and
                    ' key are released, so a short tap makes exactly one step.
                    Application.DoEvents()
                Loop While (GetMouseButton() = 1 Or monitor_key > 0 And GetAsyncKeyState(CType(monitor_key, Keys)) <> 0) And repeat_watch.ElapsedMilliseconds < repeat_delay
                If Not repeat_started Then
                    repeat_started = True
                    repeat_delay = repeatmm_delay
                End If
                ' After the wait, the selection is redrawn as a temporary overlay instead of a
                ' full document redraw.
                sset.Document.DrawScreenTemporary(sset)
            Loop While GetMouseButton() = 1 Or monitor_key > 0 And GetAsyncKeyState(CType(monitor_key, Keys)) <> 0
            repeat_watch = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Times are seconds since midnight as Single, and the result is true once delay seconds have
    ''' passed since start. For example, start 100, now 130 and delay 20 give remaining -10, so it
    ''' returns true.
    ''' </summary>
    Public Function Elapsed(ByVal start As Single, ByVal delay As Single) As Boolean
        Dim now_seconds As Single = 0
        Dim remaining As Single = 0
        now_seconds = CSng(DateTime.Now.TimeOfDay.TotalSeconds)
        If start <= now_seconds Then
            remaining = delay - (now_seconds - start)
        Else
            ' A start later than now is taken as a wrap past midnight. With start 86390, now 5 and
            ' delay 20, remaining is 20 - (10 + 5) = 5, so it has not elapsed.
            remaining = delay - (86400 - start + now_seconds)
        End If
        Return remaining <= 0
    End Function

    Public Function DegreesToRadians(ByVal degrees As Double) As Double
        Return VectorDraw.Geometry.Globals.DegreesToRadians(degrees)
    End Function

    Public Function RadiansToDegrees(ByVal radians As Double) As Double
        Return VectorDraw.Geometry.Globals.RadiansToDegrees(radians)
    End Function

    ''' <summary>
    ''' Rotates vd_rect to follow the cursor for as long as any mouse button is down. A blue clone
    ''' stays in place as a ghost of the start position, and the real rectangle is hidden until the
    ''' end. On release the ghost is removed, and the insert takes its insertion point and rotation
    ''' from GLB_OutlineRect.
    ''' </summary>
    Public Sub RotateOutlineRectMouseProcedure(ByRef vd_rect As vdRect, ByRef vd_insert As vdInsert)
        GLB_Modified = True
        vd_rect.ShowGrips = False
        vd_rect.visibility = vdFigure.VisibilityEnum.Invisible
        vd_rect.Update()
        Dim last_angle, delta_angle, cur_angle As Double
        Dim cursor_pos, mid_point As gPoint
        Dim layer_locked As Boolean
        Using ghost_rect As vdRect = CType(vd_rect.Clone(Nothing), vdRect)
            ghost_rect.visibility = vdFigure.VisibilityEnum.Visible
            ghost_rect.PenColor.FromRGB(0, 0, 255)
            ghost_rect.Update()
            vd_rect.Document.ActiveLayOut.Entities.AddItem(ghost_rect)
            ghost_rect.Invalidate()
            cursor_pos = vd_rect.Document.CCS_CursorPos()
            ' The pivot is taken once before the loop, so every step turns about the same point.
            mid_point = vd_rect.BoundingBox.MidPoint
            cur_angle = RadiansToDegrees(VectorDraw.Geometry.Globals.GetAngle(mid_point, cursor_pos))
            last_angle = cur_angle
            Using rect_selection As New vdSelection("0")
                rect_selection.AddItem(vd_rect, False, vdSelection.AddItemCheck.Nochecking)
                While GetMouseButton() <> 0
                    cursor_pos = vd_rect.Document.CCS_CursorPos()
                    cur_angle = RadiansToDegrees(VectorDraw.Geometry.Globals.GetAngle(mid_point, cursor_pos))
                    ' Work is done only when the cursor angle changes. last_angle then moves to
                    ' cur_angle, so each delta is measured from the previous cursor angle, not
                    ' from the start.
                    If cur_angle <> last_angle Then
                        delta_angle = DegreesToRadians(RWP564.RWPDLL.GetOffsetFromAngles(last_angle, cur_angle, 0, 45))
                        Using rotate_matrix As New Matrix()
                            ' Translating to the origin, rotating and translating back turns the
                            ' rectangle about mid_point instead of the drawing origin.
                            rotate_matrix.TranslateMatrix(-1 * mid_point)
                            rotate_matrix.RotateZMatrix(delta_angle)
                            rotate_matrix.TranslateMatrix(mid_point)
                            vd_rect.Transformby(rotate_matrix)
                            vd_rect.Update()
                        End Using
                        SetAngleLabel(vd_rect)
                        SetPositionLabel(vd_rect, 0)
                        vd_rect.Document.DrawScreenTemporary(rect_selection)
                        last_angle = cur_angle
                    End If
                    ' Slows the polling loop between cursor reads.
                    Wait(2)
                End While
            End Using
            vd_rect.Document.ActiveLayOut.Entities.RemoveItem(ghost_rect)
        End Using
        ' The insert's layer lock is saved, cleared for the edit and then restored, so a locked
        ' layer can be updated without being left unlocked.
        layer_locked = vd_insert.Layer.Lock
        vd_insert.Layer.Lock = False
        vd_insert.InsertionPoint = GLB_OutlineRect.InsertionPoint
        vd_insert.Rotation = GLB_OutlineRect.Rotation
        vd_insert.Update()
        vd_insert.Layer.Lock = layer_locked
        vd_rect.ShowGrips = True
        vd_rect.visibility = vdFigure.VisibilityEnum.Visible
        vd_rect.Update()
        vd_rect.Document.Redraw(True)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Turns vd_rect in rotate_degrees steps about its starting bounding-box midpoint, one step per
    ''' repeat, while button 1 or the monitored key is held. The step timing matches
    ''' MoveSelectionSet, but the default later delay is 100 ms. When redraw_screen is False,
    ''' nothing is drawn during the steps. At the end the insert gets the rectangle's own insertion
    ''' point and rotation.
    ''' </summary>
    Public Sub RotateOutlineRectProcedure(ByRef vd_rect As vdRect, ByRef vd_insert As vdInsert, ByVal rotate_degrees As Double, ByVal redraw_screen As Boolean, Optional ByVal monitor_key As Integer = 0, Optional ByVal repeatmm_start As Integer = 500, Optional ByVal repeatmm_delay As Integer = 100)
        If vd_rect IsNot Nothing AndAlso vd_insert IsNot Nothing Then
            GLB_Modified = True
            Dim layer_locked As Boolean
            Dim repeat_started As Boolean = False
            Dim repeat_delay As Integer = repeatmm_start
            Dim step_angle As Double = 0
            Dim cur_angle As Double = 0
            Dim mid_point As gPoint = vd_rect.BoundingBox.MidPoint
            vd_rect.ShowGrips = False
            vd_rect.visibility = vdFigure.VisibilityEnum.Invisible
            vd_rect.Update()
            Dim repeat_watch As New Stopwatch()
            Using ghost_rect As vdRect = CType(vd_rect.Clone(Nothing), vdRect)
                ghost_rect.visibility = vdFigure.VisibilityEnum.Visible
                ghost_rect.PenColor.FromRGB(0, 0, 255)
                ghost_rect.Update()
                vd_rect.Document.ActiveLayOut.Entities.AddItem(ghost_rect)
                If redraw_screen Then
                    ghost_rect.Invalidate()
                End If
                Using rect_selection As New vdSelection("0")
                    rect_selection.SetUnRegisterDocument(vd_rect.Document)
                    rect_selection.AddItem(vd_rect, False, vdSelection.AddItemCheck.Nochecking)
                    Do
                        repeat_watch.Restart()
                        ' Rounding to six decimals away from zero turns float noise such as
                        ' 44.99999999 into 45, so the RWPDLL routine sees the intended angle.
                        cur_angle = CDbl(Decimal.Round(CDec(RadiansToDegrees(vd_rect.Rotation)), 6, MidpointRounding.AwayFromZero))
                        ' cur_angle is read from the rectangle, which each repeat turns, as the
                        ' insert is only updated after the loop.
                        step_angle = RWP564.RWPDLL.RotateToNextDegreeValue(cur_angle, rotate_degrees) - cur_angle
                        Using rotate_matrix As New Matrix()
                            rotate_matrix.TranslateMatrix(-1 * mid_point)
                            rotate_matrix.RotateZMatrix(DegreesToRadians(step_angle))
                            rotate_matrix.TranslateMatrix(mid_point)
                            vd_rect.Transformby(rotate_matrix)
                            SetAngleLabel(vd_rect)
                            If redraw_screen Then
                                vd_rect.Document.DrawScreenTemporary(rect_selection)
                            End If
                            Do
                                Application.DoEvents()
                            Loop While (GetMouseButton() = 1 Or monitor_key > 0 And GetAsyncKeyState(CType(monitor_key, Keys)) <> 0) And repeat_watch.ElapsedMilliseconds < repeat_delay
                            If Not repeat_started Then
                                repeat_started = True
                                repeat_delay = repeatmm_delay
                            End If
                        End Using
                    Loop While GetMouseButton() = 1 Or monitor_key > 0 And GetAsyncKeyState(CType(monitor_key, Keys)) <> 0
                    ' The ghost is removed while still inside its Using block, so it leaves the
                    ' layout before it is disposed.
                    vd_rect.Document.ActiveLayOut.Entities.RemoveItem(ghost_rect)
                End Using
            End Using
            layer_locked = vd_insert.Layer.Lock
            vd_insert.Layer.Lock = False
            vd_insert.InsertionPoint = vd_rect.InsertionPoint
            vd_insert.Rotation = vd_rect.Rotation
            vd_insert.Update()
            vd_insert.Layer.Lock = layer_locked
            vd_rect.ShowGrips = True
            vd_rect.visibility = vdFigure.VisibilityEnum.Visible
            vd_rect.Update()
            If redraw_screen Then
                vd_rect.Document.Redraw(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts the same six type names that the hatch get and set helpers handle. The test ignores
    ''' case, and a Nothing argument throws.
    ''' </summary>
    Public Function ObjectSupportsHatchBlocks(ByVal object_type As String) As Boolean
        object_type = object_type.ToUpper()
        Return object_type = "VDRECT" Or object_type = "VDCIRCLE" Or object_type = "VDELLIPSE" Or object_type = "VDPOLYLINE" Or object_type = "VDARC" Or object_type = "VDIMAGE"
    End Function

    ''' <summary>
    ''' Pads the string with delimiters so that the position exists, then replaces that part. For
    ''' example, "a,b" with position 4 and part "x" becomes "a,b,," and then "a,b,,x", and the
    ''' result is 6. Positions start at 1, and a position below 1 throws.
    ''' </summary>
    Public Function SetStringPartInStringByPositionProcedure(ByRef string_source As String, ByVal string_pos As Integer, ByVal string_part As String, Optional ByVal delimiter As String = ",") As Integer
        string_source = Trim(string_source)
        Dim new_length, part_count As Integer
        ' Only the first character of delimiter is used for splitting. An empty source still
        ' counts as one part.
        part_count = string_source.Split(CChar(delimiter)).Count()
        If string_pos > part_count Then
            string_source = string_source & New String(CChar(delimiter), string_pos - part_count)
        End If
        new_length = SetStringPartInStringByPosition(string_source, string_pos, string_part, delimiter)
        If new_length > 0 Then
            string_source = Left(string_source, new_length)
        End If
        Return new_length
    End Function

    ''' <summary>
    ''' Replaces the 1-based part at string_pos and joins the parts again with the full delimiter.
    ''' It returns the new length, or -1 with text_string unchanged when the position is past the
    ''' last part.
    ''' </summary>
    Public Function SetStringPartInStringByPosition(ByRef text_string As String, ByVal string_pos As Integer, ByVal string_part As String, Optional ByRef delimiter As String = "") As Integer
        Dim result As Integer
        Dim parts() As String
        Dim i As Integer
        Dim new_text As String = ""
        parts = text_string.Split(CChar(delimiter))
        If string_pos - 1 > parts.GetUpperBound(0) Then
            result = -1
        Else
            parts(string_pos - 1) = string_part
            For i = 0 To parts.GetUpperBound(0)
                new_text &= parts(i)
                If i < parts.GetUpperBound(0) Then
                    new_text &= delimiter
                End If
            Next
            text_string = new_text
            result = Len(new_text)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Picks the hatch properties by the figure's upper-cased type name. Unsupported types and
    ''' Nothing return Nothing.
    ''' </summary>
    Public Function GetVDHatchObjectFromVDFigure(ByRef vd_figure As vdFigure) As vdHatchProperties
        If vd_figure IsNot Nothing Then
            Select Case vd_figure._TypeName.ToUpper()
                Case "VDRECT"
                    Return CType(vd_figure, vdRect).HatchProperties
                Case "VDCIRCLE"
                    Return CType(vd_figure, vdCircle).HatchProperties
                Case "VDELLIPSE"
                    Return CType(vd_figure, vdEllipse).HatchProperties
                Case "VDPOLYLINE"
                    Return CType(vd_figure, vdPolyline).HatchProperties
                Case "VDARC"
                    Return CType(vd_figure, vdArc).HatchProperties
                Case "VDIMAGE"
                    Return CType(vd_figure, vdImage).HatchProperties
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each figure gets its own clone of the hatch properties, so later changes to the argument do
    ''' not reach it. Unsupported types are left unchanged.
    ''' </summary>
    Public Sub SetVDHatchObjectForVDFigure(ByRef vd_figure As vdFigure, ByRef vd_hatchproperties As vdHatchProperties)
        If vd_figure IsNot Nothing Then
            Select Case vd_figure._TypeName.ToUpper()
                Case "VDRECT"
                    With CType(vd_figure, vdRect)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
                Case "VDCIRCLE"
                    With CType(vd_figure, vdCircle)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
                Case "VDELLIPSE"
                    With CType(vd_figure, vdEllipse)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
                Case "VDPOLYLINE"
                    With CType(vd_figure, vdPolyline)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
                Case "VDARC"
                    With CType(vd_figure, vdArc)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
                Case "VDIMAGE"
                    With CType(vd_figure, vdImage)
                        .HatchProperties = CType(vd_hatchproperties.Clone(), vdHatchProperties)
                        .Update()
                    End With
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only rectangles and images are read. Every other type, and Nothing, gives 0, which cannot be
    ''' told apart from a real 0 rotation.
    ''' </summary>
    Public Function GetRotationValueFromVDFigure(ByRef vd_figure As vdFigure) As Double
        If vd_figure IsNot Nothing Then
            Select Case vd_figure._TypeName.ToUpper()
                Case "VDRECT"
                    Return CType(vd_figure, vdRect).Rotation
                Case "VDIMAGE"
                    Return CType(vd_figure, vdImage).Rotation
            End Select
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Only rectangles and images are changed. Other types are ignored.
    ''' </summary>
    Public Sub SetRotationValueForVDFigure(ByRef vd_figure As vdFigure, ByVal rotation_value As Double)
        If vd_figure IsNot Nothing Then
            Select Case vd_figure._TypeName.ToUpper()
                Case "VDRECT"
                    With CType(vd_figure, vdRect)
                        .Rotation = rotation_value
                        .Update()
                    End With
                Case "VDIMAGE"
                    With CType(vd_figure, vdImage)
                        .Rotation = rotation_value
                        .Update()
                    End With
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the first installed GDI+ encoder whose MIME type matches exactly, with case, for
    ''' example image/jpeg. It returns Nothing when none matches.
    ''' </summary>
    Public Function GetEncoderInfo(ByVal mimeType As String) As ImageCodecInfo
        Dim encoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        For i As Integer = 0 To encoders.Length - 1
            If encoders(i).MimeType = mimeType Then
                Return encoders(i)
            End If
        Next
        Return Nothing
    End Function

End Module
