' Hosts a VectorDraw drawing control for placing a background image, taken from one PDF page, onto
' a paper outline and adjusting it there. Arrow keys and left-button mouse gestures move, resize
' or rotate the shared outline rectangle GLB_OutlineRect, and the resulting position is carried
' back to the background image insert before SetSourceImageVariables refreshes the stored image
' values. The browse handler extracts the chosen page to a temporary file, builds tiles from it,
' loads them into the drawing and sizes the image to the paper. Two private busy flags stop the
' key and mouse handlers from re-entering while their loops pump messages with
' Application.DoEvents, and lifecycle events write progress flags into an INI results file.
Imports System.IO
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

Partial Public Class FrmMain
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Assigned from VDMain's base control in Load, so the vdKeyDown and vdMouseDown handlers below
   ''' only receive events once that assignment has run.
   ''' </summary>
   Public WithEvents VDBaseControl As VectorDraw.Professional.Control.VectorDrawBaseControl

   ''' <summary>
   ''' Set for the whole arrow-key move; key events raised while its DoEvents loop pumps messages
   ''' are cancelled instead of starting a nested move.
   ''' </summary>
   Private PRIV_Busy As Boolean
   ''' <summary>
   ''' Re-entry guard for mouse-down, kept apart from PRIV_Busy, so it does not block or get blocked
   ''' by a key move.
   ''' </summary>
   Private PRIV_Busy_Down As Boolean
   ''' <summary>
   ''' Makes the Activated entry in the results file get written on the first activation only.
   ''' </summary>
   Private PRIV_Activated As Boolean

   ''' <summary>
   ''' Read on every call rather than cached, so it returns whichever document is active in the
   ''' control at that moment.
   ''' </summary>
   Public ReadOnly Property GetDoc() As vdDocument
       Get
           Return VDMain.BaseControl.ActiveDocument
       End Get
   End Property

   ''' <summary>
   ''' The form stays hidden while Main runs, and the startup timer is enabled only after Main
   ''' returns.
   ''' </summary>
   Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
       Visible = False
       ' Done before Main so the WithEvents handlers are attached to the control Main works with.
       VDBaseControl = VDMain.BaseControl
       Main()
       '
       TimerStartUp.Enabled = True
       '
       Dim IniF As IniFile = New IniFile(GLB_AppResultsFilePath)
       ' Written last, so the flag appears only if Main and the timer start returned without an
       ' exception.
       IniF.WriteString("Form Events", "Load Completed", "1", "")
   End Sub

   ''' <summary>
   ''' ESC only raises the global flag. Each arrow key nudges the outline by one screen pixel per
   ''' step while the key is held. The first step waits up to 350 ms, then steps repeat every 10 ms,
   ''' much like keyboard auto-repeat. The blue clone marks the starting position during the move,
   ''' and the insert takes the final position once the key is released.
   ''' </summary>
   Private Sub VDBaseControl_vdKeyDown(ByVal e As KeyEventArgs, ByRef cancel As Boolean) Handles VDBaseControl.vdKeyDown
       If PRIV_Busy Then
           ' Setting cancel makes the control skip its own handling of keys that arrive during a
           ' move.
           cancel = True
       Else
           PRIV_Busy = True
           If e.KeyCode = Keys.Escape Then
               'user pressed ESC
               GLB_EscPressed = True
           ElseIf e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
               GLB_Modified = True
               '
               Dim MoveX As Double = 0.0
               Dim MoveY As Double = 0.0
               ' PixelSize is one screen pixel in drawing units, so the nudge looks the same at
               ' any zoom; at PixelSize 0.25, holding Right adds 0.25 to X per step.
               Dim PixelSize As Double = VDMain.BaseControl.ActiveDocument.ActiveLayOut.PixelSize
               If e.KeyCode = Keys.Left Then
                   MoveX = -PixelSize
               ElseIf e.KeyCode = Keys.Right Then
                   MoveX = PixelSize
               ElseIf e.KeyCode = Keys.Up Then
                   ' Up adds to Y and Down subtracts, matching the drawing's upward Y axis.
                   MoveY = PixelSize
               Else
                   MoveY = -PixelSize
               End If
               '
               Dim OldLayerLock As Boolean
               Dim Stpw As Stopwatch = New Stopwatch
               ' Initial delay before repeating; it is lowered to 10 after the first step.
               Dim KeyTimeout As Integer = 350
               Using DestInsert As vdInsert = GetBackgroundImageInsert(VDMain.BaseControl, GLB_PageId)
                   If DestInsert Is Nothing Then
                       ' The flag must be cleared on this early exit too, or every later key press
                       ' would be cancelled.
                       PRIV_Busy = False
                       Exit Sub
                   End If
                   '
                   Dim OldMousePointer As Cursor
                   ' The current pointer is saved so it can be restored after the move; the empty
                   ' cursor hides it while the outline travels.
                   OldMousePointer = VDMain.BaseControl.GetCustomMousePointer
                   VDMain.BaseControl.SetCustomMousePointer(GLB_EmptyCursor)
                   '
                   GLB_OutlineRect.ShowGrips = False
                   ' The real outline is hidden with its grips and drawn only temporarily at each
                   ' new position, while the visible clone added below stays where the move began.
                   GLB_OutlineRect.visibility = vdFigure.VisibilityEnum.Invisible
                   GLB_OutlineRect.Update()
                   '
                   Using Rect1 As vdRect = GLB_OutlineRect.Clone(Nothing)
                       '
                       Rect1.visibility = vdFigure.VisibilityEnum.Visible
                       ' Blue sets the reference copy apart from the moving outline.
                       Rect1.PenColor.FromRGB(0, 0, 255)
                       Rect1.Update()
                       '
                       VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.AddItem(Rect1)
                       Rect1.Invalidate()
                       '
                       Using DrawSel As vdSelection = New vdSelection("0")
                           ' The selection is not registered with the document; it only carries
                           ' the outline to DrawScreenTemporary.
                           DrawSel.SetUnRegisterDocument(VDMain.BaseControl.ActiveDocument)
                           DrawSel.Add(GLB_OutlineRect)
                           '
                           Do
                               ' Restarted each step so the wait below is measured from the latest
                               ' nudge.
                               Stpw.Restart()
                               '
                               Using MyMatrix As VectorDraw.Geometry.Matrix = New VectorDraw.Geometry.Matrix
                                   'MOVE OBJECT TO NEW POSITION
                                   MyMatrix.TranslateMatrix(MoveX, MoveY, 0.0)
                                   '
                                   GLB_OutlineRect.Transformby(MyMatrix)
                               End Using
                               '
                               DrawSel.Document.DrawScreenTemporary(DrawSel)
                               ' Keeps the position label in step with every nudge.
                               SetPositionLabel(GLB_OutlineRect, 0)
                               '
                               Do
                                   ' Waits while the key is still down and the timeout has not
                                   ' passed. A tap released within 350 ms ends both loops after a
                                   ' single step. A held key falls through after the timeout, and
                                   ' the outer loop repeats while it stays down.
                                   Application.DoEvents()
                               Loop While GetAsyncKeyState(e.KeyCode) And Stpw.ElapsedMilliseconds < KeyTimeout
                               '
                               KeyTimeout = 10
                           Loop While GetAsyncKeyState(e.KeyCode)
                           '
                       End Using
                       ' The layer's lock is lifted only for this update and then set back to its
                       ' earlier value, so the new position can be applied even on a locked layer.
                       OldLayerLock = DestInsert.Layer.Lock
                       DestInsert.Layer.Lock = False
                       ' A move is a pure translation, so the insertion point is the only value
                       ' the insert needs.
                       DestInsert.InsertionPoint = GLB_OutlineRect.InsertionPoint
                       DestInsert.Update()
                       DestInsert.Layer.Lock = OldLayerLock
                       '
                       VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities.RemoveItem(Rect1)
                   End Using
                   '
                   VDMain.BaseControl.ActiveDocument.Redraw(True)
                   '
                   VDMain.BaseControl.SetCustomMousePointer(OldMousePointer)
               End Using
               '
               SetSourceImageVariables()
               '
               GLB_OutlineRect.ShowGrips = True
               ' Grips and visibility come back only after the clone is removed and the drawing is
               ' redrawn.
               GLB_OutlineRect.visibility = vdFigure.VisibilityEnum.Visible
               GLB_OutlineRect.Update()
           End If
           '
           PRIV_Busy = False
       End If
   End Sub

   ''' <summary>
   ''' Left button only. A grip hit without R held starts a resize. Otherwise a click on the
   ''' background insert or on the outline starts a rotate when R is held, or a move when it is not.
   ''' Every gesture that runs ends by clearing the outline's hatch and refreshing the source image
   ''' values.
   ''' </summary>
   Private Sub VDBaseControl_vdMouseDown(ByVal e As MouseEventArgs, ByRef cancel As Boolean) Handles VDBaseControl.vdMouseDown
       If Not PRIV_Busy_Down Then
           If e.Button = MouseButtons.Left Then
               PRIV_Busy_Down = True
               '
               Dim ScreenPoint As VectorDraw.Geometry.gPoint = VDMain.BaseControl.ActiveDocument.ActiveLayOut.ActiveActionRender.World2Pixelmatrix.Transform(VDMain.BaseControl.ActiveDocument.ActiveLayOut.OverAllActiveAction.MouseLocation)
               Dim WP As VectorDraw.Geometry.gPoint = VDMain.BaseControl.ActiveDocument.CCS_CursorPos
               Dim Pick As New VectorDraw.Geometry.POINT(ScreenPoint.x, ScreenPoint.y)
               ' Returns -1 when no grip of the outline is under the cursor.
               Dim GripIndex As Integer = GetVDObjectGripIndex(VDMain.BaseControl, GLB_OutlineRect, WP.x, WP.y)

               ' Holding R bypasses grip resizing, so a rotate can begin even on a grip.
               If GripIndex > -1 And GetAsyncKeyState(Keys.R) = 0 Then 'Grip hit
                   Dim GripSnapDist As Integer = 480
                   ResizeOutlineRectWithMouseProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, GripIndex, True, 1, GripSnapDist)
               Else
                   Using DestEntity As vdFigure = VDMain.BaseControl.ActiveDocument.ActiveLayOut.GetEntityFromPoint(Pick, VDMain.BaseControl.ActiveDocument.ActiveLayOut.ActiveActionRender.GlobalProperties.PickSize, False)
                       '
                       If DestEntity Is Nothing OrElse (DestEntity IsNot GLB_BackgroundImageInsert And DestEntity IsNot GLB_OutlineRect) Then
                           PRIV_Busy_Down = False
                           Exit Sub
                       End If
                       '
                       If GetAsyncKeyState(Keys.R) Then
                           RotateOutlineRectMouseProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert)
                       Else
                           'Move outline rect
                           MoveOutlineRectWithMouseProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, VDMain.BaseControl.ActiveDocument.CCS_CursorPos())
                       End If
                   End Using
               End If
               '
               GLB_OutlineRect.HatchProperties = Nothing
               GLB_OutlineRect.Update()
               '
               SetSourceImageVariables()
               '
               PRIV_Busy_Down = False
           End If
       End If
   End Sub

   ''' <summary>
   ''' Centres the zoom container horizontally; with a 500-wide bar and a 200-wide container it sits
   ''' at X 150.
   ''' </summary>
   Private Sub PanelZoomBar_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelZoomBar.Resize
       PanelZoomContainer.Location = New Point((PanelZoomBar.Width - PanelZoomContainer.Width) \ 2, 0)
   End Sub

   Sub FrmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
       FormResize()
   End Sub

   ''' <summary>
   ''' In process type 1, an existing paper is first confirmed and fully reset, or the handler stops
   ''' if the user declines. The chosen PDF page is picked in FrmPDFPageSelect, extracted to a
   ''' temporary file, tiled, loaded and sized to the paper. The tail after the Try refreshes labels
   ''' and controls and shows any error gathered on the way.
   ''' </summary>
   Private Sub ButtonImageBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImageBrowse.Click
       Dim ErrorMessage As String = ""
       '
       If GLB_ProcessType = 1 Then
           ' Declining leaves the current project untouched and skips the dialog entirely.
           If GLB_PaperObject IsNot Nothing Then
               If MsgBox("Do you wish to select a different PDF document to use for the new project?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Select PDF Document") = MsgBoxResult.Yes Then
                   RemoveBackgroundImage()
                   ClearDataFilesInFolder(GLB_TilesPagePath, "")
                   '
                   ClearTileFolder(GLB_TilesPath(0), False)
                   ClearTileFolder(GLB_TilesPath(1), False)
                   ClearTileFolder(GLB_TilesTempPath, False)
                   '
                   txtMarginHorizontal.Text = ""
                   txtMarginVertical.Text = ""
                   SetEditingDPILabel()
                   SetSizeLabel(Nothing)
                   SetPositionLabel(Nothing, 0)
                   SetAngleLabel(Nothing)
                   SetFilePathLabel()
                   RemovePaperObjects()
                   '
                   EraseGlobalVariables(True, True)
                   SetSourceImageVariables()
                   SetControlsEnabled(-1)
                   '
                   VDMain.BaseControl.Redraw()
               Else
                   Exit Sub
               End If
           End If
       End If
       '
       Try
           With OpenFileDialog1
               .FileName = ""
               ' Opens in the folder of the previously used image.
               .InitialDirectory = GetDirectoryName(GLB_SourceImagePath)
               .ShowDialog()
               '
               If .FileName.Trim = "" Then
                   Exit Sub
               Else
                   PanelProperties1.Enabled = False
                   '
                   SetControlsEnabled(0)
                   '
                   If Path.GetExtension(.FileName).ToUpper = ".PDF" Then
                       '
                       Dim ActualAvailableHorizontalPixels As Integer = 0
                       Dim ActualAvailableVerticalPixels As Integer = 0
                       '
                       Application.DoEvents()
                       '
                       Dim DrawBackgroundImage As Boolean = False
                       Dim SetupError As String = ""
                       '
                       Using FrmPDFSelect1 As FrmPDFPageSelect = FrmPDFPageSelect
                           With FrmPDFPageSelect
                               SetupError = .Setup(OpenFileDialog1.FileName, "", GLB_TilesDPI(0), False)
                               '
                               If SetupError = "Incorrect Password" Then
                                   MsgBox("The PDF file you selected is password protected and cannot be used as a source for a background image." & vbNewLine & vbNewLine & _
                                          "Please select a PDF file that is not password protected.", _
                                          MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Password Protected")
                               ElseIf SetupError <= "" Then
                                   DrawBackgroundImage = True
                               Else
                                   ' Shown with the other load errors once the controls are back.
                                   ErrorMessage = SetupError
                               End If
                               '
                               ShowPanelStatus(False, "", 0, 0, 0)
                               '
                               If DrawBackgroundImage Then
                                   ' Only a return button value of 1 replaces the image; any other
                                   ' value leaves the current image in place.
                                   .ShowDialog()
                                   If .PRV_RetButton = 1 Then
                                       Application.DoEvents()
                                       '
                                       RemoveBackgroundImage()
                                       GLB_Modified = True
                                       ' Row and column counts start at zero and are filled once
                                       ' tiles are created and loaded.
                                       GLB_TilesRowCount(0) = 0
                                       GLB_TilesColCount(0) = 0
                                       GLB_TilesDPI(0) = .PRV_RetEditingDPI
                                       GLB_SourceImagePath = OpenFileDialog1.FileName
                                       GLB_SourceImagePassword = ""
                                       GLB_SourceImagePageNumber = .PRV_RetPageNumber
                                       GLB_SourceImageWidth = .PRV_RetWidth
                                       GLB_SourceImageHeight = .PRV_RetHeight
                                       GLB_SourceImageScale = 0
                                       GLB_SourceImageRotation = 0
                                       ' A new image starts with no scale or rotation, at the
                                       ' paper's left and bottom margins.
                                       GLB_SourceImageX = GLB_PaperMarginLeft
                                       GLB_SourceImageY = GLB_PaperMarginBottom
                                       '
                                       Dim ExtractedPageWidth As Integer = 0
                                       Dim ExtractedPageHeight As Integer = 0
                                       Dim ExtractedPageRotation As Integer = 0
                                       ' Holds only the chosen page; it is deleted below whether
                                       ' or not the extraction and load succeed.
                                       Dim ExtractedPDFPath As String = Path.GetTempFileName

                                       ErrorMessage = ExtractPDFPageFromFile(GLB_SourceImagePath, "", GLB_SourceImagePageNumber, ExtractedPDFPath, ExtractedPageWidth, ExtractedPageHeight, ExtractedPageRotation)
                                       '
                                       If ErrorMessage > "" Then
                                           MsgBox("Error extracting the PDF page.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Background Image Error")
                                       Else
                                           GLB_PDFRotateValue = ExtractedPageRotation
                                           'create paper outline
                                           If GLB_PaperObject Is Nothing OrElse GLB_PaperObject.Width = 0 Then
                                               ' PDF sizes are in points, 72 to the inch. A 612 by
                                               ' 792 page gives 8.5 by 11, and at a rotation of 90
                                               ' or 270 the two are swapped to 11 by 8.5 so the
                                               ' paper matches the shown orientation.
                                               If ExtractedPageRotation = 90 Or ExtractedPageRotation = 270 Then
                                                   CreatePaperObjects(ExtractedPageHeight / 72, ExtractedPageWidth / 72, 0, 0)
                                               Else
                                                   CreatePaperObjects(ExtractedPageWidth / 72, ExtractedPageHeight / 72, 0, 0)
                                               End If
                                           End If
                                           '
                                           SetFilePathLabel()
                                           '
                                           GLB_SourceImageCropBox = New Rectangle(0, 0, ExtractedPageWidth, ExtractedPageHeight)
                                           ' Fills the two available-pixel outputs, which size the
                                           ' progress bar below.
                                           CalcTilesRowColCount(GLB_TilesDPI(0), GLB_SourceImageCropBox, GLB_TileSize, ActualAvailableHorizontalPixels, ActualAvailableVerticalPixels)
                                           '
                                           'PanelProgressBar
                                           SetPanelProgressbar(ActualAvailableHorizontalPixels * ActualAvailableVerticalPixels * 2 + 5, 500, 74, SystemColors.Control, SystemColors.ControlText, New Font("Microsoft Sans Serif", 11))
                                           ShowPanelProgressbar(True, "Importing the PDF page into the editor ...", 1, 0, -100)
                                           Wait(300)
                                           'PanelProgressBar

                                           Dim TilesInfo As BackgroundImageTilesInfoType = New BackgroundImageTilesInfoType(True)
                                           ' A one-element array handed to the tile creator, whose
                                           ' result then feeds FillTilesInfoWithCurrentValues.
                                           Dim AlignedTilesInfo As TileInfoType() = New TileInfoType(0) {}
                                           ErrorMessage = ClearTileFolder(GLB_TilesTempPath, False)
                                           ErrorMessage = CreateTilesFromPDFPage(ExtractedPDFPath, GLB_SourceImagePassword, 1, GLB_TilesDPI(0), GLB_TilesTempPath, GLB_PageId, GLB_SourceImageCropBox, ExtractedPageRotation, GLB_TileSize, True, GLB_TilesRowCount(0), GLB_TilesColCount(0), AlignedTilesInfo, False)
                                           '
                                           If ErrorMessage = "" Then
                                               FillTilesInfoWithCurrentValues(TilesInfo, AlignedTilesInfo)
                                               ErrorMessage = LoadBackgroundImage(VDMain.BaseControl, True, TilesInfo, False)
                                               If ErrorMessage = "" Then
                                                   GLB_TilesRowCount(0) = TilesInfo.EditingRowCount
                                                   GLB_TilesColCount(0) = TilesInfo.EditingColCount
                                               End If
                                           Else
                                               MsgBox("Error loading the background image: " & ErrorMessage, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Background Image Error")
                                           End If
                                       End If
                                       '
                                       DeleteFile(ExtractedPDFPath)
                                       '
                                       ZeroAlignProjectObjects()
                                       '
                                       If GLB_PDFRotateValue <> 0 Then
                                           ' Counter-rotates by the page's rotation; a page
                                           ' rotated 90 turns the outline by 270.
                                           RotateOutlineRectProcedure(GLB_OutlineRect, GLB_BackgroundImageInsert, 360 - GLB_PDFRotateValue, False, 0, 500, 100)
                                       End If
                                       '
                                       Dim WidthFitScale As Double = GetBackgroundInsertScaleForPageDimension(0)   'Width
                                       Dim HeightFitScale As Double = GetBackgroundInsertScaleForPageDimension(1)   'Height
                                       '
                                       If HeightFitScale < WidthFitScale Then
                                           ToolStripSizeToHeight_Click(Nothing, Nothing)
                                       Else
                                           ToolStripSizeToWidth_Click(Nothing, Nothing)
                                       End If
                                       '
                                       VDMain.BaseControl.ActiveDocument.ZoomExtents()
                                       VDMain.BaseControl.ActiveDocument.Redraw(True)
                                   End If
                               End If
                           End With
                       End Using
                   Else
                       MsgBox("The file format must be a PDF file.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Image Format Error")
                   End If
               End If
           End With
       Catch ex As Exception
           ' A caught exception becomes the error message, so the tail below still re-enables
           ' controls and reports it.
           ErrorMessage = ex.Message
       End Try
       '
       SetEditingDPILabel()
       SetPositionLabel(GLB_OutlineRect, 0)
       SetSizeLabel(GLB_OutlineRect)
       '
       If GLB_ProcessType = 1 Then
           ' Margin and scale-ratio controls are refreshed only in process type 1, the only type
           ' that builds paper here.
           ValidatePaperMargins()
           SetMarginLabels()
           '
           SetScaleRatioComboBoxSelection(True)
           SetScaleRatioRightTextEditText(True)
           SetScaleRatioControlsEnabled()
       End If
       ShowPanelProgressbar(False, "", 0, 0, 0)
       ShowPanelStatus(False, "", 0, 0, 0)
       Application.DoEvents()
       SetControlsEnabled(-1)

       PanelProperties1.Enabled = True
       ' One message covers setup, extraction, loading and exception errors that reached
       ' ErrorMessage.
       If ErrorMessage > "" Then
           MsgBox(ErrorMessage, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Load Image Error")
       End If
   End Sub

   ''' <summary>
   ''' One handler serves all six area checkboxes. The Tag holds the area index, and a non-numeric
   ''' Tag gives 0 through Val. Unchecking freezes that area's layer on the current page, and a
   ''' missing layer is ignored.
   ''' </summary>
   Sub CheckBoxArea_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxAreaStructured.CheckedChanged, CheckBoxAreaPower.CheckedChanged, CheckBoxAreaPlumbing.CheckedChanged, CheckBoxAreaAppliances.CheckedChanged, CheckBoxAreaWalls.CheckedChanged, CheckBoxAreaDrawing.CheckedChanged
       Dim ch As CheckBox = CType(sender, CheckBox)
       Dim AreaIndex As Integer = CInt(Val(ch.Tag))
       Dim LayerName As String = GetLayerNameForCategoryType(1, AreaIndex, GLB_PageId)
       Dim pLayer As vdLayer = VDMain.BaseControl.ActiveDocument.Layers.FindName(LayerName)
       If pLayer IsNot Nothing Then
           pLayer.Frozen = Not ch.Checked
           ' The redraw depends on a global flag, so many boxes can change at once with a single
           ' redraw afterwards.
           If GLB_CheckboxChangedEventRedrawEnabled Then VDMain.BaseControl.ActiveDocument.Redraw(True)
       End If
   End Sub

   Private Sub FrmMain_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
       If Not PRIV_Activated Then
           PRIV_Activated = True
           Dim IniF As IniFile = New IniFile(GLB_AppResultsFilePath)
           IniF.WriteString("Form Events", "Activated", "1", "")
       End If
   End Sub

   ''' <summary>
   ''' Writes a start flag, and in process type 1 asks for confirmation unless the close type is 1.
   ''' Declining cancels the close, so no completed flag is written. Position and settings are saved
   ''' unless the process type is 3, then the image and temporary tiles are removed and the window
   ''' owner is set back to GLB_AppProcessHandle.
   ''' </summary>
   Private Sub FrmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
       Dim IniF As IniFile = New IniFile(GLB_AppResultsFilePath)
       IniF.WriteString("Form Events", "Closing Start", "1", "")
       '
       If GLB_AppCloseType <> 1 AndAlso GLB_ProcessType = 1 Then
           If GLB_ProcessType = 1 AndAlso _
              MsgBox("Do you wish to cancel the new page?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Cancel New Page") <> MsgBoxResult.Yes Then
               e.Cancel = True
               Exit Sub
           End If
       End If
       ' Set only once closing is sure to go ahead.
       GLB_AppClosing = True
       '
       If GLB_ProcessType <> 3 Then
           SaveINIFormPosition("Background Image Editor Form", Me)
           SaveINIInfo()
       End If
       '
       RemoveBackgroundImage()
       ClearTileFolder(GLB_TilesTempPath, False)
       '
       SetWindowLongPtr(Me.Handle, WindowLongFlags.GWLP_HWNDPARENT, GLB_AppProcessHandle)
       IniF.WriteString("Form Events", "Closing Completed", "1", "")
       '
   End Sub

   ''' <summary>
   ''' After confirming, clears the image, the page data files and all three tile folders, then
   ''' refreshes values, controls and the display.
   ''' </summary>
   Private Sub ButtonImageRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImageRemove.Click
       If MsgBox("Do you wish to remove the background image?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Remove Background Image") = MsgBoxResult.Yes Then
           RemoveBackgroundImage()
           ClearDataFilesInFolder(GLB_TilesPagePath, "")
           '
           ClearTileFolder(GLB_TilesPath(0), False)
           ClearTileFolder(GLB_TilesPath(1), False)
           ClearTileFolder(GLB_TilesTempPath, False)
           '
           SetSourceImageVariables()
           SetControlsEnabled(-1)
           VDMain.BaseControl.Redraw()
       End If
   End Sub

   ''' <summary>
   ''' Centres the OK and Cancel pair with a 20-pixel gap. With a 400-wide bar and 80-wide buttons
   ''' the total is 180, so OK sits at X 110 and Cancel at X 210.
   ''' </summary>
   Private Sub PanelBottomBar_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelBottomBar.Resize
       Dim ButtonGap As Integer = 20
       '
       Dim TotalButtonWidth As Integer = ButtonOk.Width + ButtonGap + ButtonCancel.Width
       ButtonOk.Location = New Point((PanelBottomBar.Width - TotalButtonWidth) / 2, 10)
       '
       ButtonCancel.Location = New Point(ButtonOk.Left + ButtonOk.Width + ButtonGap, ButtonOk.Top)
   End Sub

End Class
