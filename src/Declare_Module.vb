Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdPrimaries

''' <summary>
''' Module members can be reached from anywhere in the project without qualification, and FrmMain's
''' handlers read and write these fields directly, so a value one handler sets is what the next
''' handler sees. Setting the application process name to "DEBUG" stops the auto-shutdown timer from
''' polling for that process.
''' </summary>
Public Module Declare_Module

    'Parameters from the parent program (SetGlobalVariables).
    Public GLB_AppProcessName As String = ""
    Public GLB_AppProcessHandle As Integer = 0
    Public GLB_AppResultsFilePath As String = ""
    Public GLB_ProjectPath As String = ""
    Public GLB_PageId As String = ""
    Public GLB_PageName As String = ""
    Public GLB_ShowErrorMsg As Boolean = False
    Public GLB_ShowParams As Boolean = False
    ''' <summary>
    ''' On OK, a value of 1 requires a scale ratio and allows the project data file to be written. A
    ''' value of 3 gives the drawing the full width with the progress panel below it, and any
    ''' negative value makes FormResize leave the layout unchanged.
    ''' </summary>
    Public GLB_ProcessType As Integer = 0
    ''' <summary>
    ''' This value is multiplied by the wheel delta. With 1, a negative delta divides the view size
    ''' by 1.2 and zooms in. With -1, the same wheel turn multiplies it by 1.2 and zooms out.
    ''' </summary>
    Public GLB_MouseWheelDirection As Integer = 1
    Public GLB_ReturnConvertedFilePath As String = ""
    ''' <summary>
    ''' OK reads this path. If it is empty, the project data file is not written, even for process
    ''' type 1.
    ''' </summary>
    Public GLB_ReturnDataFilePath As String = ""
    Public GLB_LogFilePath As String = ""
    Public GLB_SourceImagePath As String = ""
    Public GLB_SourceImagePassword As String = ""
    Public GLB_SourceImagePageNumber As Integer = 0
    Public GLB_SourceImageX As Double = 0
    Public GLB_SourceImageY As Double = 0
    Public GLB_SourceImageScale As Double = 0
    Public GLB_SourceImageRotation As Double = 0
    Public GLB_SourceImageWidth As Double = 0
    Public GLB_SourceImageHeight As Double = 0
    Public GLB_SourceImageCropBox As RectangleF
    Public GLB_PaperWidth As Double = 0
    Public GLB_PaperHeight As Double = 0
    Public GLB_AllUsers As Boolean = False
    Public GLB_UserDocumentsFolder As String = ""
    Public GLB_UserAppDataFolder As String = ""
    Public GLB_INIFilePath As String = ""
    Public GLB_DataGUID As String = ""
    Public GLB_TilesBasePath As String = ""
    Public GLB_EditingTileInfoString As String = ""
    Public GLB_TileSize As Integer = 0
    Public GLB_TileJPGQuality As Integer = 0
    Public GLB_TileDirection As Integer = 0
    Public GLB_ScaleRatioDecimal As Double = 0
    Public GLB_MeasurementScale As Integer = 0
    Public GLB_MeasurementDisplayFormat As Integer = 0
    Public GLB_MeasurementDisplayFormatFraction As Integer = 0
    Public GLB_MeasurementDisplayFormatAccuracy As Integer = 0

    'Paths made from the parameters.
    Public GLB_UserAppDataProgramFolder As String = ""
    Public GLB_UserDocumentsProgramFilesFolder As String = ""
    Public GLB_LibrariesPath As String = ""
    Public GLB_TilesPagePath As String = ""
    Public GLB_TilesTempPath As String = ""

    'Tiles: index 0 the editing tiles, index 1 the final export tiles.
    Public GLB_TilesPath() As String
    ''' <summary>
    ''' OK
    ''' </summary>
    Public GLB_TilesDPI() As Integer
    Public GLB_TilesRowCount() As Integer
    Public GLB_TilesColCount() As Integer
    ''' <summary>
    ''' The export DPI combo box uses its SelectedIndex directly as an index into Items, so the
    ''' combo entries must stay in the same order as this list.
    ''' </summary>
    Public GLB_DPI As New DPIList

    'Application state.
    Public GLB_AppCaption As String = ""
    ''' <summary>
    ''' This stays 0 until OK finishes every step, which sets 1, or Cancel is clicked, which sets
    ''' -1.
    ''' </summary>
    Public GLB_AppCloseType As Integer = 0
    ''' <summary>
    ''' While this is True, the margin text boxes skip parsing and message boxes when they lose
    ''' focus.
    ''' </summary>
    Public GLB_AppClosing As Boolean = False
    ''' <summary>
    ''' It is set by size-to-width, size-to-height, setting or resetting the angle, and an export
    ''' DPI change to a different value.
    ''' </summary>
    Public GLB_Modified As Boolean = False
    Public GLB_CancelMainFormResizeEvent As Boolean = False
    Public GLB_CheckboxChangedEventRedrawEnabled As Boolean = True
    Public GLB_StartupSetFormMaximized As Boolean = False
    Public GLB_EscPressed As Boolean = False
    ''' <summary>
    ''' The bound is the upper index, so this array has six slots, 0 to 5.
    ''' </summary>
    Public GLB_DisplayCheckBoxes(5) As CheckBox
    Public GLB_EmptyCursor As Cursor
    ''' <summary>
    ''' This is the upper limit for both the zoom-out button and the wheel zoom, while the lower
    ''' limit is the fixed 0.3 in those handlers. For example, 1800 × 1.2 = 2160 is cut back to
    ''' 2000.
    ''' </summary>
    Public GLB_MaxViewSize As Double = 2000.0
    Public GLB_LogWriterEnabled As Boolean = False

    'Drawing objects.
    Public GLB_PaperObject As vdRect
    Public GLB_PaperWorkAreaObject As vdRect
    ''' <summary>
    ''' The user moves, sizes and rotates this outline, and after each change the background insert
    ''' copies its insertion point (and, on angle changes, its rotation). The outline therefore
    ''' drives the image, not the other way round.
    ''' </summary>
    Public GLB_OutlineRect As vdRect
    Public GLB_BackgroundImageInsert As vdInsert
    Public GLB_BackgroundImageBlock As vdBlock
    ''' <summary>
    ''' Sizing to the page reads the width as x2 - x1 and the height as y2 - y1, so a reversed
    ''' corner pair would give a negative scale.
    ''' </summary>
    Public GLB_PageBoundary As RectDoubleType

    'Paper of a new page.
    Public GLB_PaperOrientation As PaperOrientationEnum = PaperOrientationEnum.PaperOrientationPortrait
    ''' <summary>
    ''' The margins are in inches. The horizontal entry writes one value to both left and right, and
    ''' the vertical entry to both top and bottom, each capped at a third of the paper width or
    ''' height.
    ''' </summary>
    Public GLB_PaperMarginLeft As Double = 0
    Public GLB_PaperMarginRight As Double = 0
    Public GLB_PaperMarginTop As Double = 0
    Public GLB_PaperMarginBottom As Double = 0
    ''' <summary>
    ''' This is taken from the preset combo text. When that gives 0, it comes from the custom text
    ''' box through Val instead, so non-numeric text stores 0.
    ''' </summary>
    Public GLB_ScaleRatioRight As Double = 0

    'PDF module.
    Public GLB_PDF As DebenuPDFLibrary64AX1811.PDFLibrary
    Public GLB_PDFRotateValue As Integer = 0
    Public GLB_PDFSecurityInfoResults() As String

    'Older project conversion.
    Public GLB_ConvertPageIds() As String
    Public GLB_ConvertFoldersCreated() As String
    Public GLB_ConvertFilesCreated() As String
    Public GLB_ConvertV4ProjectMeasurement As ProjectMeasurementType
    Public GLB_ConvertV4VersionInfo As V4VersionInfoType

    Public Enum PaperOrientationEnum As Integer
        PaperOrientationPortrait = 0
        PaperOrientationLandscape = 1
    End Enum

    Public Structure RectDoubleType
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
    End Structure

    ''' <summary>
    ''' Clear resets the name to an empty string and every number to 0.
    ''' </summary>
    Public Structure TileInfoType
        Dim FileName As String
        Dim FileSize As Integer
        Dim TileWidth As Integer
        Dim TileHeight As Integer

        Public Sub Clear()
            FileName = ""
            FileSize = 0
            TileWidth = 0
            TileHeight = 0
        End Sub
    End Structure

    'The contents of <PageId>_Tiles.dat (CreateTilesDataFile, ReadTilesDataFile).
    Public Structure BackgroundImageTilesInfoType
        Dim Version As Double
        Dim GUID As String
        Dim BaseName As String
        Dim EditingRowCount As Integer
        Dim EditingColCount As Integer
        Dim EditingTileDPI As Integer
        Dim SourceImagePath As String
        Dim SourceImagePageNumber As Integer
        Dim SourceImageScale As Double
        Dim SourceImageRotation As Double
        Dim SourceImageX As Double
        Dim SourceImageY As Double
        Dim SourceImageCropbox As RectangleF
        Dim TileSize As Integer
        Dim TileDirection As Integer
        Dim TileJPGQuality As Integer
        Dim FinalRowCount As Integer
        Dim FinalColCount As Integer
        Dim FinalTileDPI As Integer
        ''' <summary>
        ''' Clear leaves this as a one-element array (index 0), not an empty one, because ReDim
        ''' takes the upper bound.
        ''' </summary>
        Dim EditingTileFileInfo() As TileInfoType

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes a
        ''' flag. New(False) and a default instance leave the strings and the tile array as Nothing,
        ''' while New(True) gives empty strings and a one-element array.
        ''' </summary>
        Public Sub New(ByVal clear_values As Boolean)
            If clear_values Then Clear()
        End Sub

        Public Sub Clear()
            Version = 0
            GUID = ""
            BaseName = ""
            EditingRowCount = 0
            EditingColCount = 0
            EditingTileDPI = 0
            SourceImagePath = ""
            SourceImagePageNumber = 0
            SourceImageScale = 0
            SourceImageRotation = 0
            SourceImageX = 0
            SourceImageY = 0
            SourceImageCropbox = RectangleF.Empty
            TileSize = 0
            TileDirection = 0
            TileJPGQuality = 0
            FinalRowCount = 0
            FinalColCount = 0
            FinalTileDPI = 0
            ReDim EditingTileFileInfo(0)
        End Sub
    End Structure

    'Measurement settings of an older (V4) project (PROJECTINFOPROPERTIES).
    Public Structure ProjectMeasurementType
        Dim MeasurementScale As Integer
        Dim ScaleRatio() As Double
        Dim DefaultMeasurementDisplayFormat() As Integer
        Dim DefaultMeasurementDisplayFormatFraction As Integer
        Dim DefaultMeasurementDisplayFormatAccuracy() As Integer
        Dim DefaultSymbolListNoMeasurementFormat() As Integer
        Dim DefaultSymbolListSmallMeasurementFormat() As Integer
        Dim DefaultSymbolListLargeMeasurementFormat() As Integer
        Dim DefaultSymbolListMeasurementFormatFraction As Integer

        ''' <summary>
        ''' The argument is never read, so any call allocates each array with two elements, 0 and 1.
        ''' A default instance leaves these arrays as Nothing.
        ''' </summary>
        Public Sub New(ByVal allocate As Boolean)
            ReDim ScaleRatio(1)
            ReDim DefaultMeasurementDisplayFormat(1)
            ReDim DefaultMeasurementDisplayFormatAccuracy(1)
            ReDim DefaultSymbolListNoMeasurementFormat(1)
            ReDim DefaultSymbolListSmallMeasurementFormat(1)
            ReDim DefaultSymbolListLargeMeasurementFormat(1)
        End Sub
    End Structure

    'Version and owner settings of an older (V4) project (VERSIONINFOPROPERTIES).
    Public Structure V4VersionInfoType
        Dim FileVersion As Double
        Dim DesignPlatform As Integer
        Dim EditLockLevel As Integer
        Dim PrintLockLevel As Integer
        Dim ExportLockLevel As Integer
        Dim OwnerName As String
        Dim OwnerCompany As String
        Dim OwnerAddress1 As String
        Dim OwnerAddress2 As String
        Dim OwnerAddress3 As String
        Dim OwnerAddress4 As String
        Dim OwnerPhone As String
        Dim OwnerEMail As String
        Dim OwnerWEB As String
        Dim OwnerNote As String
        Dim CreateName As String
        Dim CreateTime As String
        Dim CreateDate As String
        Dim ModifyNames As String
        Dim ModifyTimes As String
        Dim ModifyDates As String
        Dim AccessPassword() As String
        Dim FlagBits As Integer
        Dim ExtraString1 As String
        Dim ExtraString2 As String
        Dim ExtraLong1 As Integer
        Dim ExtraLong2 As Integer
        Dim ExtraDouble1 As Double
        Dim ExtraDouble2 As Double
        Dim InventoryIndexString As String
        Dim InventoryQuantityString As String

        ''' <summary>
        ''' The argument is never read. AccessPassword gets five elements (0 to 4) and the two
        ''' inventory strings become empty, while the other strings stay Nothing.
        ''' </summary>
        Public Sub New(ByVal allocate As Boolean)
            ReDim AccessPassword(4)
            InventoryIndexString = ""
            InventoryQuantityString = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Every field is a String, including the file size, page count and dates.
    ''' </summary>
    Public Structure PDFFileInfo
        Dim FileName As String
        Dim FileSize As String
        Dim Author As String
        Dim Title As String
        Dim Subject As String
        Dim Keywords As String
        Dim Creator As String
        Dim Producer As String
        Dim CreationDate As String
        Dim ModificationDate As String
        Dim PDFVersion As String
        Dim PageCount As String
        Dim DocumentId As String
        Dim SecurityMethod As String
        Dim UserPassword As String
        Dim OwnerPassword As String
        Dim SuppliedPassword As String
        Dim Printing As String
        Dim ChangingTheDocument As String
        Dim ContentCopyAndExtraction As String
        Dim ContentAccessibility As String
        Dim UsageRights As String
    End Structure

    Public Class DPIItem
        Public Value As Integer
        Public Description As String
        ''' <summary>
        ''' This is the item's position in DPIList.Items, fixed when it is added, and it is the same
        ''' number FindIndex takes.
        ''' </summary>
        Public Index As Integer
    End Class

    'The DPI choices, in ascending order (Main fills it).
    Public Class DPIList
        ''' <summary>
        ''' The list starts as a zero-length array rather than Nothing, so Length is 0 and a For
        ''' Each over an empty list runs no iterations.
        ''' </summary>
        Public Items(-1) As DPIItem

        Public Sub AddItem(ByVal value As Integer, ByVal description As String)
            ' Each call grows the array by one and keeps the existing items, so adding to an empty
            ' list fills Items(0).
            ReDim Preserve Items(Items.Length)
            ' The third item added, for example, gets Index 2.
            Items(Items.Length - 1) = New DPIItem With {.Value = value, .Description = description, .Index = Items.Length - 1}
        End Sub

        'The item of that DPI value or, for a value not in the list, the nearest one.
        Public Function FindValue(ByVal value As Integer) As DPIItem
            Dim nearest As DPIItem = Nothing
            For Each itm As DPIItem In Items
                ' The strict < keeps the earlier item on a tie, so in an ascending list the lower
                ' value wins. With 72, 150 and 300 in the list, a value of 111 is 39 away from
                ' both 72 and 150, and 72 is returned. An exact match has a difference of 0 and
                ' always wins.
                If nearest Is Nothing OrElse Math.Abs(itm.Value - value) < Math.Abs(nearest.Value - value) Then nearest = itm
            Next
            ' If the list has no items, this returns Nothing.
            Return nearest
        End Function

        Public Function FindIndex(ByVal index As Integer) As DPIItem
            ' There is no range check, so an index outside 0 to Items.Length - 1 raises
            ' IndexOutOfRangeException.
            Return Items(index)
        End Function
    End Class

End Module
