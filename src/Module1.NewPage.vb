Imports System.IO
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

Partial Module Module1

    ''' <summary>
    ''' Makes the paper of a new page (sizes in inches, x and y its lower-left corner): the paper
    ''' rect PAPER_ and the work area PAPERWORKRECT_ inset by the margins, both on the page's paper
    ''' layer, where GetPaperObject finds them. GLB_PaperWidth and GLB_PaperHeight keep the paper
    ''' upright (the shorter side is the width) and GLB_PaperOrientation says how it lies, so 11 x
    ''' 8.5 gives an 8.5 x 11 paper in landscape, as SetPositionLabel and GetPaperSize read them.
    ''' </summary>
    Public Sub CreatePaperObjects(ByVal paper_width As Double, ByVal paper_height As Double, ByVal x As Double, ByVal y As Double)
        Dim layer_name As String
        Dim layer As vdLayer
        Dim paper_rect As vdRect
        Dim work_rect As vdRect
        Dim active_document As vdDocument = FrmMain.VDMain.BaseControl.ActiveDocument

        ' A paper left over (one of zero width) is taken away first, so only one paper is found.
        RemovePaperObjects()

        With active_document
            ' CreateLayers has made the paper layer already; it is made here the same way when it
            ' is missing.
            layer_name = GetLayerNameForCategoryType(1, 0, "PAPER_" & GLB_PageId)
            layer = .Layers.FindName(layer_name)
            If (layer Is Nothing) Then
                layer = .Layers.Add(layer_name)
                layer.Frozen = False
                layer.Lock = True
                layer.Update()
            End If

            'Add paper rect, then the paper work rect. It starts as large as the paper; the margins are applied below.
            paper_rect = AddPaperRect(active_document, layer, "PAPER_" & GLB_PageId, Drawing.Color.Black, x, y, paper_width, paper_height)
            work_rect = AddPaperRect(active_document, layer, "PAPERWORKRECT_" & GLB_PageId, Drawing.Color.Gray, x, y, paper_width, paper_height)
        End With
        active_document = Nothing

        GLB_PaperObject = paper_rect
        GLB_PaperWorkAreaObject = work_rect

        ' A paper wider than it is high lies in landscape. A square paper counts as portrait.
        If (paper_width > paper_height) Then
            GLB_PaperOrientation = PaperOrientationEnum.PaperOrientationLandscape
            GLB_PaperWidth = paper_height
            GLB_PaperHeight = paper_width
        Else
            GLB_PaperOrientation = PaperOrientationEnum.PaperOrientationPortrait
            GLB_PaperWidth = paper_width
            GLB_PaperHeight = paper_height
        End If

        ' The margins kept from the last time are brought within this paper's limits. That also
        ' insets the work area and sets the page boundary the background image is fitted to.
        ValidatePaperMargins()
    End Sub

    'A paper rect of the new page on the paper layer, added to the drawing.
    Private Function AddPaperRect(ByVal active_document As vdDocument, ByVal layer As vdLayer, ByVal label As String, ByVal pen_color As Drawing.Color,
                                  ByVal x As Double, ByVal y As Double, ByVal rect_width As Double, ByVal rect_height As Double) As vdRect
        Dim new_rect As New vdRect(active_document, New gPoint(x, y), rect_width, rect_height, 0)
        new_rect.Layer = layer
        new_rect.Label = label
        new_rect.PenColor = New vdColor(pen_color)
        new_rect.PenWidth = 0
        new_rect.ShowGrips = False
        new_rect.visibility = vdFigure.VisibilityEnum.Visible
        new_rect.HighLight = False
        new_rect.Update()
        active_document.ActiveLayOut.Entities.AddItem(new_rect)
        Return new_rect
    End Function

    ''' <summary>
    ''' Takes the paper rect and the work area out of the drawing and clears their globals and the
    ''' page boundary. Missing objects are passed over.
    ''' </summary>
    Public Sub RemovePaperObjects()
        With FrmMain.VDMain.BaseControl.ActiveDocument
            If (Not GLB_PaperWorkAreaObject Is Nothing) Then
                .ActiveLayOut.Entities.RemoveItem(GLB_PaperWorkAreaObject)
                GLB_PaperWorkAreaObject = Nothing
            End If
            If (Not GLB_PaperObject Is Nothing) Then
                .ActiveLayOut.Entities.RemoveItem(GLB_PaperObject)
                GLB_PaperObject = Nothing
            End If
        End With
        GLB_PageBoundary = New RectDoubleType
    End Sub

    ''' <summary>
    ''' Clears the values of the imported PDF page (erase_source_image) and of the paper made from
    ''' it (erase_paper), as before a different PDF is chosen. The editing DPI, the margins and the
    ''' scale ratio are the user's settings and stay. The drawing objects are taken away by
    ''' RemoveBackgroundImage and RemovePaperObjects.
    ''' </summary>
    Public Sub EraseGlobalVariables(ByVal erase_source_image As Boolean, ByVal erase_paper As Boolean)
        If (erase_source_image = True) Then
            GLB_SourceImagePath = ""
            GLB_SourceImagePassword = ""
            GLB_SourceImagePageNumber = 0
            GLB_SourceImageX = 0
            GLB_SourceImageY = 0
            GLB_SourceImageScale = 0
            GLB_SourceImageRotation = 0
            GLB_SourceImageWidth = 0
            GLB_SourceImageHeight = 0
            GLB_SourceImageCropBox = RectangleF.Empty
            GLB_PDFRotateValue = 0

            ' The tiles of the page were deleted with it, so both the editing and the final row
            ' and column counts go back to 0.
            If (Not GLB_TilesRowCount Is Nothing) Then
                For i As Integer = 0 To GLB_TilesRowCount.GetUpperBound(0)
                    GLB_TilesRowCount(i) = 0
                Next
            End If
            If (Not GLB_TilesColCount Is Nothing) Then
                For i As Integer = 0 To GLB_TilesColCount.GetUpperBound(0)
                    GLB_TilesColCount(i) = 0
                Next
            End If
        End If

        If (erase_paper = True) Then
            GLB_PaperWidth = 0
            GLB_PaperHeight = 0
            GLB_PaperOrientation = PaperOrientationEnum.PaperOrientationPortrait
            GLB_PageBoundary = New RectDoubleType
        End If
    End Sub

    ''' <summary>
    ''' Fits the work area to the paper less the current margins: the left and bottom margins move
    ''' its corner, and all four take from its size. For example, an 8.5 x 11 paper with 0.5 left
    ''' and right and 1 top and bottom gives a 7.5 x 9 work area at 0.5, 1.
    ''' </summary>
    Public Sub SetPaperWorkAreaObjectSize()
        If (GLB_PaperObject Is Nothing) Or (GLB_PaperWorkAreaObject Is Nothing) Then
            Exit Sub
        End If

        Dim work_width As Double
        Dim work_height As Double
        Dim old_layer_lock As Boolean

        work_width = GLB_PaperObject.Width - GLB_PaperMarginLeft - GLB_PaperMarginRight
        work_height = GLB_PaperObject.Height - GLB_PaperMarginTop - GLB_PaperMarginBottom
        If (work_width < 0) Then work_width = 0
        If (work_height < 0) Then work_height = 0

        With GLB_PaperWorkAreaObject
            ' The paper layer is locked, so the lock is lifted for the change and then restored.
            If (Not .Layer Is Nothing) Then
                old_layer_lock = .Layer.Lock
                .Layer.Lock = False
            End If

            .InsertionPoint = New gPoint(GLB_PaperObject.InsertionPoint.x + GLB_PaperMarginLeft, GLB_PaperObject.InsertionPoint.y + GLB_PaperMarginBottom)
            .Width = work_width
            .Height = work_height
            .Update()

            If (Not .Layer Is Nothing) Then
                .Layer.Lock = old_layer_lock
            End If
        End With
    End Sub

    ''' <summary>
    ''' Keeps the margins within what the margin boxes accept: none below 0, and with a paper the
    ''' left and right at most a third of its width and the top and bottom at most a third of its
    ''' height. The work area and the page boundary then follow the margins.
    ''' </summary>
    Public Sub ValidatePaperMargins()
        If (GLB_PaperMarginLeft < 0) Then GLB_PaperMarginLeft = 0
        If (GLB_PaperMarginRight < 0) Then GLB_PaperMarginRight = 0
        If (GLB_PaperMarginTop < 0) Then GLB_PaperMarginTop = 0
        If (GLB_PaperMarginBottom < 0) Then GLB_PaperMarginBottom = 0

        ' Without a paper there is no limit yet; the margins are checked again once it is made.
        If (GLB_PaperObject Is Nothing) Then
            Exit Sub
        End If

        Dim max_horizontal As Double = GLB_PaperObject.Width / 3
        Dim max_vertical As Double = GLB_PaperObject.Height / 3

        If (GLB_PaperMarginLeft > max_horizontal) Then GLB_PaperMarginLeft = max_horizontal
        If (GLB_PaperMarginRight > max_horizontal) Then GLB_PaperMarginRight = max_horizontal
        If (GLB_PaperMarginTop > max_vertical) Then GLB_PaperMarginTop = max_vertical
        If (GLB_PaperMarginBottom > max_vertical) Then GLB_PaperMarginBottom = max_vertical

        SetPaperWorkAreaObjectSize()
        SetPageBoundaryObject()
    End Sub

    ''' <summary>
    ''' Shows the margins in the margin boxes, the horizontal box the left margin and the vertical
    ''' box the top one (each entry sets both sides), in the measurement format of the parameters.
    ''' A margin of 0 shows an empty box, as the Clear buttons leave it. The Tag holds the text an
    ''' empty or invalid entry goes back to.
    ''' </summary>
    Public Sub SetMarginLabels()
        With FrmMain
            If (GLB_PaperMarginLeft > 0) Then
                .txtMarginHorizontal.Text = GetFormattedTextFromInchesUsingDefaults(GLB_PaperMarginLeft)
            Else
                .txtMarginHorizontal.Text = ""
            End If
            .txtMarginHorizontal.Tag = .txtMarginHorizontal.Text

            If (GLB_PaperMarginTop > 0) Then
                .txtMarginVertical.Text = GetFormattedTextFromInchesUsingDefaults(GLB_PaperMarginTop)
            Else
                .txtMarginVertical.Text = ""
            End If
            .txtMarginVertical.Tag = .txtMarginVertical.Text
        End With
    End Sub

    ''' <summary>
    ''' True when the selected scale ratio entry has no ratio of its own ("Custom Scale Ratio"), so
    ''' the ratio is typed into TextEditScaleRatioRight. False when nothing is selected.
    ''' </summary>
    Public Function IsCustomScaleRatioSelected() As Boolean
        With FrmMain.ComboBoxScaleRatio
            If (.SelectedIndex < 0) Then
                Return False
            End If
            Return (GetScaleRatioRightValueFromText(.Items(.SelectedIndex).ToString) = 0)
        End With
    End Function

    ''' <summary>
    ''' The right side of the chosen scale ratio (96 for 1:96): the selected entry's, or for the
    ''' custom entry the typed value. 0 when nothing is selected or no custom value is typed.
    ''' </summary>
    Public Function GetSelectedScaleRatio() As Double
        With FrmMain
            If (.ComboBoxScaleRatio.SelectedIndex < 0) Then
                Return 0
            End If

            If (IsCustomScaleRatioSelected() = True) Then
                Dim custom_value As Double = Val(.TextEditScaleRatioRight.Text.Trim)
                If (custom_value < 0) Then custom_value = 0
                Return custom_value
            End If

            Return GetScaleRatioRightValueFromText(.ComboBoxScaleRatio.Items(.ComboBoxScaleRatio.SelectedIndex).ToString)
        End With
    End Function

    ''' <summary>
    ''' The number after the colon of a scale ratio entry, up to the first space: "1:96 (1/8"" =
    ''' 1')" gives 96. Text without a colon, such as "Custom Scale Ratio", gives 0.
    ''' </summary>
    Public Function GetScaleRatioRightValueFromText(ByVal scale_text As String) As Double
        If (scale_text Is Nothing) Then
            Return 0
        End If

        Dim ratio_text As String = scale_text.Trim
        Dim colon_pos As Integer = InStr(ratio_text, ":")
        If (colon_pos = 0) Then
            Return 0
        End If

        ratio_text = Mid(ratio_text, colon_pos + 1).Trim
        Dim space_pos As Integer = InStr(ratio_text, " ")
        If (space_pos > 0) Then
            ratio_text = Left(ratio_text, space_pos - 1)
        End If

        ' Val stops at the first character that is no number, so "96(1/8" still gives 96.
        Return Val(ratio_text)
    End Function

    ''' <summary>
    ''' Selects the entry of the scale ratio, GLB_ScaleRatioRight (from_globals) or the value in
    ''' TextEditScaleRatioRight. A ratio no entry has selects the custom entry, and 0 selects
    ''' nothing. Tag = 1 keeps SelectedIndexChanged from running while it changes.
    ''' </summary>
    Public Sub SetScaleRatioComboBoxSelection(ByVal from_globals As Boolean)
        Dim ratio_right As Double
        Dim new_index As Integer = -1
        Dim custom_index As Integer = -1
        Dim old_tag As Object

        With FrmMain
            If (from_globals = True) Then
                ratio_right = GLB_ScaleRatioRight
            Else
                ratio_right = Val(.TextEditScaleRatioRight.Text.Trim)
            End If

            With .ComboBoxScaleRatio
                For i As Integer = 0 To .Items.Count - 1
                    Dim item_ratio As Double = GetScaleRatioRightValueFromText(.Items(i).ToString)
                    If (item_ratio = 0) Then
                        If (custom_index < 0) Then custom_index = i
                    ElseIf (item_ratio = ratio_right) Then
                        new_index = i
                        Exit For
                    End If
                Next i

                If (new_index < 0) And (ratio_right > 0) Then
                    new_index = custom_index
                End If

                old_tag = .Tag
                .Tag = 1
                .SelectedIndex = new_index
                .Tag = old_tag
            End With
        End With
    End Sub

    ''' <summary>
    ''' Shows the scale ratio in TextEditScaleRatioRight: GLB_ScaleRatioRight (from_globals) or the
    ''' selected entry's ratio, which leaves the text as it is for the custom entry. 0 shows an
    ''' empty box. Tag = 1 keeps LostFocus from storing the value while it changes.
    ''' </summary>
    Public Sub SetScaleRatioRightTextEditText(ByVal from_globals As Boolean)
        Dim ratio_right As Double
        Dim old_tag As Object

        With FrmMain
            If (from_globals = True) Then
                ratio_right = GLB_ScaleRatioRight
            Else
                If (IsCustomScaleRatioSelected() = True) Then
                    Exit Sub
                End If
                ratio_right = GetScaleRatioRightValueFromText(.ComboBoxScaleRatio.Text)
            End If

            With .TextEditScaleRatioRight
                old_tag = .Tag
                .Tag = 1
                If (ratio_right > 0) Then
                    ' Val reads the text back, so the number is written in the invariant culture.
                    .Text = ratio_right.ToString(Globalization.CultureInfo.InvariantCulture)
                Else
                    .Text = ""
                End If
                .Tag = old_tag
            End With
        End With
    End Sub

    ''' <summary>
    ''' Writes what the parent program needs to make the new page, one Key:Value a line: the page
    ''' id and name, the paper (inches, upright, with its orientation 0 portrait or 1 landscape) and
    ''' its margins (inches), the right side of the scale ratio (96 for 1:96) and the GUID of the
    ''' tiles data file. Numbers use the invariant culture. Returns "" or the error text.
    ''' </summary>
    Public Function CreateNewProjectDataFile(ByVal file_path As String) As String
        Try
            If (System.IO.File.Exists(file_path)) Then
                If (DeleteFile(file_path) > "") Then
                    Return "Unable to delete existing data file."
                End If
            End If

            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

            Using sw = New StreamWriter(file_path)
                Dim temp_str As String = ""

                temp_str = "PageId:" & GLB_PageId & vbCrLf
                temp_str = temp_str & "PageName:" & GLB_PageName & vbCrLf

                'Write paper.
                temp_str = temp_str & "PaperWidth:" & GLB_PaperWidth.ToString(inv) & vbCrLf
                temp_str = temp_str & "PaperHeight:" & GLB_PaperHeight.ToString(inv) & vbCrLf
                temp_str = temp_str & "PaperOrientation:" & CInt(GLB_PaperOrientation) & vbCrLf
                temp_str = temp_str & "PaperMarginLeft:" & GLB_PaperMarginLeft.ToString(inv) & vbCrLf
                temp_str = temp_str & "PaperMarginRight:" & GLB_PaperMarginRight.ToString(inv) & vbCrLf
                temp_str = temp_str & "PaperMarginTop:" & GLB_PaperMarginTop.ToString(inv) & vbCrLf
                temp_str = temp_str & "PaperMarginBottom:" & GLB_PaperMarginBottom.ToString(inv) & vbCrLf

                ' The ratio written is the one ButtonOk_Click checked, read from the controls.
                temp_str = temp_str & "ScaleRatioRight:" & GetSelectedScaleRatio().ToString(inv) & vbCrLf

                ' The GUID that BuildAll wrote into the tiles data file.
                temp_str = temp_str & "DataGUID:" & GLB_DataGUID & vbCrLf

                sw.Write(temp_str)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try

        Return ""
    End Function

End Module
