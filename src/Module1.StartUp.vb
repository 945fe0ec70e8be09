Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports RWP564.RWPDLL
Imports VectorDraw.Actions
Imports VectorDraw.Professional.Actions
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Professional.Control
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Interfaces
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Render
Imports VectorDraw.Serialize
Imports VectorDraw.Professional.Utilities

Partial Module Module1
	'*************************************************************************
	'**
	'** The main process for the background image manipulator. It will either
	'**   setup for a new image being added or getting ready to edit an
	'**   existing one. In addition, if the window is put into change mode
	'**   then all of that processing happens here as well.
	'**
	'*************************************************************************
    Sub StartUp()

        Try

            ' Repainting the cover panel now makes it visible during the long load that follows.
            FrmMain.PanelMainCover.Refresh()

            Dim error_message As String = ""
            Dim ds_error As String = ""
            Dim ds_result As Integer = 0
            Dim temp_tiles_array() As TileInfoType
            Dim progress_steps_count As Integer = 0
            Dim thumbs_count As Integer = 0
            Dim source_tiles_count As Integer = 0
            Dim source_thumbs_count As Integer = 0
            Dim gen_thumbs_count As Integer = 0
            Dim tiles_row_count As Integer = 0
            Dim tiles_col_count As Integer = 0
            Dim tiles_info As New BackgroundImageTilesInfoType
            Dim tiles_info_exists As Boolean = False
            '+V1019 - Added 
            Dim settingsIniFile As New IniFile(GLB_INIFilePath)
            ' The results file is how progress is reported: "Start" is set here, "Completed" on
            ' success, and ERROR/Text on any failure.
            Dim iniFileResults As New IniFile(GLB_AppResultsFilePath)

            'Update the results file to show that we are starting
            iniFileResults.WriteString("Sub Startup", "Start", "1", "")

            'If we are adding a new background image, then the majority of the
            '   work will happen in here like when it is getting ready to be
            '   scanned. If instead we are putting a background image into
            '   change mode then we will go to a different function inside here
            '   that will set all of the values and handle all of the work that
            '   needs to be performed. This type of processing happens from
            '   within the repair log on the main program.
            If GLB_ProcessType = 0 Then
                'We are presumably adding a new background in to the system or
                '   modifying the tiles for a project but starting from the
                '   main repair log. However we will treat the same for now.

                If GLB_StartupSetFormMaximized Then
                    ' DoEvents on both sides of the maximize lets the form repaint before and
                    ' after the resize.
                    Application.DoEvents()
                    FrmMain.WindowState = FormWindowState.Maximized
                    Application.DoEvents()
                End If
                'Check to be sure that the project path is valid
                If GLB_ProjectPath.Trim = "" Then
                    error_message = "A project path was not specified."
                    iniFileResults.WriteString("ERROR", "Text", error_message, "")
                    If GLB_ShowErrorMsg Then
                        MsgBox(error_message, vbOKOnly + vbInformation, GLB_AppCaption & " Error")
                    End If
                    FrmMain.Close()
                    Exit Sub
                End If
                If Not File.Exists(GLB_ProjectPath) Then
                    error_message = "The project specified could not be found."
                    iniFileResults.WriteString("ERROR", "Text", error_message, "")
                    If GLB_ShowErrorMsg Then
                        MsgBox(error_message, vbOKOnly + vbInformation, GLB_AppCaption & " Error")
                    End If
                    FrmMain.Close()
                    Exit Sub
                End If

                'Figure out how many tiles there are and if appropriate how
                '   many thumbnails. Based on that we will set the progress
                '   bar.
                GetDataFileCountInFolder(GLB_TilesPagePath, progress_steps_count, GLB_PageId & "_Tiles.dat")
                GetTileFileCountInFolder(GLB_TilesPath(1), progress_steps_count)
                GetTileFileCountInFolder(GLB_TilesPath(0), thumbs_count)
                CalcTilesRowColCount(GLB_TilesDPI(0), GLB_SourceImageCropBox, GLB_TileSize, tiles_row_count, tiles_col_count)
                source_tiles_count = tiles_row_count * tiles_col_count
                source_thumbs_count = source_tiles_count
                gen_thumbs_count = source_tiles_count
                progress_steps_count = progress_steps_count + 1 'adding one for moving the dat file to the temp folder
                progress_steps_count = progress_steps_count + thumbs_count
                progress_steps_count = progress_steps_count + source_tiles_count
                progress_steps_count = progress_steps_count + source_thumbs_count
                progress_steps_count = progress_steps_count + gen_thumbs_count

                Call SetPanelProgressbar(progress_steps_count, 500, 74, SystemColors.Control, SystemColors.ControlText, New Font("Microsoft Sans Serif", 11))
                Call ShowPanelProgressbar(True, "Loading your project into the editor ...", 1, 0, -100)
                Application.DoEvents()
                '+ V1019 - Added a short wait to give it the chance to display
                Call Wait(300)
                Application.DoEvents()
                'If the tiles folders are not empty or there is a data file in the
                '   big tile folder then clear them so everything redraws
                '   as expected.
                ds_error = ClearTileFolder(GLB_TilesTempPath, False)
                ds_error = ClearDataFilesInFolder(GLB_TilesPagePath, GLB_PageId & "_Tiles.dat")

                'This will open the project in the editor. 
                With FrmMain.VDMain.BaseControl
                    If Not .ActiveDocument.Open(GLB_ProjectPath) Then
                        error_message = "There was a problem loading the project into the editor."
                        iniFileResults.WriteString("ERROR", "Text", error_message, "")
                        If GLB_ShowErrorMsg Then
                            MsgBox(error_message, vbOKOnly + vbInformation, GLB_AppCaption & " Error")
                        End If
                        FrmMain.Close()
                        Exit Sub
                    End If

                    'Show the cursor and set the cross and pick sizes.
                    .ActiveDocument.GlobalRenderProperties.ShowCursor = True
                    .ActiveDocument.GlobalRenderProperties.CrossSize = 30
                    .ActiveDocument.GlobalRenderProperties.PickSize = 10

                    'We don't want any action-oriented mouse movements going
                    '   on so we are turning these all off.
                    .ActiveDocument.EnableAutoFocus = False
                    .ActiveDocument.EnableAutoGripOn = False
                    .ActiveDocument.EnableUrls = False
                    .ActiveDocument.EnableToolTips = False
                End With

                Call CreateLayers()
                Call SetVDrawColorPalette(FrmMain.VDMain.BaseControl)

                'Since we know that we are getting a project we can now
                '    to obtain some information about the project including
                '    the pages file, the paper size and where the background
                '    will go, and whether or not there is already a 
                '    background for this page.
                GLB_PaperObject = GetPaperObject(GLB_PageId, False)
                ' The layer name shown as the error code is built from main category 1, sub
                ' category 0 and "PAPER_" plus the page id. For example, page "3" gives
                ' "FLOORPLAN_PAPER_3".
                If GLB_PaperObject Is Nothing Then
                    error_message = "The paper object could not be found in the project file."
                    iniFileResults.WriteString("ERROR", "Text", error_message, "")
                    If GLB_ShowErrorMsg Then
                        MsgBox(error_message & vbNewLine & vbNewLine & "Error Code: " & GetLayerNameForCategoryType(1, 0, "PAPER_" & GLB_PageId), vbOKOnly + vbInformation, GLB_AppCaption & " Error")
                    End If
                    FrmMain.Close()
                    Exit Sub
                End If
                GLB_PaperWorkAreaObject = GetPaperObject(GLB_PageId, True)
                If GLB_PaperWorkAreaObject Is Nothing Then
                    error_message = "The paper work area object could not be found in the project file."
                    iniFileResults.WriteString("ERROR", "Text", error_message, "")
                    If GLB_ShowErrorMsg Then
                        MsgBox(error_message, vbOKOnly + vbInformation, GLB_AppCaption & " Error")
                    End If
                    FrmMain.Close()
                    Exit Sub
                End If
                ' This runs only after both paper objects have been found.
                Call ZeroAlignProjectObjects()

                '*************************************************************************
                '** Once the project has been loaded and the paper and the paper
                '**   work area have been located then we zoom it to fit the screen.
                '*************************************************************************

                'Zoom it to fit the screen
                Call FrmMain.ToolStripButtonZoomFit_Click(Nothing, Nothing)

                '*************************************************************************
                '** The next section is used to determine if there is already a 
                '**   background and looks for the data file. If the data file
                '**   exists for the page the background is rebuilt from it.
                '*************************************************************************
                ds_result = -1
                'Try to read the data file
                ds_error = ReadTilesDataFile(Path.Combine(GLB_TilesPagePath, GLB_PageId & "_Tiles.dat"), tiles_info)
                If ds_error = "" Then
                    'Check to be sure that the guid matches so we have the same
                    '   one that is actually showing.
                    tiles_info_exists = tiles_info.GUID = GLB_DataGUID
                End If
                'If we think we have a background ready to show then we go ahead
                '   and process it. This will regenerate the background from the 
                '   information stored in the dat file.
                If tiles_info_exists Then
                    ' The temp folder is cleared again right before regeneration, so only tiles
                    ' produced now are in it.
                    Call ClearTileFolder(GLB_TilesTempPath, False)
                    'If we have a source image then we will attempt to build it
                    If Path.GetFileName(GLB_SourceImagePath) > "" Then
                        If File.Exists(GLB_SourceImagePath) Then
                            ReDim temp_tiles_array(0)

                            'The next step will put the source tile back into
                            '   our temp folder.
                            ds_error = CreateTilesFromPDFPage(GLB_SourceImagePath, GLB_SourceImagePassword, GLB_SourceImagePageNumber, GLB_TilesDPI(0), GLB_TilesTempPath, GLB_PageId, _
                                GLB_SourceImageCropBox, 0, GLB_TileSize, True, GLB_TilesRowCount(0), GLB_TilesColCount(0), temp_tiles_array, False)
                            If ds_error = "" Then
                                Call FillTilesInfoWithCurrentValues(tiles_info, temp_tiles_array)

                                'Load the background image using the data originally
                                '   stored. When we reload the image in the function
                                '   the portion that reloads the file info will
                                '   be skipped since this is a loaded background.
                                ds_error = LoadBackgroundImage(FrmMain.VDMain.BaseControl, GLB_SourceImageScale = 0, tiles_info, False)
                                If ds_error = "" Then
                                    'If we get here then we were successful and we
                                    '   need to transfer over the values we wanted
                                    '   to save.
                                    GLB_TilesRowCount(0) = tiles_info.EditingRowCount
                                    GLB_TilesColCount(0) = tiles_info.EditingColCount
                                End If
                            Else
                                ' When a stage is skipped, the bar is still advanced by the steps
                                ' that stage would have used, so the bar can reach its end.
                                Call IncrementProgressbar(source_thumbs_count)
                            End If
                        Else
                            Call IncrementProgressbar(source_tiles_count + source_thumbs_count)
                        End If
                    Else
                        Call IncrementProgressbar(source_tiles_count + source_thumbs_count)
                    End If
                Else
                    ' This path is taken when the data file can't be read or its GUID doesn't
                    ' match, so none of the regeneration work runs.
                    Call IncrementProgressbar(thumbs_count + source_tiles_count + source_thumbs_count)
                End If

                'set the MouseWheelZoomScale at 1, this allow to zoom as fine as possible
                FrmMain.VDMain.BaseControl.ActiveDocument.MouseWheelZoomScale = 1

                Call SetProgressbarValue(100)
                Call Wait(100)

                'Enable the checkbox changed event to redraw the project. It gets disabled in 
                '   each of the functions whose checkbox changes will cause an event to be fired
                '   that will then perform a redraw on the project.
                GLB_CheckboxChangedEventRedrawEnabled = True

                'Now that the background is loaded and setup we can setup all
                '   of the other menu items for usage.
                Call SetControlsEnabled(-1)
                Call SetViewCheckboxes()

                '+V1019 - Moved this here so that the user doesn't see zoom to fit and 
                '   other changes once we are done
                'Now that we are completed we can make the form visible so
                '   that they can edit the background or so that they can 
                '   just view it.
                FrmMain.VDMain.Visible = True

            ElseIf GLB_ProcessType = 1 Then


                '*************************************************************************
                '** We are combining the edit and the change mode startup
                '**   routines together in order to simplify the back end
                '**   code as much as possible. Therefore we have a change
                '**   to how the router handles the edit mode and the change
                '**   mode. The basic difference is that unlike before the
                '**   change mode now handles a project and not a background
                '**   image.
                '*************************************************************************
                'Get the defaults for the paper information
                GLB_PaperMarginLeft = settingsIniFile.GetInteger("Background Image Editor", "Last Used Left Margin", 0, "")
                GLB_PaperMarginRight = settingsIniFile.GetInteger("Background Image Editor", "Last Used Right Margin", 0, "")
                GLB_PaperMarginTop = settingsIniFile.GetInteger("Background Image Editor", "Last Used Top Margin", 0, "")
                GLB_PaperMarginBottom = settingsIniFile.GetInteger("Background Image Editor", "Last Used Bottom Margin", 0, "")
                GLB_ScaleRatioRight = settingsIniFile.GetInteger("Background Image Editor", "Last Used Scale Ratio Right", 96, "")
                Call CreateLayers()
                Call SetVDrawColorPalette(FrmMain.VDMain.BaseControl)
                Call SetControlsEnabled(-1)

                FrmMain.VDMain.BaseControl.ActiveDocument.EnableAutoFocus = False
                FrmMain.VDMain.BaseControl.ActiveDocument.EnableAutoGripOn = False
                FrmMain.VDMain.BaseControl.ActiveDocument.EnableToolTips = False
                FrmMain.VDMain.BaseControl.ActiveDocument.EnableUrls = False
                FrmMain.VDMain.BaseControl.Redraw()
                FrmMain.ToolStripButtonZoomFit_Click(Nothing, Nothing)

                '+V1019 - Moved this here so that the user doesn't see zoom to fit and 
                '   other changes once we are done
                FrmMain.VDMain.Visible = True

            ElseIf GLB_ProcessType = 3 Then

                '*************************************************************************
                '** In this mode the editor is used as a conversion program.
                '**   Instead of having a file we will have a project path.
                '**   And instead of creating backgrounds, tiles, and
                '**   thumbnails we will instead convert the project to 
                '**   the format that we need to support.
                '*************************************************************************

                'Let's open the log file for anything that may go wrong.
                'Write to the log that we have started conversion
                OpenLogWriter(GLB_LogFilePath)
                WriteToLog("Project conversion started (" & DateTime.Now & ")")
                WriteToLog("")
                WriteToLog("Path: " & GLB_ProjectPath)
                WriteToLog("")

                'First step will be to load the object ... just show a loading message
                WriteToLog("Loading the project file.")
                SetProgressbarText("Loading the project ...")
                ds_error = OpenVDFFile(GLB_ProjectPath)
                If ds_error > "" Then
                    WriteToLog("      - Error loading the project: " & ds_error)
                Else

                    'Next step place the first task - loop through everything to determine
                    '   the total count of items that we need to process through

                    WriteToLog("Calculating the steps needed.")
                    ' The first ConvertProject pass only counts the steps. Logging is switched off
                    ' during it so the log records only the real conversion in the second pass.
                    GLB_LogWriterEnabled = False
                    FrmMain.PanelMainCover.Visible = False
                    ds_result = ConvertProject(GLB_ProjectPath.Trim, ds_error, 1)
                    GLB_LogWriterEnabled = True
                    ' A negative result from the counting pass means failure. The second pass and
                    ' the progress setup are then skipped, and the error is logged below.
                    If ds_result > -1 Then
                        WriteToLog("")

                        SetProgressBarMaxSteps(ds_result)
                        SetProgressbarText("Calculating the steps needed for the project conversion ...")

                        With FrmMain.VDMain
                            'We need to set up the conversion so that it fits to the screen. Otherwise it
                            '   puts it in a very small corner.
                            .BaseControl.ActiveDocument.ZoomExtents()
                            .BaseControl.Redraw()
                            .Visible = True

                            'Perform the project conversion
                            ds_result = ConvertProject(GLB_ProjectPath.Trim, ds_error, 2)
                        End With
                    End If

                    If ds_result < 0 Then
                        WriteToLog("      - Error:" & ds_error)
                    End If
                End If

                'Close the log file
                Call CloseLogWriter()

                ' The conversion path always ends here, even after a failed load or conversion. So
                ' "Completed" is written whether or not it worked, and the label setup further
                ' down never runs for this mode. Close comes last: FrmMain after it is a new form,
                ' and DoEvents after it takes the message that ends the program.
                iniFileResults.WriteString("Sub Startup", "Completed", "1", "")
                Application.DoEvents()
                FrmMain.PanelMainCover.Visible = False
                FrmMain.Close()
                Exit Sub
            End If

            'Once we are set up and all setups have been completed then setup all of
            '   the text areas that are located in the various statusbar and menu 
            '   areas of the application.
            Call SetEditingDPILabel()
            Call SetPositionLabel(Nothing)
            Call SetSizeLabel(Nothing)
            Call SetAngleLabel(Nothing)
            Call SetFilePathLabel()

            'Since we recently set up the application and we are not 
            '   adding or changing anything within it, we are setting
            '   modified to false. Technically it is modified but
            '   we want to flag everything so that it shows that it
            '   was not in an up to date status.
            GLB_Modified = False

            'All of the loading I believe has completed so we need to turn
            '   off the progress bar. To be sure that it is turned off
            '   we just pass false in ... everything else is ignored.
            Call ShowPanelProgressbar(False, "", 0, 0, 0)

            FrmMain.FormResize()

            Application.DoEvents()

            'We now want to show the application because our setup
            '   process has completed.
            FrmMain.PanelMainCover.Visible = False

            iniFileResults.WriteString("Sub Startup", "Completed", "1", "")
            Application.DoEvents()

        Catch ex As Exception
            ' The results-file object created inside Try is out of scope here, so a new one is
            ' opened. End then stops the whole process at once, so "Completed" is never written
            ' after an unexpected error.
            Dim errorIniFile As New IniFile(GLB_AppResultsFilePath)
            errorIniFile.WriteString("ERROR", "Text", ex.Message, "")
            End
        End Try


    End Sub

	'*************************************************************************
	'**
	'** When it is starting up we are going to use a 1 on the end of any
	'**   of the main categories so that we get the main category part. We may
	'**   add the page id at the end as well but that will be added by a 
	'**   different function. 
	'**
	'** This information is getting ready to match up with the Letters
	'**   class in the main repair log. It will cover the section of
	'**   objects that the background image coordinates align with. By
	'**   getting that information then we can update the display
	'**   settings and the editing settings with something that makes sense.
	'**
	'*************************************************************************
	Public Function GetLibraryNameFromCategories(ByVal main_cat As Integer, ByVal sub_cat As Integer, Optional item_type As Integer = 0) As String
		GetLibraryNameFromCategories = ""

		'The only thing that has to be present for the group to be set specific to
		'   the main category is a 1
		'   whereas the sub-category will be applied if it is present otherwise
		'   it won't.

		GetLibraryNameFromCategories = "lib_" + Trim(Str(main_cat)) + "_" + Trim(Str(sub_cat))

		If item_type > 0 Then
			GetLibraryNameFromCategories = GetLibraryNameFromCategories + "_" + Trim(Str(item_type))
		End If

	End Function

	'*************************************************************************
	'**
	'** This next function will break down the RGB into its component 
	'**   parts to reverse whatever is a currently specified color reference
	'**   with the way that RGB is generated in an integer.
	'**
	'*************************************************************************
	Public Sub GetRGBFromColor(ByVal clrref As Integer, ByRef ret_r As Integer, ByRef ret_g As Integer, ByRef ret_b As Integer)

		' This follows the Win32 COLORREF layout: red is the low byte, green the middle byte and
		' blue the third byte. For example, &HFF8040 gives r = 64, g = 128, b = 255.
		ret_b = (clrref \ 65536) And 255
		ret_g = (clrref \ 256) And 255
		ret_r = clrref And 255

	End Sub

	'*************************************************************************
	'**
	'** If we pass it a string that contains multiple parts that are parsed
	'**   by either a delimiter or commas, then this function will loop through
	'**   those parts and pick out the one that is named by the position.
	'**   It then returns that part to the calling function.
	'**
	'*************************************************************************
	Public Function GetStringPartFromStringByPosition(text_string As String, string_pos As Integer, Optional delimiter As String = ",") As String
		'Split the string into its parts using the delimiter
        Dim ArgArray As String() = text_string.Split(CChar(delimiter))

		GetStringPartFromStringByPosition = ""
		' string_pos is 1-based. A position past the last part returns "". For example, "a,b,c"
		' with position 2 gives "b", and position 4 gives "".
		If (string_pos - 1) <= ArgArray.GetUpperBound(0) Then
			GetStringPartFromStringByPosition = ArgArray(string_pos - 1)
		End If

	End Function

	'*************************************************************************
	'**
	'** We will pass in an array and a search value and the function will
	'**   examine the array and return a value. The default setting is
	'**   to make the search not case sensitive for the array items. However,
	'**   there may be a time when we pass in an exact from the array and
	'**   the case matters as part of the array items. We can set the search
	'**   type to 1 in that situation.
	'**
	'*************************************************************************
	Public Function IsStringInStringArray(search_string As String, string_array() As String, Optional search_type As Integer = 0) As Integer

		Dim i As Integer

		'Return the item number if the string is found in the array.
		'   If it is not found then return 0

		If search_type = 0 Then
			search_string = UCase(search_string)
		End If

		For i = LBound(string_array) To UBound(string_array)
			If search_type = 0 Then
				If search_string = UCase(string_array(i)) Then
					Return i
				End If
			Else
				If search_string = string_array(i) Then
					Return i
				End If

			End If
		Next i
		' No match returns 0, which is the same value a match at index 0 returns.
		Return 0

	End Function


	'*************************************************************************
	'**
	'** This next function is for adding an item onto the end of a single dimension
	'**   array and then returning the item count to the calling function. The
	'**   dimension of the array comes back from the calling function and that
	'**   will then relate to the overall size of the array.
	'**
	'*************************************************************************
	Public Function AddStringToStringArray(new_string As String, ByRef string_array() As String) As Object

		'Increase the size of the array by one and put the new value
		'   at the last place.
		ReDim Preserve string_array(string_array.Count)
		string_array(UBound(string_array)) = new_string
		Return UBound(string_array)

	End Function

	Public Sub RemoveItemsInBlockByLayer(ByRef block_object As vdBlock, goodlayers_string As String)

		Dim di As Integer, li As Integer
		Dim layer_array() As String
		Dim good_layer As Boolean

		'Convert the string into an array
		layer_array = goodlayers_string.ToUpper.Split(",")

		If layer_array.GetUpperBound(0) <> -1 Then
			'Step through the block while looking for items that we don't want
			For di = block_object.Entities.Count - 1 To 0 Step -1
				good_layer = False
				For li = 0 To layer_array.GetUpperBound(0)
					If block_object.Entities(di).Layer.Name.ToUpper = layer_array(li).Trim Then
						good_layer = True
						Exit For
					End If
				Next li

				If Not good_layer Then
					block_object.Entities.RemoveItem(block_object.Entities(di))
				End If
			Next di
		End If
	End Sub

	'*************************************************************************
	'**
	'** This will populate the labels at the bottom of the screen based
	'**   on an object that was passed in. The calling routine will 
	'**   loop through the selected objects and look for the paper and 
	'**   return that paper object so that we can extract the information.
	'** For everything except angle the default setting will be the leading 
	'**   corner of the rectangle. For angle it will be the straight
	'**   degrees clockwise from twelve o'clock. Basically anything at the
	'**   eleven, twelve, and one o'clock position will be some number
	'**   less than or equal to 45.
	'**
	'** The corner index will default to zero. However, it will use one
	'**   of the constants that define the corners for the rectangle. 
	'**   If the calling function passed these constants along then
	'**   the position will be based on that corner instead of the
	'**   first one.
	'**
	'*************************************************************************
	Public Sub SetPositionLabel(ByRef vd_rect As vdRect, Optional ByVal corner_index As Integer = 0)
		Dim ds_result As String = ""
		Dim sgl_length As Single = 0
		Dim ds_number As Single = 0
		With FrmMain
			If vd_rect Is Nothing Then
				.LabelPositionLeft.Text = "0"
				.LabelPositionTop.Text = "0"
			Else
				' corner_index must be a valid index into the corners returned for the rectangle.
				Dim corners As Vertexes = GetVDRectRectangularCorners(vd_rect)
				' The vertical extent is the paper width in landscape and the paper height
				' otherwise.
				If GLB_PaperOrientation = PaperOrientationEnum.PaperOrientationLandscape Then
					sgl_length = GLB_PaperWidth
				Else
					sgl_length = GLB_PaperHeight
				End If

				'Set the left to be displayed
				ds_result = GetFormattedTextFromInchesUsingDefaults(Math.Abs(corners(corner_index).X)).Trim
				If corners(corner_index).X < 0 And ds_result > "" Then
					ds_result = "-" & ds_result
				End If
				If ds_result = "" Then
					ds_result = "0"
				End If
				.LabelPositionLeft.Text = ds_result

				'top will be the paper height - (rectangle y + rect height)
				ds_number = sgl_length - (corners(corner_index).Y + vd_rect.Height)
				ds_result = GetFormattedTextFromInchesUsingDefaults(Math.Abs(ds_number)).Trim
				If ds_number < 0 And ds_result > "" Then
					ds_result = "-" & ds_result
				End If
				If ds_result = "" Then
					ds_result = "0"
				End If
				.LabelPositionTop.Text = ds_result
			End If
		End With

	End Sub

	Public Sub SetSizeLabel(ByRef vd_rect As vdRect)
		With FrmMain
			If vd_rect Is Nothing Then
				.LabelSizeWidth.Text = "0"
				.LabelSizeHeight.Text = "0"
			Else

				'To set the sizes we can set them based on the paper's width
				'   and height ... they are stored in inches. However, they 
				'   on convert from inches to whatever base unit that was setup  based on 
				'   the defaults that we set up in the control panel. 

				Dim temp_string As String
				temp_string = GetFormattedTextFromInchesUsingDefaults(Math.Abs(vd_rect.Width))
				If temp_string = "" Then
					temp_string = "0"
				End If
				.LabelSizeWidth.Text = temp_string

				temp_string = GetFormattedTextFromInchesUsingDefaults(Math.Abs(vd_rect.Height))
				If temp_string = "" Then
					temp_string = "0"
				End If
				.LabelSizeHeight.Text = temp_string
			End If
		End With

	End Sub

	Public Sub SetAngleLabel(ByRef vd_rect As vdRect)
		With FrmMain
			If vd_rect Is Nothing Then
				.LabelAngle.Text = "0"
			Else
				' The angle is rounded to 3 decimal places, with midpoint values rounded away from
				' zero.
				.LabelAngle.Text = Decimal.Round(RadiansToDegrees(vd_rect.Rotation), 3, MidpointRounding.AwayFromZero).ToString & "°"
			End If
		End With
	End Sub

	Public Sub SetFilePathLabel()
		With FrmMain
			Dim ds_paperName As String = ""
			Dim lngPaperIndex As Integer = 0
			Dim ds_result As Integer = 0
			' A paper width of zero or less leaves the size text empty, so the label reads just
			' "Page Size: ".
			If GLB_PaperWidth > 0 Then
				'Before we update the world, let's make sure that the paper size that
				'   getting posted is still in our paper catalog
				ds_result = GetPaperIndexFromPaperSize(GLB_MeasurementScale, GLB_PaperWidth, GLB_PaperHeight, lngPaperIndex)
				' A size that isn't in the paper catalog uses the fixed entry 40 for its name. The
				' function's return value, not lngPaperIndex, selects the name.
				If ds_result < 0 Then
					'Set fpl to what it is not meaning custom
					ds_result = 40
				End If
				ds_paperName = GetPaperInfoName(ds_result) & " (" & GLB_PaperWidth & " x " & GLB_PaperHeight & ")"
			End If
			.LabelImagePaper.Text = "Page Size: " & ds_paperName
			.LabelImageFileName.Text = "File: " & GLB_SourceImagePath
		End With
	End Sub

	Public Function GetBackgroundImageInsert(ByRef vd_pro As VectorDrawBaseControl, base_name As String) As vdInsert

		Try
			'Make sure that our base name is in uppercase
			base_name = base_name.ToUpper

			'As the first step we will attempt to locate the background 
			'   image insert object for this page. We will iterate
			'   through the items in the background image layer until
			'   we find the one that is the insert object.
			vd_pro.ActiveDocument.LockLayerMethod = CType(1, vdDocument.LockLayerMethodEnum)
			Dim i As Integer
			Using tmp_filter_object As New vdFilterObject
				tmp_filter_object.Layers.AddItem("BACKGROUNDIMAGE")

				Using tmp_pick As New vdSelection("0")
					tmp_pick.SetUnRegisterDocument(vd_pro.ActiveDocument)
					tmp_pick.FilterSelect(tmp_filter_object)
					' The search runs from the last selected entity to the first, so the last
					' matching label is the one returned.
					For i = tmp_pick.Count - 1 To 0 Step -1
						' "BACKGROUNDIMAGE" is exactly 15 characters, and the prefix check is
						' case-sensitive. Only the part after the first "_" is compared with
						' base_name, after uppercasing. For example, "BACKGROUNDIMAGE_PAGE1"
						' matches base name "page1". AndAlso keeps labels without the prefix from
						' being split.
						If Left(tmp_pick(i).Label, 15) = "BACKGROUNDIMAGE" AndAlso Split(tmp_pick(i).Label, "_")(1).ToUpper = base_name Then
							'We found it. Now let's pass the insert object back
							Return tmp_pick(i)
						End If
					Next i
				End Using
			End Using

		Catch ex As Exception
		Finally
			' The lock method is restored in Finally, so it is reset both on the early Return and
			' after an exception.
			vd_pro.ActiveDocument.LockLayerMethod = CType(118, vdDocument.LockLayerMethodEnum)
		End Try

		Return Nothing

	End Function

	'*************************************************************************
	'**
	'** This will send back a string that represents a page for the application
	'**   from a layer name. We are not using the parts of the layer name 
	'**   that has to do with things that we are not placing on that page
	'**   as part of this editor. If a page id is given it is added to
	'**   the end of the name.
	'**
	'*************************************************************************
	Public Function GetLayerNameForCategoryType(ByVal main_cat As Integer, sub_cat As Integer, page_id As String) As String
		GetLayerNameForCategoryType = ""
		page_id = page_id.Trim

		' With main category 1, a sub category below 1 gives "FLOORPLAN". A sub category above 5,
		' or an unknown main category, leaves the name empty.
		If main_cat = 1 Then
			If sub_cat < 1 Then
				GetLayerNameForCategoryType = "FLOORPLAN"
			ElseIf sub_cat = 1 Then
				GetLayerNameForCategoryType = "WALLS"
			ElseIf sub_cat = 2 Then
				GetLayerNameForCategoryType = "APPLIANCES"
			ElseIf sub_cat = 3 Then
				GetLayerNameForCategoryType = "PLUMBING"
			ElseIf sub_cat = 4 Then
				GetLayerNameForCategoryType = "POWER"
			ElseIf sub_cat = 5 Then
				GetLayerNameForCategoryType = "STRUCTURED"
			End If
		ElseIf main_cat = 3 Then
			GetLayerNameForCategoryType = "INVOICE"
		ElseIf main_cat = 4 Then
			GetLayerNameForCategoryType = "ESTIMATE"
		ElseIf main_cat = 5 Then
			GetLayerNameForCategoryType = "INVENTORY"
		ElseIf main_cat = 2 Then
			GetLayerNameForCategoryType = "DOCUMENT"
		ElseIf main_cat = 6 Then
			GetLayerNameForCategoryType = "LABEL"
		End If

		' With an empty name and a page id, the result is just "_" followed by the id.
		If page_id > "" Then
			'We need to add the page id to the end
			GetLayerNameForCategoryType = GetLayerNameForCategoryType & "_" & page_id
		End If

	End Function

	'*************************************************************************
	'**
	'** Our paper size could come from one of several sources. If it comes from
	'**   the screen then we calculate it from the right margin. When we start
	'**   out the left margin is set to 0 and the right margin is set to the
	'**   full width of the larger page size. 
	'**
	'** This should come back with something that could be a valid paper
	'**   size for the tile generation based on the various sources that
	'**   we use.
	'**
	'*************************************************************************
	Public Function GetPaperSize(cat_type As Integer, size_type As Integer, direction As Integer, Optional paper_source As Integer = 0) As Single

		' Source 1 returns the default Single value of 0 without reading any paper values.
		If paper_source = 1 Then
			Exit Function
		End If

		' A direction equal to the current orientation uses the width, and any other direction
		' uses the height.
		If direction = GLB_PaperOrientation Then
			GetPaperSize = GLB_PaperWidth
		Else
			GetPaperSize = GLB_PaperHeight
		End If

		' Portrait removes the left and right margins, and any other direction removes the top and
		' bottom margins. For example, 8.5 - 0.5 - 0.5 = 7.5. The result is clamped at 0 when the
		' margins are larger.
		If size_type <> 0 Then
			If direction = PaperOrientationEnum.PaperOrientationPortrait Then
				GetPaperSize = GetPaperSize - GLB_PaperMarginLeft - GLB_PaperMarginRight
			Else
				GetPaperSize = GetPaperSize - GLB_PaperMarginTop - GLB_PaperMarginBottom
			End If
		End If

		If GetPaperSize < 0 Then
			GetPaperSize = 0
		End If

	End Function

	Public Sub MoveAllCategoryPagesToBack(ByRef vd_pro As VectorDrawBaseControl)

		Dim pick_set As New vdSelection
		Dim filter_object As New vdFilterObject
		Dim i As Integer

		With vd_pro.ActiveDocument
			'First things first ... we want to move the main paper object
			'   to the very back
			.ActiveLayOut.Entities.ChangeOrder(GLB_PaperWorkAreaObject, True)
			.ActiveLayOut.Entities.ChangeOrder(GLB_BackgroundImageInsert, True)
			.ActiveLayOut.Entities.ChangeOrder(GLB_PaperObject, True)

			'Now let's loop through the properties layer items and move
			'   them to the back as well.
			pick_set.SetUnRegisterDocument(vd_pro.ActiveDocument)
			.LockLayerMethod = CType(1, vdDocument.LockLayerMethodEnum)

			'We only want the items on the properties layer.
			filter_object.Layers.RemoveAll()
			filter_object.Layers.AddItem("PROPERTIES")

			pick_set.RemoveAll()
			pick_set.FilterSelect(filter_object)
			With pick_set
				' Properties entities are reordered after the paper objects, from the last
				' selected to the first.
				For i = .Count - 1 To 0 Step -1
					vd_pro.ActiveDocument.ActiveLayOut.Entities.ChangeOrder(pick_set(i), True)
				Next i
			End With

			'Set the lock layer back
			.LockLayerMethod = CType(118, vdDocument.LockLayerMethodEnum)
		End With
		pick_set.Dispose()
		pick_set = Nothing
		filter_object.Dispose()
		filter_object = Nothing

	End Sub

	'*************************************************************************
	'**
	'** If we pass in an object name from the xprops and the object passed
	'**   is a vdPrimary then this function will scan through the xprops looking
	'**   for the xprop value that contains the object name that is passed.
	'**   It then returns the object's value for this xprop name.
	'**
	'*************************************************************************
    Public Function GetXpropValueFromPropertyObject(ByRef vd_rect As vdRect, xprop_name As String, Optional parsestring_index As Integer = 0, Optional parsestring_delimiter As String = ",") As Object

        Dim tmp_xprop As vdXProperty

        If vd_rect Is Nothing Then
            Return Nothing
        End If

        ' The property name is trimmed before the lookup. A missing rectangle or a missing
        ' property both return Nothing.
        tmp_xprop = vd_rect.XProperties.FindName(Trim(xprop_name))
        If Not (tmp_xprop Is Nothing) Then
            ' The property stays the rectangle's, so it is not disposed. An index of 0 returns
            ' the whole value. Any other index picks that 1-based part of the value.
            If parsestring_index <> 0 Then
                Return GetStringPartFromStringByPosition(tmp_xprop.PropValue, parsestring_index, parsestring_delimiter)
            Else
                Return tmp_xprop.PropValue
            End If
        Else
            Return Nothing
        End If

    End Function

End Module
