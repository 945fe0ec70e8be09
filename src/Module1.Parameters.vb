Imports System.Globalization
Imports System.IO

Partial Module Module1

    ''' <summary>
    ''' Reads the parent program's parameters, one Name=Value argument each (names ignore case),
    ''' into the globals. Booleans are 1/0 or True/False; numbers use the invariant culture.
    ''' Arguments without "=" (the executable path) and unknown names are passed over.
    ''' </summary>
    Public Sub SetGlobalVariables(ByVal args() As String)
        For Each arg As String In args
            Dim pos As Integer = arg.IndexOf("="c)
            If pos < 1 Then Continue For
            Dim value As String = arg.Substring(pos + 1).Trim
            Dim number As Double = 0
            Double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, number)
            Dim flag As Boolean = (value = "1" OrElse value.ToLowerInvariant = "true")
            Select Case arg.Substring(0, pos).Trim.ToLowerInvariant
                Case "appprocessname" : GLB_AppProcessName = value
                Case "appprocesshandle" : GLB_AppProcessHandle = CInt(number)
                Case "appresultsfilepath" : GLB_AppResultsFilePath = value
                Case "projectpath" : GLB_ProjectPath = value
                Case "pageid" : GLB_PageId = value
                Case "showerrors" : GLB_ShowErrorMsg = flag
                Case "showparams" : GLB_ShowParams = flag
                Case "processtype" : GLB_ProcessType = CInt(number)
                Case "mousewheeldirection" : GLB_MouseWheelDirection = CInt(number)
                Case "returnconvertedfilepath" : GLB_ReturnConvertedFilePath = value
                Case "returndatafilepath" : GLB_ReturnDataFilePath = value
                Case "logfilepath" : GLB_LogFilePath = value
                Case "sourceimagepath" : GLB_SourceImagePath = value
                Case "sourceimagepassword" : GLB_SourceImagePassword = value
                Case "sourceimagepagenumber" : GLB_SourceImagePageNumber = CInt(number)
                Case "sourceimagex" : GLB_SourceImageX = number
                Case "sourceimagey" : GLB_SourceImageY = number
                Case "sourceimagescale" : GLB_SourceImageScale = number
                Case "sourceimagerotation" : GLB_SourceImageRotation = number
                Case "sourceimagecropx" : GLB_SourceImageCropBox.X = CSng(number)
                Case "sourceimagecropy" : GLB_SourceImageCropBox.Y = CSng(number)
                Case "sourceimagecropwidth" : GLB_SourceImageCropBox.Width = CSng(number)
                Case "sourceimagecropheight" : GLB_SourceImageCropBox.Height = CSng(number)
                Case "paperwidth" : GLB_PaperWidth = number
                Case "paperheight" : GLB_PaperHeight = number
                Case "allusers" : GLB_AllUsers = flag
                Case "userdocumentsfolder" : GLB_UserDocumentsFolder = value
                Case "userappdatafolder" : GLB_UserAppDataFolder = value
                Case "inipath" : GLB_INIFilePath = value
                Case "dataguid" : GLB_DataGUID = value
                Case "tilesbasepath" : GLB_TilesBasePath = value
                Case "editingtileinfostring" : GLB_EditingTileInfoString = value
                Case "editingtiledpi" : GLB_TilesDPI(0) = CInt(number)
                Case "finaltiledpi" : GLB_TilesDPI(1) = CInt(number)
                Case "tilesize" : GLB_TileSize = CInt(number)
                Case "tilejpgquality" : GLB_TileJPGQuality = CInt(number)
                Case "tiledirection" : GLB_TileDirection = CInt(number)
                Case "scaleratiodecimal" : GLB_ScaleRatioDecimal = number
                Case "measurementscale" : GLB_MeasurementScale = CInt(number)
                Case "measurementdisplayformat" : GLB_MeasurementDisplayFormat = CInt(number)
                Case "measurementdisplayformatfraction" : GLB_MeasurementDisplayFormatFraction = CInt(number)
                Case "measurementdisplayformataccuracy" : GLB_MeasurementDisplayFormatAccuracy = CInt(number)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Shows the panels of the process type: converting an older project (3) shows only the
    ''' drawing with the progress panel below it; the others show the properties panel, the
    ''' zoom bar and the bottom bar.
    ''' </summary>
    Public Sub SetFormControlsForUsage(ByVal process_type As Integer)
        With FrmMain
            .PanelProperties.Visible = (process_type <> 3)
            .PanelZoomBar.Visible = (process_type <> 3)
            .PanelBottomBar.Visible = (process_type <> 3)
            .PanelProgress.Visible = (process_type = 3)
            If process_type = 3 Then
                .PanelProgress.Location = New Point(0, .ClientSize.Height - .PanelProgress.Height)
                .PanelProgress.Width = .ClientSize.Width
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets the page's tile folders under GLB_TilesBasePath (the page folder holding the tiles
    ''' data file, Editing, Final and Temp) and creates the missing ones. Returns "" or the error.
    ''' </summary>
    Public Function CreateTileFolders(ByVal page_id As String) As String
        GLB_TilesPagePath = Path.Combine(GLB_TilesBasePath, page_id)
        GLB_TilesPath(0) = Path.Combine(GLB_TilesPagePath, "Editing")
        GLB_TilesPath(1) = Path.Combine(GLB_TilesPagePath, "Final")
        GLB_TilesTempPath = Path.Combine(GLB_TilesPagePath, "Temp")
        For Each folder_path As String In {GLB_TilesPagePath, GLB_TilesPath(0), GLB_TilesPath(1), GLB_TilesTempPath}
            Dim ErrorMsg As String = CreateDirectory(folder_path)
            If ErrorMsg > "" Then Return "The tiles folder '" & folder_path & "' could not be created." & vbCrLf & ErrorMsg
        Next
        Return ""
    End Function

    'Shows the editing DPI with its description, such as "200 (Medium)".
    Public Sub SetEditingDPILabel()
        Dim dpi_item As DPIItem = GLB_DPI.FindValue(GLB_TilesDPI(0))
        FrmMain.LabelEditingResolution.Text = GLB_TilesDPI(0) & If(dpi_item.Value = GLB_TilesDPI(0), " (" & dpi_item.Description & ")", "")
    End Sub

End Module
