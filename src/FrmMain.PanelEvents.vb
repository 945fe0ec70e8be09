' Event handlers for the main form of a background image editor: finishing or cancelling, placing
' the image on the page, zooming, page margins, scale ratio, timers and layout. Placement works
' through an outline rectangle held in GLB_OutlineRect. Align, size, move and rotate change or
' measure that rectangle, then copy its insertion point or rotation onto the background image
' insert so the two stay together. Almost every handler then calls SetSourceImageVariables and
' SetControlsEnabled(-1) to refresh derived state and the toolbar. State is shared through GLB_
' globals such as GLB_Modified, GLB_PageBoundary and the paper margins, which
' SetPaperWorkAreaObjectSize and SetPageBoundaryObject turn back into drawing objects.
Imports System.Math
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Serialize
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.Control
Imports VectorDraw.Professional.ActionUtilities
Imports VectorDraw.Professional.CommandActions
Imports System.IO
Imports RWP564.RWPDLL

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    Private FormStateFlag As Boolean

#Region "Process Buttons"

    ''' <summary>
    ''' Process type 1 needs a nonzero scale ratio before building. Focus goes to the custom ratio
    ''' box or the combo, whichever the user must fix. On success the form closes with
    ''' GLB_AppCloseType = 1. On any error message the controls are enabled again and the form stays
    ''' open.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        If (GLB_ProcessType = 1) Then

            If (GetSelectedScaleRatio() = 0) Then

                MsgBox("Please select a floor plan scale ratio for this page.", MsgBoxStyle.Information, "Background Image Editor")

                If (IsCustomScaleRatioSelected() = True) Then

                    TextEditScaleRatioRight.SelectAll()

                    TextEditScaleRatioRight.Focus()

                Else

                    ComboBoxScaleRatio.Focus()

                End If

                Exit Sub

            End If

        End If

        ' All input is disabled and the buttons repainted before the long BuildAll call. Without
        ' this a second click could start another build.
        PanelProperties1.Enabled = False

        SetControlsEnabled(0)

        ButtonOk.Enabled = False

        ButtonOk.Refresh()

        ButtonCancel.Enabled = False

        ButtonCancel.Refresh()

        ' DoEvents lets the disabled state paint before BuildAll blocks the UI thread.
        Application.DoEvents()

        Dim ErrorMessage As String

        ErrorMessage = BuildAll()

        ' A non-empty string compares greater than "", so any returned text counts as failure.
        ' Nothing compares like "" in Visual Basic, so it counts as success.
        If (ErrorMessage > "") Then

            MsgBox("The following error has occurred while building the background image." & vbCrLf & vbCrLf & ErrorMessage, MsgBoxStyle.Information, "Background Image Editor")

            Me.Enabled = True

            PanelProperties1.Enabled = True

            SetControlsEnabled()

            ButtonOk.Enabled = True

            ButtonOk.Refresh()

            ButtonCancel.Enabled = True

            ButtonCancel.Refresh()

            Exit Sub

        End If

        ' A new project data file is written only in process type 1 and only when a return path
        ' was supplied.
        If (GLB_ProcessType = 1 And GLB_ReturnDataFilePath > "") Then

            ErrorMessage = CreateNewProjectDataFile(GLB_ReturnDataFilePath)

            If (ErrorMessage > "") Then

                MsgBox("The following error has occurred while creating the new project data file." & vbCrLf & vbCrLf & ErrorMessage, MsgBoxStyle.Information, "Background Image Editor")

                Me.Enabled = True

                PanelProperties1.Enabled = True

                SetControlsEnabled()

                ButtonOk.Enabled = True

                ButtonOk.Refresh()

                ButtonCancel.Enabled = True

                ButtonCancel.Refresh()

                Exit Sub

            End If

        End If

        ' Records that the form closed through OK; Cancel sets -1 instead.
        GLB_AppCloseType = 1

        Me.Close()

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click

        GLB_AppCloseType = -1

        Me.Close()


    End Sub

#End Region

#Region "Right Side Panel Controls"

    ''' <summary>
    ''' Each alignment button carries its position code in Tag. Val turns a missing or non-numeric
    ''' tag into 0.
    ''' </summary>
    Private Sub ToolStripPositionAlign_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripPositionAlignLowerLeft.MouseDown, ToolStripPositionAlignUpperLeft.MouseDown, ToolStripPositionAlignUpperRight.MouseDown, ToolStripPositionAlignLowerRight.MouseDown, ToolStripPositionAlignCenter.MouseDown

        AlignOutlineRectToPage(GLB_OutlineRect, GLB_BackgroundImageInsert, Val(sender.tag), True)
        SetSourceImageVariables()
        SetControlsEnabled(-1)

    End Sub

#End Region

#Region "Toolstrip Buttons Size"

    ''' <summary>
    ''' Scales the image uniformly so its width matches the page boundary width. Example: page width
    ''' 10 and width 4 at unit scale give scale 2.5 on both axes, so a unit-scale height of 3
    ''' becomes 7.5.
    ''' </summary>
    Private Sub ToolStripSizeToWidth_Click(sender As Object, e As EventArgs) Handles ToolStripSizeToWidth.Click

        Dim BackgroundImage As vdInsert
        Dim NewWidth As Double
        Dim NewWidthScale As Double
        Dim OriginalRotation As Double

        BackgroundImage = GLB_BackgroundImageInsert

        NewWidth = GLB_PageBoundary.x2 - GLB_PageBoundary.x1
        OriginalRotation = BackgroundImage.Rotation

        ' Scale is reset to 1 first so the ratio is taken against the image's own size rather than
        ' its current scaled size.
        BackgroundImage.Xscale = 1
        BackgroundImage.Yscale = 1
        BackgroundImage.Update()

        NewWidthScale = NewWidth / BackgroundImage.BoundingBox.Width

        GLB_Modified = True

        BackgroundImage.Xscale = NewWidthScale
        BackgroundImage.Yscale = NewWidthScale
        ' Rotation is cleared while the outline is sized so the bounding box gives unrotated width
        ' and height. The saved rotation is put back afterwards.
        BackgroundImage.Rotation = 0.0#
        BackgroundImage.Update()

        GLB_OutlineRect.Width = BackgroundImage.BoundingBox.Width
        GLB_OutlineRect.Height = BackgroundImage.BoundingBox.Height
        GLB_OutlineRect.Update()

        BackgroundImage.Rotation = OriginalRotation
        BackgroundImage.Update()

        AlignOutlineRectToPage(GLB_OutlineRect, GLB_BackgroundImageInsert, 5, False)

        SetSourceImageVariables()
        SetControlsEnabled(-1)

        BackgroundImage = Nothing

        VDMain.BaseControl.ActiveDocument.Redraw(True)

    End Sub

    ''' <summary>
    ''' Same steps as size-to-width, but the uniform scale is page height divided by image height at
    ''' unit scale.
    ''' </summary>
    Private Sub ToolStripSizeToHeight_Click(sender As Object, e As EventArgs) Handles ToolStripSizeToHeight.Click

        Dim BackgroundImage As vdInsert
        Dim NewHeight As Double
        Dim NewHeightScale As Double
        Dim OriginalRotation As Double

        BackgroundImage = GLB_BackgroundImageInsert

        NewHeight = GLB_PageBoundary.y2 - GLB_PageBoundary.y1
        OriginalRotation = BackgroundImage.Rotation

        BackgroundImage.Xscale = 1
        BackgroundImage.Yscale = 1
        BackgroundImage.Update()

        NewHeightScale = NewHeight / BackgroundImage.BoundingBox.Height

        GLB_Modified = True

        BackgroundImage.Xscale = NewHeightScale
        BackgroundImage.Yscale = NewHeightScale
        BackgroundImage.Rotation = 0.0#

        BackgroundImage.Update()

        GLB_OutlineRect.Width = BackgroundImage.BoundingBox.Width
        GLB_OutlineRect.Height = BackgroundImage.BoundingBox.Height
        GLB_OutlineRect.Update()

        BackgroundImage.Rotation = OriginalRotation
        BackgroundImage.Update()

        AlignOutlineRectToPage(GLB_OutlineRect, GLB_BackgroundImageInsert, 5, False)

        SetSourceImageVariables()
        SetControlsEnabled(-1)

        BackgroundImage = Nothing
        VDMain.BaseControl.ActiveDocument.Redraw(True)


    End Sub

    ''' <summary>
    ''' The button is disabled while SizeOutlineRectProcedure runs so further mouse-downs are
    ''' ignored. The step is one pixel in drawing units at the current zoom.
    ''' </summary>
    Private Sub ToolStripSizeIncrease_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripSizeIncrease.MouseDown

        sender.enabled = False
        SizeOutlineRectProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, 3, VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize, 350, 10)
        SetSourceImageVariables()
        SetControlsEnabled(-1)
        sender.enabled = True

    End Sub

    Private Sub ToolStripSizeDecrease_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripSizeDecrease.MouseDown

        sender.enabled = False

        ' A negative pixel-size step shrinks the outline instead of growing it.
        SizeOutlineRectProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, 3, -VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize, 350, 10)
        SetSourceImageVariables()
        SetControlsEnabled(-1)
        sender.enabled = True

    End Sub

