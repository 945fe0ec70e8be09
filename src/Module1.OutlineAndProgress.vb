Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports VectorDraw.Geometry
Imports VectorDraw.Professional
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

Module Module1

    'draw 2 rectangles 1 is blank and 2nd drawn with a line.

    Sub ResizeOutlineRectWithMouseProcedure(ByRef vd_rect As vdRect, ByRef vd_insert As vdInsert, ByVal grip_index As Integer,
                                            ByVal proportional As Boolean,
                                            ByVal min_inches As Integer, ByVal max_inches As Integer)

        If vd_rect Is Nothing OrElse vd_insert Is Nothing Then Exit Sub

        Dim object_org_color As Integer = 0
        Dim org_rotation As Double = 0 'used with object rotation
        Dim offset_ref_save As New gPoint(0, 0)
        Dim offset_ref_new As gPoint = Nothing
        Dim offset_ref_last As gPoint = Nothing
        ' Width over height, kept fixed for the whole drag. For example, 8 wide by 10 high gives
        ' 0.8. A zero height makes this Infinity or NaN rather than an error.
        Dim aspect_ratio As Double = vd_rect.Width / vd_rect.Height
        Dim prop_ofs(1) As Double
        Dim temp_width As Double = 0
        Dim temp_height As Double = 0
        Dim temp_width_test As Double = 0
        Dim temp_height_test As Double = 0
        ' Captured before grip_index is changed from 0 to 1 below. The second turn and the label
        ' position type depend on the original grip.
        Dim use_grip_zero As Boolean = (grip_index = 0)
        System.Windows.Forms.Application.DoEvents()

        '* 12/20/2018 - costing error - the object did not respond unless the right button was pressed first even if not see
        GLB_Modified = True

        '* get  any color that is not blue
        object_org_color = vd_rect.PenColor.ToInt32

        '* hide the grips
        vd_rect.Invalidate()
        vd_rect.ShowGrips = False
        vd_rect.Update()

        '* get mouse position and maintain last position
        offset_ref_new = vd_rect.Document.CCS_CursorPos
        offset_ref_last = offset_ref_new

        '* rotation outline object 180* 
        If grip_index = 0 Then
            ' Grip 0 is handled by turning the outline 180 degrees about its box midpoint and then
            ' dragging it as grip 1. The same turn is made again after the drag, so these two
            ' blocks must stay identical.
            Using matrix1 As New Matrix
                matrix1.TranslateMatrix(-1 * vd_rect.BoundingBox.MidPoint)
                matrix1.RotateZMatrix(3.1415926535898)
                matrix1.TranslateMatrix(vd_rect.BoundingBox.MidPoint)
                vd_rect.Transformby(matrix1)
            End Using
            grip_index = 1
        End If

        '* save the rotation angle since black will be un-rotated
        org_rotation = vd_rect.Rotation

        '* save the object here since it will be modified
        Using vd_rect_orig As vdRect = vd_rect.Clone(Nothing)
            '* get the orignal un-rotated outline object
            Using vd_rect_calc As vdRect = vd_rect.Clone(Nothing)
                Call GetVDRectRectangularCorners(vd_rect_orig) '* 11/20/2020
                '* create the temp outline object
                vd_rect_calc.PenWidth = 0
                vd_rect_calc.PenColor.FromRGB(0, 0, 0)
                vd_rect_calc.Rotation = org_rotation
                vd_rect_calc.Update()
                '* change the red object to blue - more user friendly
                vd_rect.PenColor.FromRGB(0, 0, 255)
                vd_rect.Update()
                vd_rect.Invalidate()
                vd_rect.Document.Redraw(True) '* need this to prevent memory leak
                System.Windows.Forms.Application.DoEvents()

                '* reset the red outline object to be used as the temp calc object
                Call GetVDRectRectangularCorners(vd_rect_orig) '* 11/20/2020

                Using temp_drawselect As New vdSelection("temp1")
                    temp_drawselect.AddItem(vd_rect_calc, False)

                    ' The body runs at least once and repeats while any mouse button is held. Wait
                    ' pumps messages, so other handlers can run during the drag.
                    Do
                        '* get the current mouse location and calc the offset - proportional is plus or minus

                        offset_ref_new = vd_rect.Document.CCS_CursorPos
                        ' The size is recalculated only when the cursor has moved, so a still
                        ' mouse causes no recalculation or redraw.
                        If Not offset_ref_last.x = offset_ref_new.x Or
                                Not offset_ref_last.y = offset_ref_new.y Then
                            offset_ref_last = offset_ref_new

                            '* returns plus or minus for both x and y dims
                            offset_ref_save = GetVDObjectOffsetsFromCursor(vd_rect_calc, offset_ref_new, grip_index, org_rotation)

                            If proportional Then
                                ' With proportional sizing, the outline changes only when the
                                ' cursor moves on both axes. Movement along a single axis gives a
                                ' zero offset.
                                If offset_ref_save.x = 0 Or offset_ref_save.y = 0 Then
                                    offset_ref_save = New gPoint(0, 0)
                                Else
                                    ' Each axis proposes a size, and the other axis is derived
                                    ' from it at the fixed ratio. With an 8 x 10 outline at ratio
                                    ' 0.8 and an offset of (2, 1), the tests are 10 and 11. The
                                    ' height proposes a width of 11 * 0.8 = 8.8, which is at most
                                    ' 10, so the result is 8.8 x 11. The smaller proposal wins.
                                    temp_width_test = vd_rect_calc.Width + offset_ref_save.x
                                    temp_height_test = vd_rect_calc.Height + offset_ref_save.y
                                    temp_width = temp_height_test * aspect_ratio
                                    temp_height = temp_width_test / aspect_ratio
                                    If temp_width <= temp_width_test Then
                                        '* need to move the width as the height is less
                                        offset_ref_save.x = temp_width - vd_rect_calc.Width
                                        temp_height = temp_width / aspect_ratio
                                        offset_ref_save.y = temp_height - vd_rect_calc.Height
                                    ElseIf temp_height <= temp_height_test Then
                                        '* need to move the height as the width is less
                                        offset_ref_save.y = temp_height - vd_rect_calc.Height
                                        temp_width = temp_height * aspect_ratio
                                        offset_ref_save.x = temp_width - vd_rect_calc.Width
                                    Else
                                        ' Neither branch fits, so this tick leaves the size
                                        ' unchanged.
                                        offset_ref_save = New gPoint(0, 0)
                                    End If
                                End If
                            End If

                            temp_width = vd_rect_calc.Width + offset_ref_save.x
                            temp_height = vd_rect_calc.Height + offset_ref_save.y

                            ' Both dimensions must fall inside the inclusive range. Otherwise the
                            ' whole move is dropped and the outline keeps its last accepted size.
                            If temp_width >= min_inches And temp_width <= max_inches And
                               temp_height >= min_inches And temp_height <= max_inches Then
                                vd_rect_calc.Width = temp_width
                                vd_rect_calc.Height = temp_height
                                vd_rect_calc.Update()
                                ' The original clone mirrors the calc clone on every accepted
                                ' step. After the loop, vd_rect is copied from it, before both
                                ' clones are disposed.
                                vd_rect_orig.Height = vd_rect_calc.Height
                                vd_rect_orig.Width = vd_rect_calc.Width
                                vd_rect_orig.InsertionPoint = vd_rect_calc.InsertionPoint
                                vd_rect_orig.Update()
                                '* update position and size labels - used to display the actual lengths
                                Call SetSizeLabel(vd_rect_orig)
                                Dim position_type As Integer = 0
                                ' A drag that started on grip 0 reports position type 2. All other
                                ' grips report 0.
                                If use_grip_zero Then position_type = 2
                                Call SetPositionLabel(vd_rect_orig, position_type)
                                '* draw the black object
                                vd_rect.Document.DrawScreenTemporary(temp_drawselect)
                            End If
                        End If
                        '* slow down cursor so easy to see little movements - not sure 1 to 10 is best maybe 1 is better and 2 is slower?
                        Call Wait(2) 'this is faster and more reliable than a timer - very accurate - accurate enough for this
                    Loop Until GetMouseButton() = 0

                    '* remove the temp object
                    temp_drawselect.RemoveItem(vd_rect_calc)
                End Using

                '* set other object to be current object - only rotation not scale
                vd_rect.Width = vd_rect_orig.Width
                vd_rect.Height = vd_rect_orig.Height
                vd_rect.InsertionPoint = vd_rect_orig.InsertionPoint
                vd_rect.Rotation = vd_rect_orig.Rotation
                vd_rect.Update()

            End Using 'vd_rect_calc dispose
        End Using 'vd_rect_orig dispose

        If use_grip_zero Then
            Using matrix1 As New Matrix
                matrix1.TranslateMatrix(-1 * vd_rect.BoundingBox.MidPoint)
                matrix1.RotateZMatrix(3.1415926535898)
                matrix1.TranslateMatrix(vd_rect.BoundingBox.MidPoint)
                vd_rect.Transformby(matrix1)
                vd_rect.Update()
            End Using
        End If

        '* reload some object properties
        vd_rect.HighLight = False
        ' Restores the pen color saved before the outline was turned blue.
        vd_rect.PenColor.FromInt32(object_org_color)
        vd_rect.ShowGrips = True
        vd_rect.Update()

        '* resize the insert and change position if needed
        Call ScaleVDInsertToVDRectSize(vd_insert, vd_rect)

        vd_rect.Document.Redraw(True) '* need this to prevent memory leak
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Busy-waits while pumping messages, so event handlers can run inside it. A value of zero or
    ''' less returns at once.
    ''' </summary>
    Sub Wait(ByVal ms As Integer)
        'vb method to wait nn milli-seconds
        Dim stopWatch As New Stopwatch()
        stopWatch.Start()
        Do While stopWatch.ElapsedMilliseconds < ms
            System.Windows.Forms.Application.DoEvents()
        Loop
        stopWatch = Nothing
    End Sub

    Sub SizeOutlineRectProcedure(ByRef vd_rect As vdRect, ByRef vd_insert As vdInsert,
                                 ByVal size_type As Integer, ByVal size_value As Double,
                                 Optional repeatms_start As Integer = 350, Optional repeatms_delay As Integer = 10)

        '* size type 1 = x, 2 = y, 3=x and y
        Dim repeatms_wait As Integer = 0
        Dim first_pass As Boolean = False
        Dim width As Double = 0
        Dim height As Double = 0
        Dim ratio As Double = 0
        Dim stopWatch_timetest As New Stopwatch()

        '* 12/20/2018 - costing error - the object did not respond unless the right button was pressed first even if not see
        GLB_Modified = True

        'determine rectange proportions
        ratio = vd_rect.Height / vd_rect.Width

        '* repeatms_wait was 250 & 10
        first_pass = False
        ' The first step waits up to repeatms_start while the left button is held, and later steps
        ' wait repeatms_delay. This makes a held button repeat like a key. Releasing the button
        ' ends the wait early, and the outer loop always makes at least one step, so a single
        ' click gives one step.
        repeatms_wait = repeatms_start

        '* hide the grips
        vd_rect.ShowGrips = False
        ' The outline is hidden and a blue copy is added to the layout while sizing. The copy is
        ' removed before its Using block disposes it.
        vd_rect.visibility = vdFigure.VisibilityEnum.Invisible
        vd_rect.Update()

        Using copy_rect As vdRect = vd_rect.Clone(Nothing)
            '* change the red object to blue - more user friendly
            copy_rect.visibility = vdFigure.VisibilityEnum.Visible
            copy_rect.PenColor.FromRGB(0, 0, 255)
            copy_rect.Update()
            frmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.AddItem(copy_rect)
            copy_rect.Invalidate()

            Using black_drawselect As New vdSelection("0")
                black_drawselect.SetUnRegisterDocument(vd_rect.Document)
                black_drawselect.AddItem(vd_rect, False)
                '* add additional items to select if needed
                Do

                    stopWatch_timetest.Restart()

                    width = vd_rect.Width
                    height = vd_rect.Height

                    ' Shrinking is allowed only while the dimension stays above 1. Growing, where
                    ' it is checked, stays below 100. A step that fails the check leaves that
                    ' dimension unchanged.
                    If size_type = 1 Then
                        If width + size_value > 1 Then width += size_value
                    ElseIf size_type = 2 Then
                        If size_value < 0 Then
                            If height + size_value > 1 Then height += size_value
                        Else
                            If height + size_value < 100 Then height += size_value
                        End If
                    ElseIf size_type = 3 Then
                        If size_value < 0 Then
                            If (width + size_value > 1) And
                               (height + size_value > 1) Then
                                width += size_value
                                height += size_value * ratio
                            End If
                        Else
                            If (width + size_value < 100) And
                               (height + size_value < 100) Then
                                width += size_value
                                height += size_value * ratio
                            End If
                        End If
                    End If

                    vd_rect.Width = width
                    vd_rect.Height = height
                    vd_rect.Update()

                    '* update position and size labels - used to display the actual lengths
                    Call SetSizeLabel(vd_rect)
                    Call SetPositionLabel(vd_rect, 0)

                    '* delay a few ms for consist button usage
                    Do
                        System.Windows.Forms.Application.DoEvents()
                    Loop While GetMouseButton() = 1 And
                            stopWatch_timetest.ElapsedMilliseconds < repeatms_wait

                    If Not first_pass Then
                        first_pass = True
                        repeatms_wait = repeatms_delay
                    End If

                    '* draw the black object
                    vd_rect.Document.DrawScreenTemporary(black_drawselect)

                Loop Until GetMouseButton() <> 1

                ' Removed before the insert is scaled and the outline is shown again.
                frmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.RemoveItem(copy_rect)

                '* resize the insert and change position if needed
                Call ScaleVDInsertToVDRectSize(vd_insert, vd_rect)

                '* reload some object properties
                vd_rect.ShowGrips = True
                vd_rect.visibility = vdFigure.VisibilityEnum.Visible
                vd_rect.Update()
                frmMain.VDMain.BaseControl.Redraw()

            End Using 'black_drawselect
        End Using 'copy_rect
    End Sub

    Sub ScaleVDInsertToVDRectSize(ByRef vd_insert As vdInsert, ByRef vd_rect As vdRect)

        '* this code is to keep the pic inside the border line. It is usually smaller or equal to the vd_rect.
        '* vd_rect is an oulink outline in a white pic that is the scan size of the pic

        Dim default_layer_lock As Boolean
        ' One scale is used for both axes, so the picture keeps its own proportions and only its
        ' width is matched. A 4 unit wide block in an 8 unit outline gives a scale of 2. A zero
        ' block width gives Infinity.
        Dim new_scale As Double = vd_rect.Width / vd_insert.Block.BoundingBox.Width
        default_layer_lock = vd_insert.Layer.Lock

        '* scale the insert object
        vd_insert.Layer.Lock = False
        vd_insert.Xscale = new_scale
        vd_insert.Yscale = new_scale
        vd_insert.InsertionPoint = vd_rect.InsertionPoint
        vd_insert.Update()

        vd_insert.Layer.Lock = default_layer_lock

    End Sub

    Sub AlignOutlineRectToPage(ByRef vd_rect As vdRect, ByRef vd_insert As vdInsert,
                               ByVal align_type As Integer, Optional update_display As Boolean = True)

        '* align_type => 1 = tl, 2 = bl, 3 = br, 4 = tr
        Dim vdbox As Box = vd_insert.BoundingBox
        Dim xy_ofs(1) As Double
        Dim layer_lock As Boolean

        '* 12/20/2018 - costing error - the object did not respond unless the right button was pressed first even if not see
        GLB_Modified = True

        ' Each case moves the insert so the named edges of its box land on the matching page
        ' boundary coordinates. Any align_type outside 1 to 5 leaves both offsets at zero.
        If align_type = 1 Then '* tl
            xy_ofs(0) = GLB_PageBoundary.x1 - vdbox.Left
            xy_ofs(1) = GLB_PageBoundary.y1 - vdbox.Bottom
        ElseIf align_type = 2 Then '* bl
            xy_ofs(0) = GLB_PageBoundary.x1 - vdbox.Left
            xy_ofs(1) = GLB_PageBoundary.y2 - vdbox.Top
        ElseIf align_type = 3 Then '* br
            xy_ofs(0) = -(vdbox.Right - GLB_PageBoundary.x2)
            xy_ofs(1) = -(vdbox.Top - GLB_PageBoundary.y2)
        ElseIf align_type = 4 Then '* tr
            xy_ofs(0) = -(vdbox.Right - GLB_PageBoundary.x2)
            xy_ofs(1) = GLB_PageBoundary.y1 - vdbox.Bottom
        ElseIf align_type = 5 Then '* center page - align to center - not used in program unless you create a button
            ' This difference of midpoints moves the box centre onto the page centre. A box
            ' spanning 0 to 4 on a page spanning 0 to 10 moves by 5 - 2 = 3.
            xy_ofs(0) = -((vdbox.Left + (vdbox.Right - vdbox.Left) / 2) -
                            (GLB_PageBoundary.x1 + (GLB_PageBoundary.x2 - GLB_PageBoundary.x1) / 2))
            xy_ofs(1) = -((vdbox.Bottom + (vdbox.Top - vdbox.Bottom) / 2) -
                            (GLB_PageBoundary.y1 + (GLB_PageBoundary.y2 - GLB_PageBoundary.y1) / 2))
        End If

        ' When no move is needed, the redraw and the label updates are skipped.
        If xy_ofs(0) <> 0 Or xy_ofs(1) <> 0 Then
            Using vdmatrix As New Matrix
                vdmatrix.TranslateMatrix(xy_ofs(0), xy_ofs(1), 0)
                '* temp set layer lock to fasle to allow edit
                layer_lock = vd_insert.Layer.Lock
                vd_insert.Layer.Lock = False
                vd_insert.Transformby(vdmatrix)
                vd_insert.Layer.Lock = layer_lock
                '* change the center of the yellow rect to the actual pic ins pt
                vd_rect.InsertionPoint = vd_insert.InsertionPoint
                vd_rect.Update()
            End Using
            If update_display Then vd_rect.Document.Redraw(True) '* need this to prevent memory leak
            Call SetPositionLabel(vd_rect, 0)
            Call SetSizeLabel(vd_rect)
        End If

    End Sub

    Public Function GetMouseButton() As Integer
        '* 0 = no button, 1=left, 2=right

        Dim mouse_button As Integer
        Dim buttons As System.Windows.Forms.MouseButtons = System.Windows.Forms.Control.MouseButtons

        ' When both buttons are held, left is reported.
        If buttons.HasFlag(System.Windows.Forms.MouseButtons.Left) Then
            mouse_button = 1
        ElseIf buttons.HasFlag(System.Windows.Forms.MouseButtons.Right) Then
            mouse_button = 2
        Else
            mouse_button = 0
        End If

        Return mouse_button

    End Function

    Public Sub SetPanelStatus(Optional ByVal panel_width As Integer = 0, Optional ByVal panel_height As Integer = 0,
                              Optional ByVal fore_color As System.Drawing.Color = Nothing,
                              Optional ByVal back_color As System.Drawing.Color = Nothing,
                              Optional ByVal text_font As System.Drawing.Font = Nothing)

        Dim vdpanel As Panel = frmMain.PanelStatus

        If panel_width > 0 Then vdpanel.Width = panel_width
        If panel_height > 0 Then vdpanel.Height = panel_height
        ' A default Color means keep the current color. A width or height of zero or less keeps
        ' the current size.
        If fore_color <> Nothing Then vdpanel.ForeColor = fore_color
        If back_color <> Nothing Then vdpanel.BackColor = back_color
        If text_font IsNot Nothing Then vdpanel.Font = text_font

        vdpanel = Nothing

    End Sub

    Public Sub ShowPanelStatus(ByVal show_type As Boolean, Optional ByVal panel_text As String = "",
                            Optional ByVal position_type As Integer = 0, Optional ByVal x_ofs As Integer = 0,
                            Optional ByVal y_ofs As Integer = 0)
        '* this allows adjusting sizes without a flash image in the upper left hand corner

        With frmMain

            ' The position is set before Visible so the panel never shows at its old location. A
            ' hide call skips positioning and text.
            If show_type Then
                '* update the x & y location first before showing
                Call UpdatePanelStatusPosition(position_type, x_ofs, y_ofs)
                .LabelStatus.Text = panel_text
            End If
            .PanelStatus.Visible = show_type
            .PanelStatus.Refresh()

        End With

    End Sub

    Public Sub UpdatePanelStatusPosition(ByVal position_type As Integer,
                                         Optional ByVal x_ofs As Integer = 0,
                                         Optional ByVal y_ofs As Integer = 0)

        '* this allows adjusting sizes without a flash image in the upper left hand corner
        With frmMain

            '* draw the panel in the center of the tabcontainer
            Dim x_int As Integer = 0
            Dim y_int As Integer = 0

            ' Type 0 centres on the form's client area but still adds the VDMain origin. Other
            ' types centre over VDMain. Integer division is used, so with a client width of 1000,
            ' a panel width of 200 and VDMain.Left of 50, the left edge is 50 + 400 = 450.
            ' Negative results are clamped to 0.
            If position_type = 0 Then
                x_int = .VDMain.Left + (.ClientSize.Width - .PanelStatus.Width) \ 2 + x_ofs
                y_int = .VDMain.Top + (.ClientSize.Height - .PanelStatus.Height) \ 2 + y_ofs
            Else
                x_int = .VDMain.Left + (.VDMain.Width - .PanelStatus.Width) \ 2 + x_ofs
                y_int = .VDMain.Top + (.VDMain.Height - .PanelStatus.Height) \ 2 + y_ofs
            End If
            If x_int < 0 Then x_int = 0
            If y_int < 0 Then y_int = 0
            .PanelStatus.Left = x_int
            .PanelStatus.Top = y_int

        End With

    End Sub

    Public Sub SetProgressBarMaxSteps(ByVal max_steps As Integer)
        frmMain.ProgressBarProgress.Properties.Maximum = max_steps
    End Sub

    Public Sub SetPanelProgressbar(ByVal progress_steps As Integer, Optional ByVal panel_width As Integer = 0,
                                   Optional ByVal panel_height As Integer = 0,
                                   Optional ByVal panel_backcolor As System.Drawing.Color = Nothing,
                                   Optional ByVal text_forecolor As System.Drawing.Color = Nothing,
                                   Optional ByVal text_font As System.Drawing.Font = Nothing)

        With frmMain

            ' Resets the bar to 0 with a step of 1, so each PerformStep in IncrementProgressbar
            ' adds 1.
            .ProgressBarProgress.EditValue = 0
            .ProgressBarProgress.Properties.Step = 1
            .ProgressBarProgress.Properties.Minimum = 0
            .ProgressBarProgress.Properties.Maximum = progress_steps
            .ProgressBarProgress.Properties.ProgressKind = DevExpress.XtraEditors.Controls.ProgressKind.Horizontal
            .ProgressBarProgress.Properties.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Broken
            .ProgressBarProgress.Properties.FlowAnimationEnabled = False
            .ProgressBarProgress.Properties.ShowTitle = True
            .ProgressBarProgress.Properties.PercentView = True

            If panel_width > 0 Then .PanelProgress.Width = panel_width
            If panel_height > 0 Then .PanelProgress.Height = panel_height
            If panel_backcolor <> Nothing Then .PanelProgress.BackColor = panel_backcolor
            If text_forecolor <> Nothing Then .LabelProgress.ForeColor = text_forecolor
            If text_font IsNot Nothing Then .LabelProgress.Font = text_font

            .LabelProgress.Refresh()
            .ProgressBarProgress.Refresh()
            .PanelProgress.Refresh()

        End With

    End Sub

    Public Sub ShowPanelProgressbar(ByVal show_type As Boolean, Optional ByVal panel_text As String = "",
                                    Optional ByVal position_type As Integer = 0, Optional ByVal x_ofs As Integer = 0,
                                    Optional ByVal y_ofs As Integer = 0)

        '* this allows adjusting sizes without a flash image in the upper left hand corner

        With frmMain

            If show_type Then
                '* update the x & y location first before showing
                Call UpdateProgressbarPosition(position_type, x_ofs, y_ofs)
                .LabelProgress.Text = panel_text
                .LabelProgress.Update()
            End If
            ' Brought to the front before showing so other controls do not cover it.
            .PanelProgress.BringToFront()
            .PanelProgress.Visible = show_type
            .PanelProgress.Refresh()

        End With

    End Sub

    Public Sub UpdateProgressbarPosition(ByVal position_type As Integer,
                                         Optional ByVal x_ofs As Integer = 0,
                                         Optional ByVal y_ofs As Integer = 0)

        '* this allows adjusting sizes without a flash image in the upper left hand corner

        With frmMain
            Dim x_int As Integer = 0
            Dim y_int As Integer = 0

            '* draw the panel in the center of the tabcontainer
            If position_type = 1 Then
                x_int = (.ClientSize.Width - .PanelProgress.Width) \ 2 + x_ofs
                y_int = (.ClientSize.Height - .PanelProgress.Height) \ 2 + y_ofs
                If x_int < 0 Then x_int = 0
                If y_int < 0 Then y_int = 0
            ElseIf position_type = 2 Then 'directly in center of vdmain object
                x_int = .VDMain.Left + (.VDMain.Width - .PanelProgress.Width) \ 2 + x_ofs
                y_int = .VDMain.Top + (.VDMain.Height - .PanelProgress.Height) \ 2 + y_ofs
                If x_int < 0 Then x_int = 0
                If y_int < 0 Then y_int = 0
            Else
                x_int = x_ofs
                y_int = y_ofs
            End If
            .PanelProgress.Left = x_int
            .PanelProgress.Top = y_int

        End With

    End Sub

    Public Sub IncrementProgressbar(Optional ByVal total_steps As Integer = 1)
        With frmMain.ProgressBarProgress
            ' A total of zero or less performs no step, but messages are still pumped.
            For i = 1 To total_steps
                .PerformStep()
                .Refresh()
            Next i
            System.Windows.Forms.Application.DoEvents()
        End With
    End Sub

    Public Sub SetProgressbarValue(ByVal set_value As Integer)
        With frmMain.ProgressBarProgress
            .EditValue = set_value
            .Refresh()
            System.Windows.Forms.Application.DoEvents()
        End With
    End Sub

    Public Sub SetProgressbarText(ByVal new_text As String)
        With frmMain.LabelProgress
            .Text = new_text
            .Update()
        End With
    End Sub

    ''' <summary>
    ''' First waits for all buttons to be released, then returns as soon as a button is pressed
    ''' again, while that button is still down. Without process_events, these loops spin without
    ''' pumping messages.
    ''' </summary>
    Public Sub WaitForMouse(Optional ByVal process_events As Boolean = True)
        'pause allow resizing or moving of picture - mouse button down until up
        Do While GetMouseButton() <> 0
            If process_events Then System.Windows.Forms.Application.DoEvents()
        Loop
        'only return when a mouse button is pressed again
        Do While GetMouseButton() = 0
            If process_events Then System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

End Module
