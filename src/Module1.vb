Imports System.IO
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.ActionUtilities
Imports VectorDraw.Professional.Utilities
Imports VectorDraw.Actions
Imports VectorDraw.Privitives3D
Imports VectorDraw.Serialize
Imports VectorDraw.Professional.Control
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports RWP564.RWPDLL

Partial Module Module1


    Public Sub Main()

        Try

            Dim ErrorMsg As String = ""

            ' Keeps the form's resize handler from running while the controls below are still
            ' being set up. It is set back to False only after the whole setup succeeds.
            GLB_CancelMainFormResizeEvent = True

            'Initialize the pdf module variable.
            GLB_PDF = New DebenuPDFLibrary64AX1811.PDFLibrary

            ' UnlockKey returns 0 on failure. This check runs before SetGlobalVariables, so the
            ' results file path and the ShowErrors flag are not known yet. The message is
            ' therefore always shown, and nothing is written to the results file.
            If GLB_PDF.UnlockKey("YOUR-PDF-LIBRARY-LICENSE-KEY") = 0 Then
                MsgBox("Unable to unlock the pdf module.", vbInformation, "PDF Error")
                FrmMain.Close()
                'Global files can not be read so do not clear them.
                Exit Sub
            End If

            'Initialize the page description list.
            RWP564.RWPDLL.InitializePageDescriptions()

            'Prevent errors.
            ReDim GLB_ConvertPageIds(0)
            ReDim GLB_ConvertFoldersCreated(0)
            ReDim GLB_ConvertFilesCreated(0)
            ' Tile arrays hold two entries: index 0 for the editing tiles and index 1 for the
            ' final export tiles.
            ReDim GLB_TilesPath(1)
            ReDim GLB_TilesDPI(1)
            ReDim GLB_TilesRowCount(1)
            ReDim GLB_TilesColCount(1)

            'Initialize the DPI type list. Setting the first one will also set the value for the other controls.
            GLB_DPI.AddItem(96, "Low")
            ' Keep these in ascending DPI order. The export DPI clamp below treats the first item
            ' as the minimum and the last item as the maximum.
            GLB_DPI.AddItem(200, "Medium")
            GLB_DPI.AddItem(300, "High")
            GLB_DPI.AddItem(350, "Extra High")

            LoadPDFSecurityInfoResults()

            'Setup dpi combobox.
            FillDPICombobox(FrmMain.ComboBoxExportDPI)

            'Check if globals will come from cmd parameters or INI file.
            If Environment.GetCommandLineArgs.Length > 1 Then
                'Parameters found. Use parameter values for globals
                SetGlobalVariables(Environment.GetCommandLineArgs)
            Else
                'Cancel app.
                End
            End If

            ' Removes any earlier results file so the parent program only reads keys written by
            ' this run.
            If File.Exists(GLB_AppResultsFilePath) Then
                DeleteFile(GLB_AppResultsFilePath)
            End If

            'Setup results class and variable.
            Dim ResultsClass As New IniFile(GLB_AppResultsFilePath)
            ' Start is written here and Completed only at the end of Main. A file holding Start
            ' without Completed means startup stopped early, either through one of the Close/Exit
            ' paths or the error handler.
            ResultsClass.WriteString("Sub Main", "Start", "1")

            ' Process type 3 (converting an older project) keeps the form where it is. Types 0 to
            ' 2 restore or center it.
            If GLB_ProcessType = 3 Then
                'Do not adjust anything.
            Else

                'Center the launch size on the primary screen working area.
                Dim ScreenX As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.X
                Dim ScreenY As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Y
                Dim ScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
                Dim ScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                ' For example, a 1920x1040 working area at 0,0 gives a 1440x780 form positioned at
                ' 240,130.
                Dim LaunchSize As New Size(CInt(ScreenWidth * 0.75), CInt(ScreenHeight * 0.75))
                Dim LaunchPosition As New Point(ScreenX + (ScreenWidth - LaunchSize.Width) \ 2, ScreenY + (ScreenHeight - LaunchSize.Height) \ 2)

                'Set the base form position.
                GetINIFormScreenPosition("Background Image Editor Form", LaunchPosition, LaunchSize, New Size(450, 350), 250, My.Forms.FrmMain)

            End If

            With FrmMain

                'Cover the vdraw object before it initializes.
                .PanelMainCover.BackColor = .BackColor
                ' The cover panel hides the drawing control while it initializes and refreshes.
                .PanelMainCover.Visible = True

                'Activate the vdraw object.
                .VDMain.BaseControl.ActiveDocument.FreezeActions = True
                .VDMain.Visible = False
                .VDMain.BaseControl.ActiveDocument.ShowUCSAxis = False
                .VDMain.SetShowLayoutTab(False)
                .VDMain.BaseControl.EnableAutoGripOn = False
                .VDMain.BaseControl.ActiveDocument.GlobalRenderProperties.ShowCursor = True
                SetVDrawColorPalette(.VDMain.BaseControl)

                'Restart the vdraw object.
                .VDMain.Refresh()
                ' Lets the refresh and the pending paint messages run before the remaining
                ' controls are configured.
                Application.DoEvents()

                'Setup display checkboxes.
                GLB_DisplayCheckBoxes(0) = .CheckBoxAreaDrawing
                GLB_DisplayCheckBoxes(1) = .CheckBoxAreaWalls
                GLB_DisplayCheckBoxes(2) = .CheckBoxAreaAppliances
                GLB_DisplayCheckBoxes(3) = .CheckBoxAreaPlumbing
                GLB_DisplayCheckBoxes(4) = .CheckBoxAreaPower
                GLB_DisplayCheckBoxes(5) = .CheckBoxAreaStructured

                'Reset the progress bar.
                SetProgressbarValue(0)

                'Enable or disable controls based on usage.
                SetFormControlsForUsage(GLB_ProcessType)

                ' Process types: 0 edits a background image, 1 makes a new page from PDF, 2 makes
                ' a new project from PDF, 3 converts an older project. Any other value leaves the
                ' caption unchanged.
                If GLB_ProcessType = 0 Then
                    GLB_AppCaption = "Background Image Editor"
                ElseIf GLB_ProcessType = 1 Then
                    GLB_AppCaption = "New Page From PDF"
                ElseIf GLB_ProcessType = 2 Then
                    GLB_AppCaption = "New Project From PDF"
                ElseIf GLB_ProcessType = 3 Then
                    GLB_AppCaption = "Converting Older Project File"
                End If
                .Text = GLB_AppCaption

                'Position the controls.
                .PanelProperties7.Location = .PanelProperties6.Location

                'Display wither the normal group or the scanning group.
                .PanelProperties6.Visible = (GLB_ProcessType = 0)
                ' Panel 7 sits at panel 6's location, so at most one of them is visible. Types 2
                ' and 3 show neither.
                .PanelProperties7.Visible = (GLB_ProcessType = 1)

                'Display the image remove button when editing a background image.
                .ButtonImageRemove.Visible = (GLB_ProcessType = 0)

                'Clear the image file and paper size labels.
                .LabelImageFileName.Text = ""
                .LabelImagePaper.Text = ""

                'Set the pannels heights.
                .FormResize()

            End With

            'Parent the form to this hidden main form for alt-tab handling.
            SetWindowLongPtr(FrmMain.Handle, WindowLongFlags.GWLP_HWNDPARENT, GLB_AppProcessHandle)

            'Display params.
            If GLB_ShowParams = True Then
                ' These values are listed before the export DPI is clamped and before the JPG
                ' quality is defaulted, so they show the values as received.
                MsgBox("AppStartPath: " & Application.StartupPath _
                    & vbCrLf & "ExecutabletPath: " & Application.ExecutablePath _
                    & vbCrLf & "AppProcessName: " & GLB_AppProcessName _
                    & vbCrLf & "AppProcessHandle: " & GLB_AppProcessHandle _
                    & vbCrLf & "AppResultsFilePath: " & GLB_AppResultsFilePath _
                    & vbCrLf & "ProjectPath: " & GLB_ProjectPath _
                    & vbCrLf & "PageId: " & GLB_PageId _
                    & vbCrLf & "ShowErrors: " & GLB_ShowErrorMsg _
                    & vbCrLf & "ProcessType: " & GLB_ProcessType _
                    & vbCrLf & "MouseWheelDirection: " & GLB_MouseWheelDirection _
                    & vbCrLf & "ReturnConvertedFilePath: " & GLB_ReturnConvertedFilePath _
                    & vbCrLf & "ReturnDataFilePath: " & GLB_ReturnDataFilePath _
                    & vbCrLf & "SourceImagePath: " & GLB_SourceImagePath _
                    & vbCrLf & "SourceImagePageNumber: " & GLB_SourceImagePageNumber _
                    & vbCrLf & "SourceImageX: " & GLB_SourceImageX _
                    & vbCrLf & "SourceImageY: " & GLB_SourceImageY _
                    & vbCrLf & "SourceImageScale: " & GLB_SourceImageScale _
                    & vbCrLf & "SourceImageRotation: " & GLB_SourceImageRotation _
                    & vbCrLf & "SourceImageCropX: " & GLB_SourceImageCropBox.X _
                    & vbCrLf & "SourceImageCropY: " & GLB_SourceImageCropBox.Y _
                    & vbCrLf & "SourceImageCropWidth: " & GLB_SourceImageCropBox.Width _
                    & vbCrLf & "SourceImageCropHeight: " & GLB_SourceImageCropBox.Height _
                    & vbCrLf & "PaperWidth: " & GLB_PaperWidth _
                    & vbCrLf & "PaperHeight: " & GLB_PaperHeight _
                    & vbCrLf & "AllUsers: " & GLB_AllUsers _
                    & vbCrLf & "UserDocumentsFolder: " & GLB_UserDocumentsFolder _
                    & vbCrLf & "UserAppDataFolder: " & GLB_UserAppDataFolder _
                    & vbCrLf & "INI Path: " & GLB_INIFilePath _
                    & vbCrLf & "DataGUID: " & GLB_DataGUID _
                    & vbCrLf & "TilesBasePath: " & GLB_TilesBasePath _
                    & vbCrLf & "EditingTileInfoString: " & GLB_EditingTileInfoString _
                    & vbCrLf & "EditingTileDPI: " & GLB_TilesDPI(0) _
                    & vbCrLf & "FinalTileDPI: " & GLB_TilesDPI(1) _
                    & vbCrLf & "TileSize: " & GLB_TileSize _
                    & vbCrLf & "TileJPGQuality: " & GLB_TileJPGQuality _
                    & vbCrLf & "TileDirection: " & GLB_TileDirection _
                    & vbCrLf & "ScaleRatioDecimal: " & GLB_ScaleRatioDecimal _
                    & vbCrLf & "MeasurementScale: " & GLB_MeasurementScale _
                    & vbCrLf & "MEASUREMENTDISPLAYFORMAT: " & GLB_MeasurementDisplayFormat _
                    & vbCrLf & "MEASUREMENTDISPLAYFORMATFRACTION: " & GLB_MeasurementDisplayFormatFraction _
                    & vbCrLf & "MEASUREMENTDISPLAYFORMATACCURACY: " & GLB_MeasurementDisplayFormatAccuracy)
            End If

            'Check if the tile size is above 0.
            If GLB_TileSize < 1 Then

                ' A tile size below 1 stops startup, and Completed is never written to the results
                ' file.
                If GLB_ShowErrorMsg = True Then MsgBox("Invalid tile size.", vbInformation, GLB_AppCaption & " Error")
                FrmMain.Close()
                Exit Sub

            End If

            'Set the jpg export to 100 if not set.
            If GLB_TileJPGQuality < 1 Or GLB_TileJPGQuality > 100 Then GLB_TileJPGQuality = 100

            'Create an invisible cursor.
            Using Bmp As New Bitmap(1, 1, Imaging.PixelFormat.Format1bppIndexed)
                GLB_EmptyCursor = New Cursor(Bmp.GetHicon())
            End Using

            'Check if the tile folder exists. Create it if it is not found.
            If Not Directory.Exists(GLB_TilesBasePath) = True Then

                ' CreateDirectory returns an error text, which is empty on success.
                ErrorMsg = CreateDirectory(GLB_TilesBasePath)
                If Not ErrorMsg = "" Then

                    If GLB_ShowErrorMsg = True Then MsgBox("The tiles folder '" & GLB_TilesBasePath & "' could not be created.", vbInformation, GLB_AppCaption & " Error")
                    FrmMain.Close()
                    Exit Sub

                End If

            End If

            ' Conversion (type 3) skips the DPI checks, tile folder creation and the DPI controls.
            If Not GLB_ProcessType = 3 Then

                'Check if the editing dpi is within range.
                If GLB_TilesDPI(0) < 1 Or GLB_TilesDPI(0) > 500 Then

                    ' The editing DPI must be between 1 and 500. Unlike the export DPI, it is
                    ' rejected rather than clamped.
                    If GLB_ShowErrorMsg = True Then MsgBox("Invalid editing DPI.", vbInformation, GLB_AppCaption & " Error")
                    FrmMain.Close()
                    Exit Sub

                End If

                'Check if the export dpi is within range. Set it to the lowest or highest possible values as necessary.
                If GLB_TilesDPI(1) < GLB_DPI.Items(0).Value Then GLB_TilesDPI(1) = GLB_DPI.Items(0).Value
                ' Clamps the export DPI to the list range: for example 72 becomes 96 and 600
                ' becomes 350. A value inside the range but not in the list, such as 150, is left
                ' unchanged.
                If GLB_TilesDPI(1) > GLB_DPI.Items(GLB_DPI.Items.GetUpperBound(0)).Value Then GLB_TilesDPI(1) = GLB_DPI.Items(GLB_DPI.Items.GetUpperBound(0)).Value

                'Create necessary folders.
                ErrorMsg = CreateTileFolders(GLB_PageId)
                If Not ErrorMsg = "" Then

                    If GLB_ShowErrorMsg = True Then MsgBox(ErrorMsg, MsgBoxStyle.Exclamation, "Folder Error")
                    FrmMain.Close()
                    Exit Sub

                End If

                'Set the editing dpi texts.
                SetEditingDPILabel()

                'Select the newly set export DPI in the combobox. The combobox SelectedIndexChanged sub will apply the value to the appropriate global DPI variable that represents it.
                FrmMain.ComboBoxExportDPI.SelectedIndex = GLB_DPI.FindValue(GLB_TilesDPI(1)).Index

            End If

            'Set the user level documents constants.
            GLB_UserAppDataProgramFolder = Path.Combine(GLB_UserAppDataFolder, "BRAVERIX Software\Residential Wire Pro 5")
            GLB_UserDocumentsProgramFilesFolder = Path.Combine(GLB_UserDocumentsFolder, "Program Files")
            GLB_LibrariesPath = Path.Combine(GLB_UserDocumentsProgramFilesFolder, "Libraries")

            ' Resize handling is enabled again only after every check has passed and the panel
            ' heights are set.
            GLB_CancelMainFormResizeEvent = False
            SetControlsEnabled(-1)
            Application.DoEvents()

            'We are starting the auto shutdown timer now.
            FrmMain.TimerAutoShutDown.Enabled = True

            'Write end to results file.
            ResultsClass.WriteString("Sub Main", "Completed", "1")

        Catch ex As Exception

            ' Any exception is recorded under the ERROR section of the results file. End then
            ' terminates the process immediately without closing the forms.
            Dim ResultsClass As New IniFile(GLB_AppResultsFilePath)
            ResultsClass.WriteString("ERROR", "Text", ex.Message)

            End

        End Try

    End Sub

End Module