#End Region

#Region "Toolstrip Buttons Position"

    ''' <summary>
    ''' Moves the outline rectangle one step in the direction coded in the button's Tag, then moves
    ''' the image insertion point to match. The handler returns before touching anything when no
    ''' background image insert is found for GLB_PageId.
    ''' </summary>
    Private Sub ToolStripPositionMove_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripPositionMoveLeft.MouseDown, ToolStripPositionMoveRight.MouseDown, ToolStripPositionMoveUp.MouseDown, ToolStripPositionMoveDown.MouseDown

        Dim MoveDirectionNumber As Integer

        MoveDirectionNumber = Val(sender.Tag)

        Using BackgroundImage As vdInsert = GetBackgroundImageInsert(VDMain.BaseControl, GLB_PageId)

            If (BackgroundImage Is Nothing) Then
                Exit Sub
            End If

            sender.enabled = False

            ' The real outline is hidden during the move. A blue visible clone is added to the
            ' layout as a marker and removed again before the outline is shown.
            GLB_OutlineRect.ShowGrips = False
            GLB_OutlineRect.visibility = vdFigure.VisibilityEnum.Invisible
            GLB_OutlineRect.Update()

            Using NewRect As vdRect = GLB_OutlineRect.Clone(Nothing)
                Dim BackgroundLockStatus As Boolean

                NewRect.visibility = vdFigure.VisibilityEnum.Visible
                NewRect.PenColor.FromRGB(0, 0, 255)
                NewRect.Update()

                VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.AddItem(NewRect)

                NewRect.Invalidate()

                Using Selset As New vdSelection("0")
                    Selset.SetUnRegisterDocument(VDMain.BaseControl.ActiveDocument)
                    ' Only the outline rectangle is in the selection. The image follows by taking
                    ' the outline's new insertion point afterwards.
                    Selset.Add(GLB_OutlineRect)
                    MoveSelectionSet(Selset, MoveDirectionNumber, VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize, 0, 500, 10)
                    ' The image layer's lock state is saved, cleared for the edit, then restored,
                    ' so the layer ends locked or unlocked as before.
                    BackgroundLockStatus = BackgroundImage.Layer.Lock
                    BackgroundImage.Layer.Lock = False
                    BackgroundImage.InsertionPoint = GLB_OutlineRect.InsertionPoint
                    BackgroundImage.Update()
                    BackgroundImage.Layer.Lock = BackgroundLockStatus
                End Using

                VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.RemoveItem(NewRect)

            End Using

        End Using

        SetSourceImageVariables()
        GLB_OutlineRect.ShowGrips = True
        GLB_OutlineRect.visibility = vdFigure.VisibilityEnum.Visible
        GLB_OutlineRect.Update()

        SetControlsEnabled(-1)
        VDMain.BaseControl.ActiveDocument.Redraw(True)

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

        sender.enabled = True

    End Sub

#End Region

#Region "Toolstrip Buttons Rotate"

    ''' <summary>
    ''' Each button's Tag holds a signed degree amount. The same handler serves both clockwise and
    ''' counter-clockwise buttons. The sender stays disabled until the rotation and refresh finish.
    ''' </summary>
    Private Sub ToolStripButtonRotate_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButtonRotateCW1.MouseDown, ToolStripButtonRotateCW15.MouseDown, ToolStripButtonRotateCW45.MouseDown, ToolStripButtonRotateCW90.MouseDown, ToolStripButtonRotateCCW1.MouseDown, ToolStripButtonRotateCCW15.MouseDown, ToolStripButtonRotateCCW45.MouseDown, ToolStripButtonRotateCCW90.MouseDown

        sender.enabled = False

        Dim RotationDegrees As Single
        RotationDegrees = Val(sender.tag)

        RotateOutlineRectProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, RotationDegrees, True, 0, 500, 100)

        SetSourceImageVariables()
        SetControlsEnabled(-1)

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

        sender.enabled = True

    End Sub

    ''' <summary>
    ''' Sets an absolute angle rather than adding to the current one. The matrix moves the bounding
    ''' box midpoint to the origin, undoes the current rotation, applies the entered angle, and
    ''' moves back. Example: at 30 degrees with 45 entered, the net turn is +15 degrees about the
    ''' midpoint.
    ''' </summary>
    Private Sub ButtonAngleSetDegrees_Click(sender As Object, e As EventArgs) Handles ButtonAngleSetDegrees.Click

        Using M As New Matrix

            Dim RotationPoint As gPoint

            RotationPoint = GLB_OutlineRect.BoundingBox.MidPoint

            GLB_Modified = True

            M.TranslateMatrix(-1 * (RotationPoint))

            ' Rotation is negated directly while the entered value goes through DegreesToRadians,
            ' so Rotation is held in radians.
            M.RotateZMatrix(-GLB_OutlineRect.Rotation)
            M.RotateZMatrix(DegreesToRadians(NumericUpDownRotation.Value))

            M.TranslateMatrix(RotationPoint)

            GLB_OutlineRect.Transformby(M)

            ' The image copies the transformed outline's insertion point and rotation so both stay
            ' aligned.
            GLB_BackgroundImageInsert.InsertionPoint = GLB_OutlineRect.InsertionPoint
            GLB_BackgroundImageInsert.Rotation = GLB_OutlineRect.Rotation
            GLB_BackgroundImageInsert.Update()

            SetSourceImageVariables()

        End Using

        SetAngleLabel(GLB_OutlineRect)
        SetControlsEnabled(-1)

        VDMain.BaseControl.ActiveDocument.Redraw(True)

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Undoes only the current rotation about the bounding box midpoint, leaving rotation at zero
    ''' and position otherwise unchanged.
    ''' </summary>
    Private Sub ButtonAngleReset_Click(sender As Object, e As EventArgs) Handles ButtonAngleReSet.Click

        Using M As New Matrix

            Dim RotationPoint As gPoint

            RotationPoint = GLB_OutlineRect.BoundingBox.MidPoint

            GLB_Modified = True

            M.TranslateMatrix(-1 * (RotationPoint))

            M.RotateZMatrix(-GLB_OutlineRect.Rotation)

            M.TranslateMatrix(RotationPoint)

            GLB_OutlineRect.Transformby(M)

            GLB_BackgroundImageInsert.InsertionPoint = GLB_OutlineRect.InsertionPoint
            GLB_BackgroundImageInsert.Rotation = GLB_OutlineRect.Rotation

            GLB_BackgroundImageInsert.Update()

            SetSourceImageVariables()

        End Using

        SetAngleLabel(GLB_OutlineRect)

        VDMain.BaseControl.ActiveDocument.Redraw(True)

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub


#End Region

#Region "Toolstrip Export Quality"

    ''' <summary>
    ''' Marks the document modified only when the selected DPI differs from the stored one.
    ''' Reselecting the same value leaves GLB_Modified alone.
    ''' </summary>
    Private Sub ComboBoxExportDPI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxExportDPI.SelectedIndexChanged

        If (GLB_TilesDPI(1) <> GLB_DPI.Items(ComboBoxExportDPI.SelectedIndex).Value) Then
            GLB_Modified = True
        End If

        GLB_TilesDPI(1) = GLB_DPI.Items(ComboBoxExportDPI.SelectedIndex).Value

    End Sub

#End Region

#Region "Misc Form Events"

    Private Sub TimerStartUp_Tick(sender As Object, e As EventArgs) Handles TimerStartUp.Tick

        ' The timer is stopped before StartUp so startup runs once, not on every tick.
        TimerStartUp.Enabled = False

        StartUp()

    End Sub

#End Region

#Region "Toolstrip Buttons Zoom"

    Public Sub ToolStripButtonZoomFit_Click(sender As Object, e As EventArgs) Handles ToolStripButtonZoomFit.Click

        VDMain.BaseControl.ActiveDocument.ZoomExtents()

        VDMain.BaseControl.Redraw()

        ' Focus goes back to the drawing control only when it is enabled; a disabled control
        ' cannot take focus.
        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    Private Sub ToolStripButtonZoomOut_Click(sender As Object, e As EventArgs) Handles ToolStripButtonZoomOut.Click

        Dim vDoc As vdDocument

        vDoc = VDMain.BaseControl.ActiveDocument

        ' A larger ViewSize shows more of the drawing. Each step multiplies it by 1.2, capped at
        ' GLB_MaxViewSize, so 10 becomes 12. It also works from the 0.3 floor of zoom in.
        If (vDoc.ViewSize >= 0.3) Then

            Dim newSize As Double

            newSize = vDoc.ViewSize * 1.2

            If (newSize > GLB_MaxViewSize) Then

                newSize = GLB_MaxViewSize

            End If

            vDoc.ViewSize = newSize

            vDoc.Redraw(True)

        End If

        vDoc = Nothing

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    ''' <summary>
    ''' A smaller ViewSize shows less of the drawing. Each step divides by 1.2 with a floor of 0.3.
    ''' Example: 0.33 / 1.2 = 0.275, which is raised to 0.3. At exactly 0.3 nothing changes and no
    ''' redraw happens.
    ''' </summary>
    Private Sub ToolStripButtonZoomIn_Click(sender As Object, e As EventArgs) Handles ToolStripButtonZoomIn.Click

        Dim vDoc As vdDocument

        vDoc = VDMain.BaseControl.ActiveDocument

        If (vDoc.ViewSize > 0.3) Then

            Dim NewSize As Double

            NewSize = vDoc.ViewSize / 1.2

            If (NewSize < 0.3) Then

                NewSize = 0.3

            End If

            vDoc.ViewSize = NewSize

            vDoc.Redraw(True)

        End If

        vDoc = Nothing

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Setting cancel suppresses the control's own wheel handling so only this stepped zoom
    ''' applies. The sign of Delta times GLB_MouseWheelDirection picks the direction, so that global
    ''' can flip it. Example: Delta 120 with direction -1 gives a negative product, which divides
    ''' ViewSize by 1.2 and zooms in.
    ''' </summary>
    Private Sub VDBaseControl_vdMouseWheel(e As MouseEventArgs, ByRef cancel As Boolean) Handles VDBaseControl.vdMouseWheel

        cancel = True

        Dim vDoc As vdDocument

        vDoc = VDMain.BaseControl.ActiveDocument

        If (e.Delta <> 0) Then

            Dim NewViewSize As Double

            If (e.Delta * GLB_MouseWheelDirection) < 0 Then

                NewViewSize = vDoc.ViewSize / 1.2

            Else

                NewViewSize = vDoc.ViewSize * 1.2

            End If

            ' Both wheel directions share the same limits as the zoom buttons: 0.3 at the low end
            ' and GLB_MaxViewSize at the high end.
            If (NewViewSize < 0.3) Then

                NewViewSize = 0.3

            ElseIf (NewViewSize > GLB_MaxViewSize) Then

                NewViewSize = GLB_MaxViewSize

            End If

            vDoc.ViewSize = NewViewSize

            vDoc.Redraw(True)

            vDoc = Nothing

        End If

    End Sub

#End Region

#Region "Margin Textbox Events"

    Private Sub TxtMarginHorizontal_GotFocus(sender As Object, e As EventArgs) Handles txtMarginHorizontal.GotFocus

        ' The trimmed text on entry is kept in Tag so empty or badly formatted input can be put
        ' back on leaving.
        txtMarginHorizontal.Tag = txtMarginHorizontal.Text.Trim()
        txtMarginHorizontal.SelectAll()

    End Sub

    ''' <summary>
    ''' Validates the horizontal margin on leaving the box and applies it to both the left and right
    ''' margins. The maximum is a third of the paper width; for example, paper 8.5 wide allows at
    ''' most about 2.83.
    ''' </summary>
    Private Sub TxtMarginHorizontal_LostFocus(sender As Object, e As EventArgs) Handles txtMarginHorizontal.LostFocus

        ' While the application is closing no validation or message box runs.
        If (GLB_AppClosing = True) Then

            Exit Sub

        End If

        Dim FormattedValue As String
        Dim ReturnValue As Double

        FormattedValue = ""
        ReturnValue = 0.0#

        txtMarginHorizontal.Text = txtMarginHorizontal.Text.Trim()

        ' An empty box restores the previous text and leaves the margins untouched.
        If (txtMarginHorizontal.Text = "") Then

            txtMarginHorizontal.Text = txtMarginHorizontal.Tag
            Exit Sub

        Else

            ' Typing "0" skips parsing, so ReturnValue stays 0 and the margin is cleared.
            If (txtMarginHorizontal.Text <> "0") Then

                Dim FoundCount As Integer
                Dim MeasurementType As Integer

                MeasurementType = 0 'Don't know yet

                FormattedValue = SeparateMeasurementsInTextString(txtMarginHorizontal.Text)

                ReturnValue = ConvertTextStringValueToInches(FormattedValue, GLB_PaperObject.Width / 3, FoundCount, MeasurementType)

                ' A parsed string that converts to 0 is treated as an unreadable measurement and
                ' mapped to the -2 error code.
                If (FormattedValue > "" And ReturnValue = 0.0#) Then

                    ReturnValue = -2.0#

                End If

            End If

        End If

        ' On -1 (too large) the entered text is kept and focus returns so the user can edit it. On
        ' -2 the saved text is restored first.
        If (ReturnValue = -1.0#) Then

            MsgBox("The horizontal margin value cannot exceed " & GetFormattedTextFromInchesUsingDefaults((GLB_PaperObject.Width / 3)) & "." & vbCrLf & vbCrLf & "Please enter a new margin value.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Margin Error")

            txtMarginHorizontal.SelectAll()
            txtMarginHorizontal.Focus()
            Exit Sub

        ElseIf (ReturnValue = -2.0#) Then

            MsgBox("The value you entered is not in a valid measurement format." & vbCrLf & vbCrLf & "Any common measurement format can be used such as 2 Feet 3 Inches, 2' 3"", 27.25 Inches, 450 mm, 450 millimeters, etc." & vbCrLf & vbCrLf & "To clear the margin enter a '0'.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Measurement Error")

            txtMarginHorizontal.Text = txtMarginHorizontal.Tag
            txtMarginHorizontal.SelectAll()
            txtMarginHorizontal.Focus()
            Exit Sub

        End If

        ' The accepted value is rewritten in the default display format. Both margins are then set
        ' and the work area and page boundary rebuilt before redrawing.
        txtMarginHorizontal.Text = GetFormattedTextFromInchesUsingDefaults(ReturnValue)
        txtMarginHorizontal.Tag = ""

        GLB_PaperMarginLeft = ReturnValue
        GLB_PaperMarginRight = ReturnValue

        SetPaperWorkAreaObjectSize()
        SetPageBoundaryObject()

        VDMain.BaseControl.Redraw()

    End Sub

    Private Sub TxtMarginVertical_GotFocus(sender As Object, e As EventArgs) Handles txtMarginVertical.GotFocus

        txtMarginVertical.Tag = txtMarginVertical.Text.Trim()
        txtMarginVertical.SelectAll()

    End Sub

    ''' <summary>
    ''' Mirrors the horizontal handler for the top and bottom margins. The limit here is a third of
    ''' the paper height.
    ''' </summary>
    Private Sub TxtMarginVertical_LostFocus(sender As Object, e As EventArgs) Handles txtMarginVertical.LostFocus

        If (GLB_AppClosing = True) Then

            Exit Sub

        End If

        Dim FormattedValue As String
        Dim ReturnValue As Double

        FormattedValue = ""
        ReturnValue = 0.0#

        txtMarginVertical.Text = txtMarginVertical.Text.Trim()

        If (txtMarginVertical.Text = "") Then

            txtMarginVertical.Text = txtMarginVertical.Tag
            Exit Sub

        Else

            If (txtMarginVertical.Text <> "0") Then

                Dim FoundCount As Integer
                Dim MeasurementType As Integer

                MeasurementType = 0 'Don't know yet

                FormattedValue = SeparateMeasurementsInTextString(txtMarginVertical.Text)

                ReturnValue = ConvertTextStringValueToInches(FormattedValue, GLB_PaperObject.Height / 3, FoundCount, MeasurementType)

                If (FormattedValue > "" And ReturnValue = 0.0#) Then

                    ReturnValue = -2.0#

                End If

            End If

        End If

        If (ReturnValue = -1.0#) Then

            MsgBox("The vertical margin value cannot exceed " & GetFormattedTextFromInchesUsingDefaults((GLB_PaperObject.Height / 3)) & "." & vbCrLf & vbCrLf & "Please enter a new margin value.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Margin Error")

            txtMarginVertical.SelectAll()
            txtMarginVertical.Focus()
            Exit Sub

        ElseIf (ReturnValue = -2.0#) Then

            MsgBox("The value you entered is not in a valid measurement format." & vbCrLf & vbCrLf & "Any common measurement format can be used such as 2 Feet 3 Inches, 2' 3"", 27.25 Inches, 450 mm, 450 millimeters, etc." & vbCrLf & vbCrLf & "To clear the margin enter a '0'.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Measurement Error")

            txtMarginVertical.Text = txtMarginVertical.Tag

            txtMarginVertical.SelectAll()
            txtMarginVertical.Focus()
            Exit Sub

        End If

        txtMarginVertical.Text = GetFormattedTextFromInchesUsingDefaults(ReturnValue)
        txtMarginVertical.Tag = ""

        GLB_PaperMarginTop = ReturnValue
        GLB_PaperMarginBottom = ReturnValue

        SetPaperWorkAreaObjectSize()
        SetPageBoundaryObject()

        VDMain.BaseControl.Redraw()

    End Sub

    ''' <summary>
    ''' Clears the horizontal margin without validation. Tag is emptied too, so a later blank entry
    ''' restores an empty box.
    ''' </summary>
    Private Sub ButtonHorizontalMarginClear_Click(sender As Object, e As EventArgs) Handles ButtonHorizontalMarginClear.Click

        txtMarginHorizontal.Text = ""
        txtMarginHorizontal.Tag = ""

        GLB_PaperMarginLeft = 0.0#
        GLB_PaperMarginRight = 0.0#

        SetPaperWorkAreaObjectSize()
        SetPageBoundaryObject()

        VDMain.BaseControl.Redraw()

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Clears the top and bottom margins the same way the horizontal clear button does for left and
    ''' right.
    ''' </summary>
    Private Sub ButtonVerticalMarginClear_Click(sender As Object, e As EventArgs) Handles ButtonVerticalMarginClear.Click

        txtMarginVertical.Text = ""
        txtMarginVertical.Tag = ""

        GLB_PaperMarginTop = 0.0#
        GLB_PaperMarginBottom = 0.0#

        SetPaperWorkAreaObjectSize()
        SetPageBoundaryObject()

        VDMain.BaseControl.Redraw()

        If (VDMain.Enabled = True) Then

            VDMain.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Enter is swallowed and moves focus to the vertical margin box. Leaving this box runs its
    ''' LostFocus validation.
    ''' </summary>
    Private Sub TxtMarginHorizontal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMarginHorizontal.KeyPress

        If (e.KeyChar = ControlChars.Cr) Then

            e.Handled = True
            txtMarginVertical.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Enter in the vertical box hands focus to the drawing control, which triggers the vertical
    ''' margin's validation.
    ''' </summary>
    Private Sub TxtMarginVertical_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMarginVertical.KeyPress

        If (e.KeyChar = ControlChars.Cr) Then

            e.Handled = True
            If (VDMain.Enabled = True) Then
                VDMain.Focus()
            End If

        End If

    End Sub

#End Region

#Region "Scale Ratio"

    ''' <summary>
    ''' A Tag of 1 makes this handler do nothing, so code can change the selection with Tag set to 1
    ''' without this update running.
    ''' </summary>
    Private Sub ComboBoxScaleRatio_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxScaleRatio.SelectedIndexChanged

        If (ComboBoxScaleRatio.Tag = 1) Then

            Exit Sub

        End If

        GLB_ScaleRatioRight = GetScaleRatioRightValueFromText(ComboBoxScaleRatio.Text)

        ' A zero result from the combo text falls back to the number in the custom ratio box.
        If (GLB_ScaleRatioRight = 0) Then

            GLB_ScaleRatioRight = Val(TextEditScaleRatioRight.Text)

        End If

        SetScaleRatioRightTextEditText(True)

        SetScaleRatioControlsEnabled()

    End Sub

    ''' <summary>
    ''' The typed ratio is stored only while the custom entry is selected. Val reads the leading
    ''' number and yields 0 for non-numeric text.
    ''' </summary>
    Private Sub TextEditScaleRatioRight_LostFocus(sender As Object, e As EventArgs) Handles TextEditScaleRatioRight.LostFocus

        If (TextEditScaleRatioRight.Tag = 1) Then

            Exit Sub

        End If

        If (IsCustomScaleRatioSelected() = True) Then

            TextEditScaleRatioRight.Text = TextEditScaleRatioRight.Text.Trim

            GLB_ScaleRatioRight = Val(TextEditScaleRatioRight.Text)

        End If


    End Sub

#End Region

    Private Sub TxtPageName_TextChanged(sender As Object, e As EventArgs) Handles TxtPageName.TextChanged
        GLB_PageName = TxtPageName.Text.Trim()
    End Sub

    ''' <summary>
    ''' Polls whether the named process is still running. The timer is paused during the check and
    ''' restarted only when the check passes. The name "DEBUG" turns polling off for good.
    ''' </summary>
    Private Sub TimerAutoShutDown_Tick(sender As Object, e As EventArgs) Handles TimerAutoShutDown.Tick

        TimerAutoShutDown.Enabled = False

        If (GLB_AppProcessName = "DEBUG") Then Exit Sub

        ' End stops the application at once, without going through Me.Close, so GLB_AppCloseType
        ' is not set on this path.
        If (IsApplicationRunning(GLB_AppProcessName, True, False) = False) Then End

        TimerAutoShutDown.Enabled = True

    End Sub

    ''' <summary>
    ''' Lays out the drawing control and its cover panel inside the client area, and does nothing
    ''' for negative process types. Process type 3 uses the full width and leaves the progress
    ''' panel's height free at the bottom. Other types fit between the properties panel, the zoom
    ''' bar and the bottom bar.
    ''' </summary>
    Public Sub FormResize()

        If (GLB_ProcessType < 0) Then Exit Sub

        Dim DrawLeft As Integer
        Dim DrawTop As Integer
        Dim DrawWidth As Integer
        Dim DrawHeight As Integer

        DrawLeft = 0
        DrawTop = 0
        DrawWidth = Me.ClientSize.Width
        DrawHeight = Me.ClientSize.Height

        If (GLB_ProcessType = 3) Then

            DrawHeight = Me.ClientSize.Height - PanelProgress.Height

        Else

            DrawWidth = PanelProperties.Left

            DrawTop = PanelZoomBar.Top + PanelZoomBar.Height
            ' Reduces to the bottom bar's Top minus the zoom bar's bottom edge. Example: client
            ' height 800, zoom bar at 0 with height 30, bottom bar Top 770 gives 800 - 30 - 30 =
            ' 740.
            DrawHeight = ((DrawHeight - (PanelZoomBar.Top + PanelZoomBar.Height)) - (Me.ClientSize.Height - PanelBottomBar.Top))

        End If

        VDMain.Location = New Point(DrawLeft, DrawTop)
        VDMain.Size = New Size(DrawWidth, DrawHeight)
        VDMain.SetShowLayoutTab(False)
        ' The cover panel takes exactly the drawing control's bounds so it can overlay it.
        PanelMainCover.Location = VDMain.Location
        PanelMainCover.Size = VDMain.Size

        ' The bottom bar's resize handler is called directly so its contents are laid out after
        ' every form resize.
        PanelBottomBar_Resize(Nothing, Nothing)

    End Sub


End Class
