' Converts an open V4 drawing project into a per-page layout, working in place in FrmMain's active
' document, and saves it; in a counting mode it only totals the progress steps a conversion would
' take. ConvertProject drives it: FixVDImages repairs image definitions, and the V4 measurement
' and version properties are read into globals. ConvertProjectPages then walks six categories. For
' each old paper rect it creates a new page with its own layers, moves the objects on and around
' that paper to the origin, and turns background images into JPEG tile sets through
' CreateTilesFromImage. Afterwards ConvertMultiLineTextboxes gives linked multi-line text boxes
' new hexadecimal ids from the GLB_UniqueID counter, the version info is rewritten, the document
' is saved, and a small text data file reports the outcome. Page ids, tile paths and DPI, and the
' lists of created files and folders all travel through module and Declare_Module globals, so
' these steps rely on running in this order.
Imports System.IO
Imports RenneVan.Declare_Module
Imports VectorDraw.Geometry
Imports VectorDraw.Professional

Module ConvertProjectModule

    ''' <summary>
    ''' Counter behind GetUniqueID. Nothing in this module resets it, so ids keep rising across
    ''' every text box converted in the process, starting at 1 when the field starts at its default
    ''' 0.
    ''' </summary>
    Public GLB_UniqueID As Integer

    ''' <summary>
    ''' Kinds of multi-line text box parts. IsObjectPartOfTextBox returns them and
    ''' GetTextBoxObjectFromId takes them; 0 stands for an object that is not part of a text box.
    ''' </summary>
    Public Const MLTB_primary As Integer = 1
    Public Const MLTB_secondary As Integer = 2
    Public Const MLTB_boundary As Integer = 3
    Public Const MLTB_background As Integer = 4

    ''' <summary>
    ''' 1-based field positions inside the Chr(127)-delimited URL of each text box part. Code that
    ''' splits the URL into a 0-based array subtracts 1, while the GetStringPart and SetStringPart
    ''' helpers take the positions unchanged. Field 1 is always the part tag. Secondary, boundary
    ''' and background parts all keep the owning primary's id at position 2, which is why the three
    ''' "_primaryid" constants share the value 2.
    ''' </summary>
    Public Const MLTBURL_textboxtype As Integer = 1
    Public Const MLTBURL_Primary_boundaryid As Integer = 2
    Public Const MLTBURL_Primary_verticaljustify As Integer = 3
    Public Const MLTBURL_Primary_textstring As Integer = 4
    Public Const MLTBURL_Primary_formattedtextstring As Integer = 5
    Public Const MLTBURL_Primary_secondaryids As Integer = 6
    Public Const MLTBURL_Primary_backgroundid As Integer = 7
    Public Const MLTBURL_Primary_id As Integer = 8
    Public Const MLTBURL_Primary_extra1 As Integer = 9
    Public Const MLTBURL_Primary_extra2 As Integer = 10
    Public Const MLTBURL_Primary_extra3 As Integer = 11
    Public Const MLTBURL_Primary_extra4 As Integer = 12
    Public Const MLTBURL_Primary_extra5 As Integer = 13
    Public Const MLTBURL_Primary_extra6 As Integer = 14
    Public Const MLTBURL_Secondary_primaryid As Integer = 2
    Public Const MLTBURL_Secondary_id As Integer = 3
    Public Const MLTBURL_Boundary_primaryid As Integer = 2
    Public Const MLTBURL_Boundary_backgroundid As Integer = 3
    Public Const MLTBURL_Boundary_id As Integer = 4
    Public Const MLTBURL_Background_primaryid As Integer = 2
    Public Const MLTBURL_Background_boundaryid As Integer = 3
    Public Const MLTBURL_Background_transparency As Integer = 4
    Public Const MLTBURL_Background_id As Integer = 5

    ''' <summary>
    ''' Indexes into V4_PageInformationType.PaperMargins, which its constructor sizes to 0..3.
    ''' </summary>
    Public Const MARGINPOSITION_top As Integer = 0
    Public Const MARGINPOSITION_bottom As Integer = 1
    Public Const MARGINPOSITION_left As Integer = 2
    Public Const MARGINPOSITION_right As Integer = 3

    ''' <summary>
    ''' Ruler kinds for GetDefaultRulerURLString. Only RULERTYPE_page picks the page ruler string;
    ''' every other value, RULERTYPE_none included, gets the second string. CreateCategoryPage
    ''' stores RULERTYPE_floorplan as each new page's ruler type.
    ''' </summary>
    Public Const RULERTYPE_none As Integer = -1
    Public Const RULERTYPE_page As Integer = 0
    Public Const RULERTYPE_floorplan As Integer = 1

    Public Const EMPTYAREA_left As Integer = 1
    Public Const EMPTYAREA_right As Integer = 2
    Public Const EMPTYAREA_top As Integer = 3
    Public Const EMPTYAREA_bottom As Integer = 4

    ''' <summary>
    ''' Modes passed down from ConvertProject. In getsteps mode the code only counts the progress
    ''' steps a conversion would take and saves nothing. In convert mode it does the work and drives
    ''' the progress bar. The count taken for each page equals the number of selection passes
    ''' convert runs for it, and each convert pass advances the bar by exactly one, so the two
    ''' totals agree.
    ''' </summary>
    Public Const CONVERTPROCESS_getsteps As Integer = 1
    Public Const CONVERTPROCESS_convert As Integer = 2

    ''' <summary>
    ''' Page setup read from a V4 category property rect by ReadPageInfoProperties. Build it with
    ''' New(True); the argument's value is ignored. The parameterless structure default leaves
    ''' PaperMargins as Nothing, and ConvertProjectPages indexes that array by the MARGINPOSITION
    ''' constants.
    ''' </summary>
    Public Structure V4_PageInformationType
        Public TotalColumns As Integer
        Public TotalRows As Integer
        Public PrinterName As String
        Public PrinterPort As String
        Public PrinterPaperBinIndex As Integer
        Public PrinterPaperBinName As String
        Public PaperOrientation As Integer
        Public PaperIndex As Integer
        Public PaperName As String
        Public PaperWidth As Single
        Public PaperHeight As Single
        Public PaperMargins() As Single
        Public PaperMinMarginX As Single
        Public PaperMinMarginY As Single
        Public PrintPageSelectionBits As Integer
        Public ExportPageSelectionBits As Integer

        Public Sub New(ByVal initialize As Boolean)
            ReDim Me.PaperMargins(3)
        End Sub
    End Structure

    ''' <summary>
    ''' Paper settings handed to CreateCategoryPage. Width and height are stored unrotated, and
    ''' Orientation 2 tells GetPaperOrientedSize to swap them. New(True) zeroes every number and
    ''' sets Name to an empty string rather than Nothing, whatever the argument.
    ''' </summary>
    Public Structure CategoryPagePaperInformationType
        Public Name As String
        Public Index As Integer
        Public width As Single
        Public height As Single
        Public Orientation As Integer
        Public MarginLeft As Single
        Public MarginRight As Single
        Public MarginTop As Single
        Public MarginBottom As Single

        Public Sub New(ByVal initialize As Boolean)
            Name = ""
            Index = 0
            width = 0.0
            height = 0.0
            Orientation = 0
            MarginLeft = 0.0
            MarginRight = 0.0
            MarginTop = 0.0
            MarginBottom = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Printer setup written onto each new page by SetCategoryPagePrinterInfo. CreateCategoryPage
    ''' only ever passes a fresh New(True) instance, so new pages start with empty printer and paper
    ''' names and zero sizes and margins.
    ''' </summary>
    Public Structure CategoryPagePrinterInformationType
        Public PrinterName As String
        Public PrinterPort As String
        Public PrinterPaperBinIndex As Integer
        Public PrinterPaperBinName As String
        Public PaperOrientation As Integer
        Public PaperIndex As Integer
        Public PaperName As String
        Public PaperWidth As Single
        Public PaperHeight As Single
        Public PaperMarginLeft As Single
        Public PaperMarginRight As Single
        Public PaperMarginTop As Single
        Public PaperMarginBottom As Single
        Public PaperMinMarginX As Single
        Public PaperMinMarginY As Single

        Public Sub New(ByVal initialize As Boolean)
            PrinterName = ""
            PrinterPort = ""
            PrinterPaperBinIndex = 0
            PrinterPaperBinName = ""
            PaperOrientation = 0
            PaperIndex = 0
            PaperName = ""
            PaperWidth = 0.0
            PaperHeight = 0.0
            PaperMarginLeft = 0.0
            PaperMarginRight = 0.0
            PaperMarginTop = 0.0
            PaperMarginBottom = 0.0
            PaperMinMarginX = 0.0
            PaperMinMarginY = 0.0
        End Sub
    End Structure

    ''' <summary>
    ''' Describes one converted category page. No constructor allocates ScaleRatio, so whoever fills
    ''' this structure must size that array before indexing it.
    ''' </summary>
    Public Structure CategoryPageInformationType
        Public PageID As String
        Public PageName As String
        Public ScaleRatio() As Integer
        Public ScaleRatioDecimal As Double
        Public PageObject As vdPrimaries.vdFigure
    End Structure

    ''' <summary>
    ''' Classifies an entity URL by its leading text box tag, ignoring case and surrounding blanks.
    ''' Strings under 15 characters return 0 before any Substring call, which keeps Substring(0, 15)
    ''' in range; Left copes with the 17 and 18 character tags on shorter input. Only the prefix is
    ''' tested. A URL that starts with 'TEXTBOX PRIMARY' followed by Chr(127) and more fields
    ''' returns MLTB_primary, and so does one starting 'Textbox primary', once upper-cased.
    ''' </summary>
    Public Function IsObjectPartOfTextBox(ByVal temp_url As String) As Integer
        temp_url = temp_url.ToUpper.Trim
        If temp_url.Length < 15 Then
            Return 0
        ElseIf temp_url.Substring(0, 15) = "TEXTBOX PRIMARY" Then
            Return MLTB_primary
        ElseIf Left(temp_url, 17) = "TEXTBOX SECONDARY" Then
            Return MLTB_secondary
        ElseIf temp_url.Substring(0, 15) = "TEXTBOX BOUNDRY" Then
            Return MLTB_boundary
        ElseIf Left(temp_url, 18) = "TEXTBOX BACKGROUND" Then
            Return MLTB_background
        End If
        Return 0
    End Function

    '=======================================================================================
    'This will convert each multi-line textbox found in the project and give its objects
    'new unique IDs.
    '
    '   - 'TEXTBOX PRIMARY' vdtext.urls
    '       Fields delimited by Chr(127):
    '           1) Textbox type (TEXTBOX PRIMARY, TEXTBOX SECONDARY, etc.)
    '           2) Boundary rect Id
    '           3) Vertical Justification
    '           4) Text string
    '           5) Formated text string
    '           6) Secondary entity Ids (delimitied by commas)
    '           7) Background rect Id
    '           8) Unique ID
    '           9-14) Reserved for future options
    '
    '   - 'TEXTBOX SECONDARY' vdtext.urls
    '       Textbox type, primary textbox id, unique id
    '
    '   - 'TEXTBOX BOUNDRY' vdrect.urls
    '       Textbox type, primary textbox id, background id, unique id
    '
    '   - 'TEXTBOX BACKGROUND' vdrect.urls
    '       Textbox type, primary textbox id, boundary id, transparency, unique id
    '
    Public Function ConvertMultiLineTextboxes() As String
        ' Scans the active layout's top-level entities once. For each primary text it looks up the
        ' boundary rect, the background rect and the secondaries by the primary's stored id, then
        ' renumbers the whole group through UpdateTextBoxObjectIds. The lookups use the old id, so
        ' they must all happen before the update rewrites the URLs.
        Call WriteToLog("ConvertMultiLineTextboxes")

        Dim secondary_index As Integer
        Dim text_str As String = ""

        Dim counter As Integer = 0
        Dim primary_secondaryids As String

        Dim primary_uniqueid As String
        Dim vdmtext_primary As vdFigures.vdText = Nothing
        Dim vdmrect_boundary As vdFigures.vdRect = Nothing
        Dim vdmrect_background As vdFigures.vdRect = Nothing
        ' Starts as a one-slot array, so the cleanup loop below has a valid bound even when no
        ' primary is found. GetSecondaryTextboxes replaces it with an array whose slot 0 is
        ' Nothing and whose matches start at index 1.
        Dim vdmtext_secondary(0) As vdFigures.vdText

        ' Primaries are found among top-level layout entities only. The helper lookups below
        ' instead run a filtered selection on the control's active document.
        Dim entities As vdCollections.vdEntities = FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities
        For counter = 0 To entities.Count - 1
            If (IsObjectPartOfTextBox(entities(counter).URL) = MLTB_primary) Then
                vdmtext_primary = entities(counter)

                ' The primary's own id, at field 8, is the key that its boundary, background and
                ' secondaries carry in their field 2.
                primary_uniqueid = GetStringPartFromStringByPosition(vdmtext_primary.URL, MLTBURL_Primary_id, ChrW(127))
                primary_secondaryids = GetStringPartFromStringByPosition(vdmtext_primary.URL, MLTBURL_Primary_secondaryids, ChrW(127))

                vdmrect_boundary = GetTextBoxObjectFromId(FrmMain.VDMain.BaseControl, primary_uniqueid, MLTB_boundary)
                vdmrect_background = GetTextBoxObjectFromId(FrmMain.VDMain.BaseControl, primary_uniqueid, MLTB_background)
                ' An empty result has upper bound 0, which UpdateTextBoxObjectIds treats as a text
                ' box with no secondaries.
                vdmtext_secondary = GetSecondaryTextboxes(FrmMain.VDMain.BaseControl, primary_uniqueid)

                ' A text box whose boundary or background rect is missing keeps its ids.
                If (vdmrect_boundary IsNot Nothing) And (vdmrect_background IsNot Nothing) Then
                    ' Example: with GLB_UniqueID at 10 and two secondaries, the primary becomes
                    ' 'B', the boundary 'C', the background 'D' and the secondaries 'E' and 'F'.
                    Call UpdateTextBoxObjectIds(vdmtext_primary, vdmrect_boundary, vdmrect_background, vdmtext_secondary)
                End If
            End If
        Next counter
        entities = Nothing

        vdmtext_primary = Nothing
        vdmrect_boundary = Nothing
        vdmrect_background = Nothing

        ' Clears only the last group's secondary references; the arrays of earlier groups were
        ' already replaced by later lookups.
        For secondary_index = 0 To vdmtext_secondary.GetUpperBound(0)
            vdmtext_secondary(secondary_index) = Nothing
        Next secondary_index

        ' Returns the empty text_str. ConvertProject treats an empty result as success and goes on
        ' to save.
        Return text_str
    End Function

    ''' <summary>
    ''' Collects every VDTEXT whose URL's first field is exactly 'TEXTBOX SECONDARY' and whose
    ''' second field equals primary_id. The id is trimmed and upper-cased while URL fields are
    ''' compared as stored; this matches ids made by Hex, since Hex emits upper-case digits (255
    ''' gives 'FF'). Slot 0 of the result is always Nothing and matches fill index 1 upward in
    ''' selection order, so no match yields a one-slot array with upper bound 0.
    ''' </summary>
    Public Function GetSecondaryTextboxes(ByRef vd_pro As VectorDraw.Professional.Control.VectorDrawBaseControl, primary_id As String) As vdFigures.vdText()
        Dim url_array() As String
        Dim counter As Integer = 0
        Dim ret_vdmtexts(0) As vdFigures.vdText

        primary_id = Trim(UCase(primary_id))
        Using filter_object As New vdObjects.vdFilterObject
            ' The VDTEXT filter keeps rects and other figures out of the selection, so only text
            ' URLs are split below.
            filter_object.Types.AddItem("VDTEXT")

            Using temp_selection_set As New vdCollections.vdSelection("temp")
                temp_selection_set.SetUnRegisterDocument(vd_pro.ActiveDocument)
                temp_selection_set.FilterSelect(filter_object)

                With temp_selection_set
                    For counter = 0 To .Count - 1
                        url_array = Split((temp_selection_set(counter).URL), ChrW(127))

                        ' A URL without Chr(127) splits into a single element. Requiring at least
                        ' two elements keeps index 1 in range for the primary id test.
                        If UBound(url_array) > 0 Then
                            If (url_array(MLTBURL_textboxtype - 1) = "TEXTBOX SECONDARY") Then
                                If (url_array(MLTBURL_Secondary_primaryid - 1) = primary_id) Then
                                    ' Grows the array by one for each match. Count equals the old
                                    ' upper bound plus one, so the new last index is the old
                                    ' Count.
                                    ReDim Preserve ret_vdmtexts(ret_vdmtexts.Count)
                                    ret_vdmtexts(ret_vdmtexts.GetUpperBound(0)) = temp_selection_set(counter)
                                End If
                            End If
                        End If
                    Next counter
                End With
            End Using
        End Using

        Return ret_vdmtexts
    End Function

    ''' <summary>
    ''' Returns the first figure of the requested part kind tied to id, or Nothing if none matches.
    ''' For primary and secondary parts the id is compared with the part's own id field (positions 8
    ''' and 3). For boundary and background it is compared with position 2, the owning primary's id,
    ''' so callers pass the primary id to find a group's rects. The id is trimmed but not
    ''' upper-cased, and URL fields are compared exactly, case included.
    ''' </summary>
    Public Function GetTextBoxObjectFromId(ByRef vd_pro As VectorDraw.Professional.Control.VectorDrawBaseControl, ByVal id As String, ByVal textobject_type As Integer) As vdPrimaries.vdFigure
        Dim counter As Integer
        Dim url_array() As String

        id = Trim(id)

        Using filter_object As New vdObjects.vdFilterObject
            ' `textobject_type = MLTB_primary = True` evaluates the comparison first and then
            ' compares the resulting Boolean with True, so it tests the same thing as the
            ' comparison alone. Types 1 and 2 select texts; types 3 and 4 select rects.
            If (textobject_type = MLTB_primary = True) Or (textobject_type = MLTB_secondary) Then
                filter_object.Types.AddItem("VDTEXT")
            ElseIf (textobject_type = MLTB_boundary = True) Or (textobject_type = MLTB_background) Then
                filter_object.Types.AddItem("VDRECT")
            End If

            Using temp_selection_set As New vdCollections.vdSelection("temp")
                temp_selection_set.SetUnRegisterDocument(vd_pro.ActiveDocument)
                temp_selection_set.FilterSelect(filter_object)

                With temp_selection_set
                    For counter = 0 To .Count - 1
                        url_array = Split((temp_selection_set(counter).URL), ChrW(127))

                        ' At least two fields are required before any field is read. Primary URLs
                        ' are expected to carry eight or more fields and secondary URLs three,
                        ' since their id tests read indexes 7 and 2.
                        If UBound(url_array) > 0 Then
                            If (textobject_type = MLTB_primary = True) Then
                                If (url_array(MLTBURL_textboxtype - 1) = "TEXTBOX PRIMARY") Then
                                    If (url_array(MLTBURL_Primary_id - 1) = id) Then
                                        Return temp_selection_set(counter)
                                    End If
                                End If
                            ElseIf (textobject_type = MLTB_secondary = True) Then
                                If (url_array(MLTBURL_textboxtype - 1) = "TEXTBOX SECONDARY") Then
                                    If (url_array(MLTBURL_Secondary_id - 1) = id) Then
                                        Return temp_selection_set(counter)
                                    End If
                                End If
                            Else
                                ' Boundary and background parts share position 2 for the primary
                                ' id, so one test serves both before the tag decides which kind is
                                ' wanted. Example: a rect whose URL starts 'TEXTBOX BACKGROUND',
                                ' 'B' is returned for id 'B' with MLTB_background.
                                If (url_array(MLTBURL_Boundary_primaryid - 1) = id) Then
                                    If (textobject_type = MLTB_boundary) Then
                                        If (url_array(MLTBURL_textboxtype - 1) = "TEXTBOX BOUNDRY") Then
                                            Return temp_selection_set(counter)
                                        End If
                                    ElseIf (textobject_type = MLTB_background) Then
                                        If (url_array(MLTBURL_textboxtype - 1) = "TEXTBOX BACKGROUND") Then
                                            Return temp_selection_set(counter)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next counter
                End With
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Draws new ids from GetUniqueID in a fixed order (primary, boundary, background, then
    ''' secondaries from index 1 upward) and formats each in hexadecimal. It then writes them into
    ''' every cross-reference: the primary's own, boundary, background and comma-joined secondary
    ''' fields; each rect's primary, sibling and own fields; and each secondary's URL. The arrays
    ''' follow GetSecondaryTextboxes' layout, so slot 0 is skipped throughout. The primary's other
    ''' fields, such as its text strings and justification, are left as they were.
    ''' </summary>
    Public Sub UpdateTextBoxObjectIds(ByRef vdtext_primary As vdFigures.vdText, ByRef vdrect_boundary As vdFigures.vdRect, ByRef vdrect_background As vdFigures.vdRect, ByRef vdobjects_secondary() As vdFigures.vdText)
        Dim secondary_counter As Integer
        Dim primary_uniqueid As String = ""
        Dim str_primary As String = ""
        Dim boundary_uniqueid As String = ""
        Dim boundary_str As String = ""
        Dim background_uniqueid As String = ""
        Dim background_str As String = ""
        Dim secondary_uniqueid() As String = {""}
        Dim secondary_str As String = ""

        str_primary = vdtext_primary.URL
        primary_uniqueid = Hex(GetUniqueID)

        boundary_str = vdrect_boundary.URL
        boundary_uniqueid = Hex(GetUniqueID)

        background_str = vdrect_background.URL
        background_uniqueid = Hex(GetUniqueID)

        ' Gives the id array the same bounds as the secondary array so one counter indexes both;
        ' slot 0 stays empty to mirror the unused slot 0 of vdobjects_secondary.
        ReDim secondary_uniqueid(vdobjects_secondary.GetUpperBound(0))

        For secondary_counter = 1 To secondary_uniqueid.GetUpperBound(0)
            secondary_uniqueid(secondary_counter) = Hex(GetUniqueID)
        Next secondary_counter

        ' Joins from index 1 for Count - 1 items, leaving out the empty slot 0. With secondaries
        ' 'E' and 'F' this gives 'E,F'. With no secondaries the upper bound is 0, the count is 0,
        ' and the field becomes an empty string.
        secondary_str = String.Join(",", secondary_uniqueid, 1, secondary_uniqueid.Count - 1)

        ' Each call replaces one 1-based field of str_primary, which is then written back to the
        ' URL. The four edits touch different positions, so their order does not matter.
        SetStringPartInStringByPositionProcedure(str_primary, MLTBURL_Primary_id, primary_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(str_primary, MLTBURL_Primary_boundaryid, boundary_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(str_primary, MLTBURL_Primary_backgroundid, background_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(str_primary, MLTBURL_Primary_secondaryids, secondary_str, ChrW(127))

        vdtext_primary.URL = str_primary
        vdtext_primary.Update()

        SetStringPartInStringByPositionProcedure(background_str, MLTBURL_Background_primaryid, primary_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(background_str, MLTBURL_Background_boundaryid, boundary_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(background_str, MLTBURL_Background_id, background_uniqueid, ChrW(127))

        vdrect_background.URL = background_str
        vdrect_background.Update()

        SetStringPartInStringByPositionProcedure(boundary_str, MLTBURL_Boundary_primaryid, primary_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(boundary_str, MLTBURL_Boundary_backgroundid, background_uniqueid, ChrW(127))
        SetStringPartInStringByPositionProcedure(boundary_str, MLTBURL_Boundary_id, boundary_uniqueid, ChrW(127))

        vdrect_boundary.URL = boundary_str
        vdrect_boundary.Update()

        For secondary_counter = 1 To vdobjects_secondary.GetUpperBound(0)
            ' Secondary URLs are rebuilt from scratch as exactly three fields: the tag, the new
            ' primary id and the new own id.
            vdobjects_secondary(secondary_counter).URL = "TEXTBOX SECONDARY" & ChrW(127) & primary_uniqueid & ChrW(127) & secondary_uniqueid(secondary_counter)
            vdobjects_secondary(secondary_counter).Update()
        Next secondary_counter
    End Sub

    ''' <summary>
    ''' Pre-increments the module counter and returns the new value. The first call after start
    ''' returns 1, and each later call returns one more than the last; callers render the number
    ''' with Hex.
    ''' </summary>
    Public Function GetUniqueID() As Integer
        GLB_UniqueID = GLB_UniqueID + 1
        Return GLB_UniqueID
    End Function

    ''' <summary>
    ''' Runs a whole conversion, or only the step count, on the document already open in FrmMain.
    ''' Every path that does not throw ends by writing the data file at GLB_ReturnDataFilePath. The
    ''' result is -1 on failure, the total number of progress steps in getsteps mode, and 0 after a
    ''' successful convert. ret_errorstring receives the same message that goes into the data file;
    ''' a non-empty message with a non-negative result is a warning.
    ''' </summary>
    Public Function ConvertProject(ByVal project_path As String, ByRef ret_errorstring As String, ByVal convertprocess_type As Integer) As Integer
        Dim ret_bool As Boolean = False
        Dim ret_string As String = ""
        Dim ret_int As Integer = 0
        Dim temp_str As String = ""
        Dim errlevel As Integer = 0
        Dim filecount As Integer = 0

        Call WriteToLog("Project loaded successfully")
        Call WriteToLog("      - Version: " & GetProjectVersion())

        ' FixVDImages returns an Object, and a negative value means it failed. In convert mode it
        ' also gives images that lack a definition an empty one, before any page work touches
        ' them.
        errlevel = FixVDImages(convertprocess_type)
        If (errlevel < 0) Then
            ret_string = "Error with images."
            GoTo end_it
        End If

        ' Both reads fill globals used later. The measurement scale ratio feeds
        ' CreateCategoryPage, and the inventory strings are written back by
        ' WriteProjectVersionInfo, so both reads must come before the page conversion and before
        ' saving.
        Call ReadV4ProjectMeasurementInfoProperties(GLB_ConvertV4ProjectMeasurement)

        Call ReadV4ProjectVersionInfoProperties(GLB_ConvertV4VersionInfo)

        ' A negative result aborts, and temp_str may hold a more specific message, such as a tile
        ' folder error. A non-negative result is added to filecount, which matters only as the
        ' step count in getsteps mode.
        errlevel = ConvertProjectPages(FrmMain.VDMain.BaseControl, convertprocess_type, temp_str)
        If (errlevel < 0) Then
            ret_string = "No pages were found in the project."
            ' `temp_str > ""` is true for any non-empty string, so a specific message replaces the
            ' generic one.
            If (temp_str > "") Then ret_string = temp_str
            ret_int = -1
            GoTo end_it
        Else
            filecount = filecount + errlevel
            If (convertprocess_type <> CONVERTPROCESS_getsteps) Then
                ' Text boxes are renumbered only in convert mode, after pages are converted. An
                ' empty result leads to writing the version info, purging the document's image
                ' collection and saving under GLB_ReturnConvertedFilePath in 'VD5x1' format.
                ret_string = ConvertMultiLineTextboxes().Trim
                If (ret_string <= "") Then
                    ' The 1.3 logged here is the same value that WriteProjectVersionInfo stores in
                    ' FILEVERSION.
                    Call WriteToLog("WriteProjectVersionInfo: " & 1.3)

                    Call WriteProjectVersionInfo()

                    Call WriteToLog("Save project: " & GLB_ReturnConvertedFilePath)

                    ' Purging comes after the page pass, which marks background image entities
                    ' deleted once they have been turned into tiles.
                    FrmMain.VDMain.BaseControl.ActiveDocument.Images.Purge()
                    ret_bool = FrmMain.VDMain.BaseControl.ActiveDocument.SaveAs(GLB_ReturnConvertedFilePath, Nothing, "VD5x1")
                    Call WriteToLog("      - Result: " & ret_bool)
                    If (ret_bool = False) Then
                        ret_string = "Error saving the converted project file '" & GLB_ReturnConvertedFilePath & "'."
                    ElseIf (convertprocess_type = CONVERTPROCESS_convert) Then
                        Call Wait(2000)
                    End If
                End If
            End If
        End If
end_it:
        ' Any message without an explicit error code turns the result into -1, so a FixVDImages
        ' failure and a failed save both return -1 even though ret_int was still 0. This test runs
        ' before temp_str is copied in below. A warning that comes back from ConvertProjectPages
        ' alone, such as the background image reload notice, therefore leaves the result at 0 and
        ' is reported only as text.
        If (ret_string <> "" And ret_int > -1) Then
            ret_int = -1
        End If

        Call WriteToLog("Return value: " & ret_int)

        If (ret_string = "" And temp_str > "") Then
            ret_string = temp_str
        End If

        Call WriteToLog("Return message: " & ret_string)

        ' In getsteps mode a successful run reports the step total in place of 0. Example: six
        ' categories with one page each and no empty strips give 6 × 2 = 12 steps.
        If (convertprocess_type = CONVERTPROCESS_getsteps AndAlso ret_int > -1) Then
            ret_int = filecount
        End If

        ret_errorstring = ret_string

        Call WriteToLog("CreateNewProjectConversionDataFile: " & ret_string)
        ' The data file receives the final code and message plus the lists of files and folders
        ' created during the run.
        ret_string = CreateNewProjectConversionDataFile(GLB_ReturnDataFilePath, ret_int, ret_string, GLB_ConvertFilesCreated, GLB_ConvertFoldersCreated)

        Return ret_int
    End Function

    'Converts the pages of every category in the project.
    'Returns -1 if an error occurs.
    Function ConvertProjectPages(ByRef vd_pro As VectorDraw.Professional.Control.VectorDrawBaseControl, ByVal convertprocess_type As Integer, ByRef ret_errstring As String) As Integer
        ' For each of six categories, finds the V4 paper rects, freezes every layer and then thaws
        ' only that category's layers. For each page it creates a new page rect with per-page
        ' layers, gathers the objects on and around the paper in several selection passes, moves
        ' them onto the new layers, and translates them so the paper's Min corner lands at 0,0.
        ' Background images met on the way become tile sets. Layer freeze and lock states and
        ' entity visibility are saved up front and restored after each category. In getsteps mode
        ' it only totals passes; in convert mode it returns 0, or -1 after any error or exception.
        Dim errlevel As Integer = 0
        Dim file_array(0) As String
        Dim old_layer_state(5) As Integer
        Dim cat_type As Integer
        Dim layer_name As String
        Dim layer_name_walls As String
        Dim layer_name_appliances As String
        Dim layer_name_plumbing As String
        Dim layer_name_power As String
        Dim layer_name_structured As String
        Dim i As Integer
        Dim counter2 As Integer
        Dim offset_x As Double, offset_y As Double
        Dim page_index As Integer
        Dim temp_filename As String = ""
        Dim new_pagepaper_info As CategoryPagePaperInformationType = New CategoryPagePaperInformationType(True)
        Dim trans As Matrix
        Dim temp_vdlayer As vdPrimaries.vdLayer
        Dim vdimage As vdFigures.vdImage
        Dim page_paperrects(0) As vdFigures.vdRect
        Dim page_boundaries(0) As Box
        ' Indexed 1 to 6 by category number; slot 0 is never filled.
        Dim v4_pageinfo(6) As V4_PageInformationType
        Dim backimage_failed As Boolean = False
        Dim page_entirebox As Box
        Dim handle_array(0) As String
        Dim pass_index As Integer = 0
        ' Declared once for the whole run. CreateCategoryPageLayers appends to it for every page,
        ' so it keeps growing across pages and categories.
        Dim newlayer_names(0) As String
        Dim empty_areas(0) As Box
        Dim page_points As gPoints
        Dim old_layername_array() As String
        Dim old_layerfrozen_array() As Boolean
        Dim old_layerlock_array() As Boolean
        Dim old_entityvisibility_array() As Integer
        Dim temp_filetype_array() As String

        Try
            Call WriteToLog("")
            Call WriteToLog("ConvertProjectPages")

            ret_errstring = ""

            For page_index = 1 To 6
                v4_pageinfo(page_index) = New V4_PageInformationType(True)
            Next page_index

            Call WriteToLog("      - Read All Page Info Properties")
            For page_index = 1 To 6
                ' The category number selects the property rect: 1 is floor plan properties, and
                ' so on up to 6 for label properties, as mapped by
                ' GetCategoryPagePropertyObjectId.
                Call ReadPageInfoProperties(GetCategoryPagePropertyObjectId(page_index), v4_pageinfo(page_index))
            Next page_index

            With FrmMain.VDMain.BaseControl.ActiveDocument
                'Get layer names.
                layer_name_walls = GetLayerNameForCategoryType(1, 1, "")
                layer_name_appliances = GetLayerNameForCategoryType(1, 2, "")
                layer_name_plumbing = GetLayerNameForCategoryType(1, 3, "")
                layer_name_power = GetLayerNameForCategoryType(1, 4, "")
                layer_name_structured = GetLayerNameForCategoryType(1, 5, "")

                Call WriteToLog("      - Walls Layername: " & layer_name_walls)
                Call WriteToLog("      - Appliances Layername: " & layer_name_appliances)
                Call WriteToLog("      - Plumbing Layername: " & layer_name_plumbing)
                Call WriteToLog("      - Power Layername: " & layer_name_power)
                Call WriteToLog("      - Structured Layername: " & layer_name_structured)

                'Redim the layer state arrays.
                ReDim old_layername_array(.Layers.Count - 1)
                ReDim old_layerfrozen_array(.Layers.Count - 1)
                ReDim old_layerlock_array(.Layers.Count - 1)
                ReDim old_entityvisibility_array(0)
                ' Set before the per-category loops below freeze every layer, the active one
                ' included.
                .EnableActiveLayerFrozen = True

                'Read the layer state arrays.
                Call WriteToLog("      - Reading layer status")
                ' Snapshot taken once, by name, before any category is processed. Both restores
                ' below look layers up by these names and skip any that no longer exist.
                For i = 0 To .Layers.Count - 1
                    old_layername_array(i) = .Layers(i).Name
                    old_layerfrozen_array(i) = .Layers(i).Frozen
                    old_layerlock_array(i) = .Layers(i).Lock
                Next i
            End With '======== FrmMain.VDMain.BaseControl.ActiveDocument ================================================================================================

            'Loop through each category in the V4 and v5x1 project scanning for category pages.
            For cat_type = 1 To 6
                Call WriteToLog("")
                Call WriteToLog("      --------------------------")
                Call WriteToLog("      - Category Begin: " & cat_type)
                Call WriteToLog("      --------------------------")

                Call LoadPageBoundariesV4(cat_type, page_boundaries, page_paperrects)
                Call WriteToLog("            - Total Pages found: " & page_boundaries.GetUpperBound(0))
                ' Upper bound 0 means only the unused slot 0 is present. A category with no
                ' 'PAPER_' rect aborts the whole conversion, not just that category, so each of
                ' the six categories needs at least one page.
                If (page_boundaries.GetUpperBound(0) = 0) Then
                    errlevel = -1
                    ret_errstring = "No pages were found in the project."
                    Call WriteToLog("               - ERROR: No pages found.")
                    GoTo end_it
                End If

                'Reset layer state values.
                Call WriteToLog("            - Turn layers off")
                With FrmMain.VDMain.BaseControl.ActiveDocument
                    For i = 0 To .Layers.Count - 1
                        .Layers(i).Frozen = True
                        .Layers(i).Update()
                    Next i

                    'Turn general layer on.
                    Call WriteToLog("            - Turn general layers on")
                    ' FindName is dereferenced directly, so the category's general and paper
                    ' layers must both exist. If either is missing, the exception ends the run
                    ' through the Catch with errlevel -1.
                    layer_name = GetLayerNameForCategoryType(cat_type, 0, "")
                    Call WriteToLog("                  - " & layer_name)
                    .Layers.FindName(layer_name).Frozen = False
                    .Layers.FindName(layer_name).Lock = False
                    .Layers.FindName(layer_name).Update()

                    'Turn paper layer on.
                    Call WriteToLog("            - Turn paper layer on")
                    layer_name = GetLayerNameForCategoryType(cat_type, 0, "Paper")
                    Call WriteToLog("                  - " & layer_name)
                    .Layers.FindName(layer_name).Frozen = False
                    .Layers.FindName(layer_name).Lock = False
                    .Layers.FindName(layer_name).Update()

                    ' The floor plan category alone also thaws its background image layer and its
                    ' five sub-category layers (named walls, appliances, plumbing, power and
                    ' structured in the log). Each of these is optional and skipped when absent.
                    If (cat_type = 1) Then
                        Call WriteToLog("            - Turn CAT_floor layers on")

                        temp_vdlayer = .Layers.FindName("FLOORPLAN_BACKGROUNDIMAGE")
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If

                        temp_vdlayer = .Layers.FindName(GetLayerNameForCategoryType(1, 1, ""))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If
                        temp_vdlayer = .Layers.FindName(GetLayerNameForCategoryType(1, 2, ""))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If
                        temp_vdlayer = .Layers.FindName(GetLayerNameForCategoryType(1, 3, ""))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If
                        temp_vdlayer = .Layers.FindName(GetLayerNameForCategoryType(1, 4, ""))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If
                        temp_vdlayer = .Layers.FindName(GetLayerNameForCategoryType(1, 5, ""))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            Call WriteToLog("                  - " & temp_vdlayer.Name)
                            temp_vdlayer.Frozen = False
                            temp_vdlayer.Lock = False
                            temp_vdlayer.Update()
                        End If
                    End If

                    Call WriteToLog("            - Turn visibility on: " & .ActiveLayOut.Entities.Count)
                    ' Visibility is recorded by entity position at this moment and restored by the
                    ' same positions after the category's pages are done. Entities created in
                    ' between are added after these positions, and the category's old paper rects
                    ' are removed only after the restore, so the recorded positions still line up.
                    ReDim old_entityvisibility_array(.ActiveLayOut.Entities.Count - 1)
                    For i = 0 To .ActiveLayOut.Entities.Count - 1
                        old_entityvisibility_array(i) = .ActiveLayOut.Entities(i).visibility
                        .ActiveLayOut.Entities(i).visibility = vdPrimaries.vdFigure.VisibilityEnum.Visible
                        .ActiveLayOut.Entities(i).Update()
                    Next i

                    ' In convert mode the view is zoomed to the drawing extents and redrawn, then
                    ' the code waits two seconds before selecting.
                    If (convertprocess_type = CONVERTPROCESS_convert) Then
                        .ZoomExtents()
                        .Redraw(True)

                        Call Wait(2000)
                    End If

                    ' Reset once per category, not once per page. Handles collected for earlier
                    ' pages of this category stay in the list, so passes 2 and later skip objects
                    ' that an earlier page already took.
                    ReDim handle_array(0)
                    ' Overall extent of the layout, measured after layers were thawed and entities
                    ' made visible. GetEmptySpaceAreaForPage uses it as the outer limit when no
                    ' neighbouring page bounds an empty strip.
                    page_entirebox = .ActiveLayOut.Entities.GetBoundingBox(True, True)

                    Call WriteToLog("            - Category entire boundary: " & Math.Round(page_entirebox.Left, 2) & ", " & Math.Round(page_entirebox.Bottom, 2) & ", " & Math.Round(page_entirebox.Right, 2) & ", " & Math.Round(page_entirebox.Top, 2))

                    'Set the entire category to the selected page's left bottom corner.
                    For page_index = 1 To UBound(page_boundaries)
                        If (convertprocess_type = CONVERTPROCESS_convert) Then
                            Call SetProgressbarText("Converting " & GetLayerNameForCategoryType(cat_type, 0, "") & " page " & page_index & " of " & UBound(page_boundaries))
                        End If

                        Call WriteToLog("")
                        Call WriteToLog("            --------------------------")
                        Call WriteToLog("            - Page start: " & page_index)
                        Call WriteToLog("            --------------------------")

                        ' Slot 0 of the result is unused. An upper bound of n means n strips
                        ' around this page, each handled in its own pass after the two page
                        ' passes.
                        empty_areas = GetEmptySpaceAreaForPage(page_entirebox, page_boundaries, page_index)
                        If (convertprocess_type = CONVERTPROCESS_getsteps) Then
                            ' Counts exactly the passes the convert branch runs for this page.
                            ' Example: a page with a left strip and a Min.y strip has upper bound
                            ' 2 and adds 4 steps.
                            errlevel = errlevel + 2 + empty_areas.GetUpperBound(0)

                            GoTo continue_pagecount
                        End If

                        ' NewPageId retries until its tick-count id is not already in
                        ' GLB_ConvertPageIds, and the new id is appended right away so later pages
                        ' cannot reuse it. The same id names the page's layers, its paper rect
                        ' labels and its tile files.
                        GLB_PageId = NewPageId(GLB_ConvertPageIds)
                        ReDim Preserve GLB_ConvertPageIds(GLB_ConvertPageIds.Count)
                        GLB_ConvertPageIds(GLB_ConvertPageIds.GetUpperBound(0)) = GLB_PageId
                        Call WriteToLog("            - New page Id: " & GLB_PageId)

                        With v4_pageinfo(cat_type)
                            ' Strips a 'Generic ' prefix in any case; for example 'Generic Letter'
                            ' becomes 'Letter'. The change is written back into v4_pageinfo, so
                            ' later pages of the same category see the shortened name.
                            If (UCase(Left(.PaperName, 8)) = "GENERIC ") Then
                                .PaperName = Right(.PaperName, Len(.PaperName) - 8)
                            End If

                            'Set version 5 category page paper information type.
                            new_pagepaper_info.Name = Trim(.PaperName)
                            new_pagepaper_info.width = .PaperWidth
                            new_pagepaper_info.height = .PaperHeight
                            new_pagepaper_info.Orientation = .PaperOrientation
                            ' Margins are read by MARGINPOSITION index from the array filled by
                            ' ReadPageInfoProperties.
                            new_pagepaper_info.MarginLeft = .PaperMargins(MARGINPOSITION_left)
                            new_pagepaper_info.MarginRight = .PaperMargins(MARGINPOSITION_right)
                            new_pagepaper_info.MarginTop = .PaperMargins(MARGINPOSITION_top)
                            new_pagepaper_info.MarginBottom = .PaperMargins(MARGINPOSITION_bottom)

                            Call WriteToLog("            - CreateCategoryPage")
                            ' Creates the per-page layers, appending their names to
                            ' newlayer_names, plus the new paper rect at the origin and its work
                            ' rect. The project-wide scale ratio read by
                            ' ReadV4ProjectMeasurementInfoProperties is used for every page.
                            Call CreateCategoryPage(cat_type, GLB_PageId, "", GLB_ConvertV4ProjectMeasurement.ScaleRatio(0), GLB_ConvertV4ProjectMeasurement.ScaleRatio(1), new_pagepaper_info, newlayer_names)
                        End With '============================================================================================================================================

                        'Move each object to the bottom left corner of paper selection in the v4 project.
                        offset_x = -page_boundaries(page_index).Min.x
                        ' The offsets negate the page box's Min corner. A page with Min at (1200,
                        ' -300) gives offsets (-1200, 300), and translating by them puts that
                        ' corner at 0,0, where CreateCategoryPage placed the new paper.
                        offset_y = -page_boundaries(page_index).Min.y

                        'Create selection boundaries.
                        page_points = New gPoints()
                        ' The two corners of the old page box form the selection window for passes
                        ' 1 and 2.
                        page_points.Add(page_boundaries(page_index).Min.x, page_boundaries(page_index).Min.y, 0.0)
                        page_points.Add(page_boundaries(page_index).Max.x, page_boundaries(page_index).Max.y, 0.0)

                        Call WriteToLog("            - Select page boundaries: " & Math.Round(page_points(0).x, 2) & ", " & Math.Round(page_points(0).y, 2) & ", " & Math.Round(page_points(1).x, 2) & ", " & Math.Round(page_points(1).y, 2))
                        Call WriteToLog("            - Select objects")

                        ' Passes 1 and 2 cover the paper itself, and each later pass covers one
                        ' empty strip. From pass 3 on, page_points holds a strip rather than the
                        ' page; it is rebuilt for the next page.
                        For pass_index = 1 To 2 + empty_areas.GetUpperBound(0)
                            'GetPageSelectionSet
                            Using temp_selection_set As New vdCollections.vdSelection("temp_convert")
                                temp_selection_set.SetUnRegisterDocument(vd_pro.ActiveDocument)
                                If (pass_index = 1) Then
                                    'Step 1: Select everything crossing the page so that we dont cut off
                                    '        any objects touching a page bottom, left, etc.
                                    temp_selection_set.Select(VectorDraw.Render.RenderSelect.SelectingMode.CrossingWindowRectangle, page_points)
                                    ' Pass 1 does not filter against handle_array. Its handles are
                                    ' added to the list so that later passes leave these objects
                                    ' out.
                                    Call AddSelectionSetHandlesToArray(temp_selection_set, handle_array, True, False)
                                    Call WriteToLog("            - Pass #1 Entities found: " & temp_selection_set.Count)
                                ElseIf (pass_index = 2) Then
                                    'Step 2: Same as step 1, but excluded previously selected objects.
                                    temp_selection_set.Select(VectorDraw.Render.RenderSelect.SelectingMode.WindowRectangle, page_points)
                                    ' A window selection takes only objects wholly inside the
                                    ' rectangle. Removing handles already in the list keeps an
                                    ' object from being moved twice.
                                    Call RemoveSelectionSetItemsUsingHandleArray(temp_selection_set, handle_array)
                                    Call AddSelectionSetHandlesToArray(temp_selection_set, handle_array, True, False)
                                    Call WriteToLog("            - Pass #2 Entities found: " & temp_selection_set.Count)
                                Else
                                    'Step 3 through cnt: Find extra pieces in the form of empty areas that are
                                    'possibly 'left/right' and 'bottom' of an existing 'left/right' @ 0,0.
                                    Dim area_points As New gPoints()
                                    ' Pass 3 reads empty_areas(1), pass 4 reads empty_areas(2),
                                    ' and so on, because the areas start at index 1.
                                    area_points.Add(empty_areas(pass_index - 2).Min.x, empty_areas(pass_index - 2).Min.y, 0.0)
                                    area_points.Add(empty_areas(pass_index - 2).Max.x, empty_areas(pass_index - 2).Max.y, 0.0)
                                    page_points = area_points

                                    temp_selection_set.Select(VectorDraw.Render.RenderSelect.SelectingMode.WindowRectangle, page_points)
                                    Call RemoveSelectionSetItemsUsingHandleArray(temp_selection_set, handle_array)
                                    Call AddSelectionSetHandlesToArray(temp_selection_set, handle_array, True, False)
                                    Call WriteToLog("            - Pass #" & pass_index & " Entities found: " & temp_selection_set.Count)
                                End If

                                Call WriteToLog("            - Update entitie's layers/locations")
                                For counter2 = 0 To temp_selection_set.Count - 1
                                    ' A background image is recognised by a 'BACKGROUNDIMAGE_'
                                    ' label prefix, compared upper-cased, together with the
                                    ' VDIMAGE type. Such images are turned into tiles and deleted
                                    ' instead of being moved to a page layer.
                                    If (Left(temp_selection_set(counter2).Label, 16).ToUpper = "BACKGROUNDIMAGE_" AndAlso temp_selection_set(counter2)._TypeName.ToUpper = "VDIMAGE") Then
                                        Call WriteToLog("            - Background image found")
                                        vdimage = temp_selection_set(counter2)
                                        'Create capture data files.
                                        Call WriteToLog("                  - CreateTileFolders")

                                        ' Creates the tile folders for the new page id. A
                                        ' non-empty message stops all further conversion with
                                        ' errlevel -1.
                                        ret_errstring = CreateTileFolders(GLB_PageId)
                                        If (ret_errstring > "") Then
                                            errlevel = -1

                                            Call WriteToLog("               - ERROR")
                                            GoTo end_it
                                        End If

                                        ' Reset before parsing, so values from the previous image
                                        ' do not carry over when this URL does not parse.
                                        GLB_SourceImagePath = ""
                                        GLB_SourceImagePageNumber = 0
                                        GLB_TilesDPI(0) = 0

                                        Call WriteToLog("                  - Entity Location: " & Math.Round(vdimage.InsertionPoint.x, 2) & ", " & Math.Round(vdimage.InsertionPoint.y, 2) & ", " & Math.Round(vdimage.InsertionPoint.x + vdimage.Width, 2) & ", " & Math.Round(vdimage.InsertionPoint.y + vdimage.Height, 2))
                                        Call WriteToLog("                  - Image Label: " & vdimage.Label)

                                        ' The URL is read as seven comma-separated fields: field 0
                                        ' is the source path, field 5 the source page number and
                                        ' field 6 the DPI. Any other field count leaves the reset
                                        ' values, which the fallbacks below then replace.
                                        file_array = vdimage.URL.Split(","c)
                                        Call WriteToLog("                  - Image URL: " & vdimage.URL)
                                        Call WriteToLog("                  - URL parse count: " & file_array.Count)
                                        If (file_array.Count = 7) Then
                                            GLB_SourceImagePath = file_array(0).Trim
                                            ' Val returns 0 for text that does not begin with a
                                            ' number, which the checks below treat as unset.
                                            GLB_SourceImagePageNumber = Val(file_array(5))
                                            GLB_TilesDPI(0) = Val(file_array(6))
                                        End If

                                        Call WriteToLog("                  - Image DPI: " & GLB_TilesDPI(0))
                                        ' Any DPI outside 1 to 500, including 0 from a failed
                                        ' parse, becomes 150. The final-tile DPI then copies the
                                        ' editing DPI, so both tile sets share one resolution.
                                        If (GLB_TilesDPI(0) < 1 Or GLB_TilesDPI(0) > 500) Then
                                            Call WriteToLog("                        - Warning: The image DPI is not set. Reseting to 150")
                                            'This is bad, but we need to replace a value here.
                                            GLB_TilesDPI(0) = 150
                                        End If
                                        GLB_TilesDPI(1) = GLB_TilesDPI(0)

                                        Call WriteToLog("                  - SourceImagePath: " & GLB_SourceImagePath)
                                        If (GLB_SourceImagePath.Trim = "") Then
                                            Call WriteToLog("                        - Warning: The source path is empty.")
                                            'This is bad, but we need to replace a value here.
                                            GLB_SourceImagePath = "(Unknown Source File)"
                                        End If
                                        Call WriteToLog("                  - SourceImagePageNumber: " & GLB_SourceImagePageNumber)
                                        If (GLB_SourceImagePageNumber < 1) Then
                                            Call WriteToLog("                        - Warning: The source page number is not set.")
                                            'This is bad, but we need to replace a value here.
                                            GLB_SourceImagePageNumber = 1
                                        End If

                                        ' The label must split on underscores into exactly four
                                        ' parts for the image to be rebuilt as tiles. Any other
                                        ' label only removes the entity below.
                                        temp_filetype_array = vdimage.Label.Split("_"c)
                                        If (temp_filetype_array.Count = 4) Then
                                            Call WriteToLog("                  - Read image definition")
                                            With vdimage.ImageDefinition
                                                ' GetTempFileName returns a full path and creates an
                                                ' empty file there, so Combine returns that path
                                                ' unchanged and the JPEG is saved over the empty
                                                ' file.
                                                temp_filename = Path.Combine(Path.GetTempPath(), Path.GetTempFileName())
                                                Call WriteToLog("                  - Save image: " & temp_filename)
                                                .Image.Save(temp_filename, VectorDraw.Render.RasterImageType.Jpeg)

                                                Call WriteToLog("                  - Begin CreateTilesFromImage")
                                                Call SetProgressbarText("Converting " & GetLayerNameForCategoryType(cat_type, 0, "") & " page " & page_index & " of " & UBound(page_boundaries) & ": Rebuilding the background image ...")
                                                ' A non-empty return is an error message from the
                                                ' tiling. It is kept in ret_errstring, where a later
                                                ' image's result may replace it.
                                                ret_errstring = CreateTilesFromImage(temp_filename, GLB_PageId, True)
                                                ' The temporary image is recorded in the
                                                ' created-files list even though it is deleted just
                                                ' below.
                                                Call AddToFilesCreatedArray(temp_filename)

                                                If (Not backimage_failed) Then
                                                    ' backimage_failed latches true at the first failed
                                                    ' tile rebuild. At the end it produces the reload
                                                    ' message, unless another error message is already
                                                    ' set.
                                                    backimage_failed = (ret_errstring > "")
                                                End If

                                                Call DeleteFile(temp_filename)
                                                ' Clearing the name tells the cleanup after end_it
                                                ' that no temporary image is left to delete.
                                                temp_filename = ""
                                            End With
                                        End If
                                        'Init the image with no definition to disassociate the object with the image path to the original.
                                        vdimage = New vdFigures.vdImage()
                                        vdimage.ImageDefinition = New vdPrimaries.vdImageDef
                                        ' Marking the selected entity deleted takes the background
                                        ' image out of the drawing instead of moving it onto a
                                        ' page layer.
                                        temp_selection_set(counter2).Deleted = True
                                        temp_selection_set(counter2).Update()
                                    Else
                                        ' Moves the entity to the layer named after its current
                                        ' layer, an underscore and the page id. The lookup result
                                        ' is assigned as is, so that layer is expected to exist
                                        ' from CreateCategoryPageLayers.
                                        temp_selection_set(counter2).Layer = .Layers.FindName(temp_selection_set(counter2).Layer.Name & "_" & GLB_PageId)
                                    End If
                                    temp_selection_set(counter2).Update()
                                Next counter2

                                'Move the items to 0, 0 of the new page.
                                trans = New Matrix()
                                ' The same translation is applied to every entity this pass
                                ' selected, background images included.
                                Call trans.TranslateMatrix(offset_x, offset_y, 0.0)
                                temp_selection_set.Transformby(trans)
                                trans = Nothing
                            End Using '===== GetPageSelectionSet() =======================

                            If (convertprocess_type = CONVERTPROCESS_convert) Then
                                ' One progress step per pass, matching the per-page count taken in
                                ' getsteps mode.
                                Call IncrementProgressbar(1)
                            End If
                        Next pass_index

                        Call WriteToLog("            --------------------------")
                        Call WriteToLog("            - Page end")
                        Call WriteToLog("            --------------------------")
continue_pagecount:
                    Next page_index
                End With '======== FrmMain.VDMain.BaseControl.ActiveDocument ================================================================================================

                Call WriteToLog("")
                ' Freeze and lock states are restored from the snapshot after each category, so
                ' the next category starts from the original states before it freezes everything
                ' again.
                Call WriteToLog("            - Reset layer status")
                With FrmMain.VDMain.BaseControl.ActiveDocument
                    'Reset the layer state.
                    For i = 0 To UBound(old_layername_array)
                        temp_vdlayer = .Layers.FindName(old_layername_array(i))
                        If (Not (temp_vdlayer Is Nothing)) Then
                            temp_vdlayer.Frozen = old_layerfrozen_array(i)
                            temp_vdlayer.Lock = old_layerlock_array(i)
                            temp_vdlayer.Update()
                            temp_vdlayer = Nothing
                        End If
                    Next i

                    Call WriteToLog("            - Reset visibility: " & .ActiveLayOut.Entities.Count)
                    For i = 0 To old_entityvisibility_array.GetUpperBound(0)
                        .ActiveLayOut.Entities(i).visibility = old_entityvisibility_array(i)
                        .ActiveLayOut.Entities(i).Update()
                    Next i

                    ' Removes every old paper rect and paper work rect of this category, as
                    ' collected by LoadPageBoundariesV4, from index 1 past the unused slot 0. In
                    ' getsteps mode they stay, since nothing was moved.
                    If (convertprocess_type <> CONVERTPROCESS_getsteps) Then
                        Call WriteToLog("            - Remove page objects for this category")
                        'Remove all page objects for this category.
                        For page_index = 1 To UBound(page_paperrects)
                            .ActiveLayOut.Entities.RemoveItem(page_paperrects(page_index))
                        Next page_index

                        Call WriteToLog("      --------------------------")
                        Call WriteToLog("      - Category end")
                        Call WriteToLog("      --------------------------")
                    End If
                End With '======== FrmMain.VDMain.BaseControl.ActiveDocument ================================================================================================
            Next cat_type
            ' Getsteps mode stops here with errlevel holding the summed pass count. Layer removal
            ' and page reordering happen only in convert mode.
            If (convertprocess_type = CONVERTPROCESS_getsteps) Then GoTo end_it

            Call WriteToLog("")
            Call WriteToLog("Remove old layers")

            With FrmMain.VDMain.BaseControl.ActiveDocument
                ' Once all categories are converted, the original category layers are removed: the
                ' floor plan category's five sub-category layers, then the general and paper
                ' layers of categories 1 to 6. Each layer is looked up first and removed only if
                ' present.
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 1, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 1, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 2, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 2, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 3, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 3, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 5, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 5, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 4, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 4, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(1, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(1, 0, "PAPER")))

                If (Not (.Layers.FindName(GetLayerNameForCategoryType(2, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(2, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(2, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(2, 0, "PAPER")))

                If (Not (.Layers.FindName(GetLayerNameForCategoryType(3, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(3, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(3, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(3, 0, "PAPER")))

                If (Not (.Layers.FindName(GetLayerNameForCategoryType(4, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(4, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(4, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(4, 0, "PAPER")))

                If (Not (.Layers.FindName(GetLayerNameForCategoryType(5, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(5, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(5, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(5, 0, "PAPER")))

                If (Not (.Layers.FindName(GetLayerNameForCategoryType(6, 0, "")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(6, 0, "")))
                If (Not (.Layers.FindName(GetLayerNameForCategoryType(6, 0, "PAPER")) Is Nothing)) Then .Layers.RemoveItem(.Layers.FindName(GetLayerNameForCategoryType(6, 0, "PAPER")))

                Call WriteToLog("Reset layer status")
                ' A final restore for the layers that survived the removals above.
                For i = 0 To UBound(old_layername_array)
                    temp_vdlayer = .Layers.FindName(old_layername_array(i))
                    If (Not (temp_vdlayer Is Nothing)) Then
                        temp_vdlayer.Frozen = old_layerfrozen_array(i)
                        temp_vdlayer.Lock = old_layerlock_array(i)
                        temp_vdlayer.Update()
                        temp_vdlayer = Nothing
                    End If
                Next i

                Call WriteToLog("MoveAllCategoryPagesToBack")

                ' Runs last, after every category's new page rects exist.
                Call MoveAllCategoryPagesToBack(FrmMain.VDMain.BaseControl)
            End With  '======== FrmMain.VDMain.BaseControl.ActiveDocument ================================================================================================
        Catch ex As Exception
            ' Any exception, including a missing layer in a FindName chain, ends the run with -1
            ' and the exception text. The cleanup after end_it still runs.
            errlevel = -1
            ret_errstring = ex.Message
        End Try

end_it:
        ' The reload notice is used only when no other message is set, so a hard error message
        ' takes precedence. With errlevel 0, the notice reaches the caller as a warning.
        If (ret_errstring = "" And backimage_failed = True) Then
            ret_errstring = "One or more background images used in the project encountered errors and could not be converted. You will need to reload the background images from the original source PDF file that you used."
        End If

        ' temp_filename is non-empty here only if an exception struck between saving a temporary
        ' image and deleting it.
        If (temp_filename > "") Then
            Call DeleteFile(temp_filename)
        End If

        For i = 0 To page_paperrects.GetUpperBound(0)
            page_paperrects(i) = Nothing
        Next i
        temp_vdlayer = Nothing
        vdimage = Nothing
        trans = Nothing

        Call WriteToLog("Convert project pages end")

        Return errlevel
    End Function

    ''' <summary>
    ''' Fills ret_pageinfo from the XProperties of the property rect named by pageinfo_id. Under On
    ''' Error Resume Next, a missing property (FindName returning Nothing) or a value that cannot
    ''' convert skips just that assignment and leaves the field at its New(True) default. A missing
    ''' rect leaves every field at its default. No return value is set, so the function returns 0.
    ''' </summary>
    Public Function ReadPageInfoProperties(ByVal pageinfo_id As String, ByRef ret_pageinfo As V4_PageInformationType) As Integer
        Dim temp_page As vdFigures.vdRect
        On Error Resume Next

        ' Reset first, so nothing from a previous category survives and PaperMargins exists before
        ' the margin fields are indexed.
        ret_pageinfo = New V4_PageInformationType(True)

        Dim xprop As vdObjects.vdXProperty
        temp_page = GetMainPropertyObject(FrmMain.VDMain.BaseControl, UCase(Trim(pageinfo_id)), 0)
        If (Not (temp_page Is Nothing)) Then
            With temp_page
                'Read the measurement number list.
                xprop = .XProperties.FindName("PAGECOLUMNS")
                ret_pageinfo.TotalColumns = xprop.PropValue
                xprop = .XProperties.FindName("PAGEROWS")
                ret_pageinfo.TotalRows = xprop.PropValue

                xprop = .XProperties.FindName("PRINTERNAME")
                ret_pageinfo.PrinterName = Trim(xprop.PropValue)
                xprop = .XProperties.FindName("PRINTERPORT")
                ret_pageinfo.PrinterPort = Trim(xprop.PropValue)
                xprop = .XProperties.FindName("PAPERBINNAME")
                ret_pageinfo.PrinterPaperBinName = Trim(xprop.PropValue)
                xprop = .XProperties.FindName("PAPERBININDEX")
                ret_pageinfo.PrinterPaperBinIndex = xprop.PropValue
                xprop = .XProperties.FindName("PAPERNAME")
                ret_pageinfo.PaperName = Trim(xprop.PropValue)
                xprop = .XProperties.FindName("PAPERINDEX")
                ret_pageinfo.PaperIndex = xprop.PropValue
                xprop = .XProperties.FindName("PAPERORIENTATION")
                ret_pageinfo.PaperOrientation = xprop.PropValue
                xprop = .XProperties.FindName("PAPERWIDTH")
                ret_pageinfo.PaperWidth = xprop.PropValue
                xprop = .XProperties.FindName("PAPERHEIGHT")
                ret_pageinfo.PaperHeight = xprop.PropValue
                xprop = .XProperties.FindName("LEFTMARGIN")
                ret_pageinfo.PaperMargins(MARGINPOSITION_left) = xprop.PropValue
                xprop = .XProperties.FindName("RIGHTMARGIN")
                ret_pageinfo.PaperMargins(MARGINPOSITION_right) = xprop.PropValue
                xprop = .XProperties.FindName("TOPMARGIN")
                ret_pageinfo.PaperMargins(MARGINPOSITION_top) = xprop.PropValue
                xprop = .XProperties.FindName("BOTTOMMARGIN")
                ret_pageinfo.PaperMargins(MARGINPOSITION_bottom) = xprop.PropValue
                xprop = .XProperties.FindName("MINMARGINX")
                ret_pageinfo.PaperMinMarginX = xprop.PropValue
                xprop = .XProperties.FindName("MINMARGINY")
                ret_pageinfo.PaperMinMarginY = xprop.PropValue

                'Selection bits for velPrintResultEnum result of the selected page indexes for the measurement.
                xprop = .XProperties.FindName("PAGESELECTIONBITS")
                ret_pageinfo.PrintPageSelectionBits = xprop.PropValue
                xprop = .XProperties.FindName("EXPORTSELECTIONBITS")
                ret_pageinfo.ExportPageSelectionBits = xprop.PropValue
            End With
            temp_page = Nothing
            xprop = Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps category numbers 1 to 6 to the name of their V4 property rect; any other number yields
    ''' an empty string.
    ''' </summary>
    Public Function GetCategoryPagePropertyObjectId(ByVal cat_type As Integer) As String
        If (cat_type = 1) Then
            Return "FLOORPLANPROPERTIES"
        ElseIf (cat_type = 2) Then
            Return "DOCUMENTPROPERTIES"
        ElseIf (cat_type = 3) Then
            Return "INVOICEPROPERTIES"
        ElseIf (cat_type = 4) Then
            Return "ESTIMATEPROPERTIES"
        ElseIf (cat_type = 5) Then
            Return "INVENTORYPROPERTIES"
        ElseIf (cat_type = 6) Then
            Return "LABELPROPERTIES"
        End If

        Return ""
    End Function

    '=======================================================================================
    'Read each page rect and paper rect object.
    Public Sub LoadPageBoundariesV4(ByVal cat_type As Integer, ByRef ret_pageboundaries() As Box, ByRef ret_pageobjects() As vdFigures.vdRect)
        ' Scans top-level entities on this category's paper layer, comparing layer names
        ' upper-cased. Rects labelled 'PAPER_…' give a page box and also go into ret_pageobjects;
        ' 'PAPERWORKRECT_…' rects go into ret_pageobjects only. Both arrays keep slot 0 unused, so
        ' two papers that each have a work rect give boundaries up to 2 and objects up to 4. Label
        ' prefixes are compared case-sensitively, and 'PAPERWORKRECT_' never matches 'PAPER_'
        ' because its sixth character is 'W'.
        ReDim ret_pageboundaries(0)
        ReDim ret_pageobjects(0)

        Call WriteToLog("          -  LoadPageBoundaries")

        Dim counter As Integer
        Dim index As Integer = 0
        Dim index2 As Integer = 0
        Dim figure As vdPrimaries.vdFigure

        Dim entities As vdCollections.vdEntities = FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities
        For counter = 0 To entities.Count - 1
            figure = entities(counter)

            ' Entities without a layer are skipped before Layer.Name is read.
            If (Not (figure.Layer Is Nothing)) Then
                If (figure.Layer.Name.ToUpper = GetLayerNameForCategoryType(cat_type, 0, "PAPER").ToUpper) Then
                    If (Left(figure.Label, 6) = "PAPER_") Then
                        index = index + 1
                        ReDim Preserve ret_pageboundaries(index)
                        Dim tempbox As Box = figure.BoundingBox
                        ' The box's index becomes the page number in ConvertProjectPages, so pages
                        ' are numbered in entity order.
                        ret_pageboundaries(index) = New Box(tempbox)

                        index2 = index2 + 1
                        ReDim Preserve ret_pageobjects(index2)
                        ret_pageobjects(index2) = figure

                        Call WriteToLog("            - Paper: " & Math.Round(tempbox.Left, 2) & ", " & Math.Round(tempbox.Bottom, 2) & ", " & Math.Round(tempbox.Right, 2) & ", " & Math.Round(tempbox.Top, 2))
                    ElseIf (Left(figure.Label, 14) = "PAPERWORKRECT_") Then
                        index2 = index2 + 1
                        ReDim Preserve ret_pageobjects(index2)
                        ret_pageobjects(index2) = figure

                        Dim tempbox As Box = figure.BoundingBox
                        Call WriteToLog("            - PaperWorkRect: " & Math.Round(tempbox.Left, 2) & ", " & Math.Round(tempbox.Bottom, 2) & ", " & Math.Round(tempbox.Right, 2) & ", " & Math.Round(tempbox.Top, 2))
                    End If
                End If
            End If
        Next counter

        entities = Nothing
        figure = Nothing
    End Sub

    ''' <summary>
    ''' Creates the new page's layers, then adds two rects on its paper layer to the active layout.
    ''' The first is the paper rect at 0,0 with the oriented paper size, a solid fill, and the page,
    ''' printer, paper and ruler XProperties. The second is a work rect inset by the margins, with
    ''' no fill. Example: 8.5 by 11 paper with orientation 2 and 0.5 margins gives an 11 by 8.5
    ''' paper rect and a 10 by 7.5 work rect at (0.5, 0.5). The stored PaperWidth and PaperHeight
    ''' properties keep the unrotated values.
    ''' </summary>
    Public Sub CreateCategoryPage(ByVal cat_type As Integer, ByVal page_id As String, ByVal page_name As String, ByVal scaleratio_left As Integer, ByVal scaleratio_right As Integer, ByRef paper_info As CategoryPagePaperInformationType, ByRef ret_layernames() As String)
        Dim o_paper As vdFigures.vdRect
        Dim layer_name As String
        Dim new_width As Single, new_height As Single

        Dim printer_info As New CategoryPagePrinterInformationType(True)

        Call GetPaperOrientedSize(paper_info.width, paper_info.height, paper_info.Orientation, new_width, new_height)

        Call CreateCategoryPageLayers(cat_type, page_id, ret_layernames)

        Dim active_document As vdObjects.vdDocument = FrmMain.VDMain.BaseControl.ActiveDocument
        With active_document
            ' Layers.Last is the last layer CreateCategoryPageLayers added: the general page
            ' layer, or the fifth floor plan sub-layer for category 1.
            .ActiveLayer = .Layers.Last

            layer_name = GetLayerNameForCategoryType(cat_type, 0, "PAPER_" & page_id)

            'Add paper rect.
            o_paper = New vdFigures.vdRect(active_document, New gPoint(0.0, 0.0), new_width, new_height, 0)
            ' Both rects go on the page's paper layer, which CreateCategoryPageLayers created
            ' locked.
            o_paper.Layer = .Layers.FindName(layer_name)
            ' The 'PAPER_' label prefix is what LoadPageBoundariesV4 looks for when it collects
            ' page boxes.
            o_paper.Label = "PAPER_" & page_id
            With o_paper
                .Update()

                .HatchProperties = New vdObjects.vdHatchProperties(VectorDraw.Professional.Constants.VdConstFill.VdFillModeSolid)
                .HatchProperties.FillColor.ColorIndex = 255
                .PenColor.ColorIndex = 254
                Dim paper_linetypes As New vdCollections.vdLineTypes()
                .LineType = paper_linetypes.Solid
                .Update()

                o_paper.XProperties.AddItem("LastPageScale", "0")
                o_paper.XProperties.AddItem("LastPageX", "0")
                o_paper.XProperties.AddItem("LastPageY", "0")
                o_paper.XProperties.AddItem("BackgroundImageVisible", "1")

                o_paper.XProperties.AddItem("PageName", Trim(page_name))

                ' The scale ratio pair is stored as the x and y of a point, with z set to 0.
                o_paper.XProperties.Add("ScaleRatio", New gPoint(scaleratio_left, scaleratio_right, 0))

                'Set version 5 category print setup.
                Call SetCategoryPagePrinterInfo(o_paper, printer_info)

                o_paper.XProperties.AddItem("PaperName", Trim(paper_info.Name))
                o_paper.XProperties.AddItem("PaperWidth", CStr(paper_info.width))
                o_paper.XProperties.AddItem("PaperHeight", CStr(paper_info.height))
                o_paper.XProperties.AddItem("PaperOrientation", CStr(paper_info.Orientation))
                o_paper.XProperties.AddItem("PaperMarginLeft", CStr(paper_info.MarginLeft))
                o_paper.XProperties.AddItem("PaperMarginRight", CStr(paper_info.MarginRight))
                o_paper.XProperties.AddItem("PaperMarginTop", CStr(paper_info.MarginTop))
                o_paper.XProperties.AddItem("PaperMarginBottom", CStr(paper_info.MarginBottom))

                'Init ruler points.
                o_paper.XProperties.AddItem("PageRulerURLString", GetDefaultRulerURLString(RULERTYPE_page))
                o_paper.XProperties.AddItem("PageRulerLabelString", "")
                o_paper.XProperties.AddItem("PageRulerPositionX", "0")
                o_paper.XProperties.AddItem("PageRulerPositionY", "0")
                o_paper.XProperties.AddItem("FloorPlanRulerURLString", GetDefaultRulerURLString(RULERTYPE_floorplan))
                o_paper.XProperties.AddItem("FloorPlanRulerLabelString", "")
                o_paper.XProperties.AddItem("FloorPlanRulerPositionX", "0")
                o_paper.XProperties.AddItem("FloorPlanRulerPositionY", "0")

                'Init ruler information.
                o_paper.XProperties.AddItem("RulerType", CStr(RULERTYPE_floorplan))
                o_paper.XProperties.AddItem("RulerVisible", "1")
                .Update()
            End With
            .ActiveLayOut.Entities.Add(o_paper)

            'Add paper work rect.
            o_paper = New vdFigures.vdRect(active_document, New gPoint(paper_info.MarginLeft, paper_info.MarginTop), new_width - paper_info.MarginLeft - paper_info.MarginRight, new_height - paper_info.MarginTop - paper_info.MarginBottom, 0)
            o_paper.Layer = .Layers.FindName(layer_name)
            o_paper.Label = "PAPERWORKRECT_" & page_id
            With o_paper
                .Update()

                .HatchProperties = New vdObjects.vdHatchProperties(VectorDraw.Professional.Constants.VdConstFill.VdFillModeNone)
                .PenColor.ColorIndex = 0
                Dim workrect_linetypes As New vdCollections.vdLineTypes()
                .LineType = workrect_linetypes.Solid
                .Update()
            End With
            .ActiveLayOut.Entities.Add(o_paper)

            o_paper = Nothing
        End With
        active_document = Nothing
    End Sub

    ''' <summary>
    ''' Swaps width and height only for orientation 2; any other value, 0 included, keeps them as
    ''' given. Example: 8.5 by 11 with orientation 2 returns 11 by 8.5.
    ''' </summary>
    Public Sub GetPaperOrientedSize(ByVal paper_width As Single, ByVal paper_height As Single, ByVal Orientation As Integer, ByRef ret_width As Single, ByRef ret_height As Single)

        If Orientation = 2 Then
            ret_width = paper_height
            ret_height = paper_width
        Else
            ret_width = paper_width
            ret_height = paper_height
        End If
    End Sub

    '=======================================================================================
    'Add layers for a specific category
    Public Sub CreateCategoryPageLayers(ByVal cat_type As Integer, ByVal page_id As String, ByRef ret_layernames() As String)
        ' Adds the page's paper layer, which is locked, and its general layer, plus five floor
        ' plan sub-layers for category 1, all with pen colour index 249. Their names are appended
        ' after ret_layernames' current upper bound. Example: from upper bound 0, slots 1 and 2
        ' are filled, or 1 to 7 for category 1. Each name is read back from Layers.Last right
        ' after its Add, so the code expects Add to append at the end.
        Dim prev_count As Integer = ret_layernames.GetUpperBound(0)
        ReDim Preserve ret_layernames(prev_count + 2)

        With FrmMain.VDMain.BaseControl.ActiveDocument
            .Layers.Add(GetLayerNameForCategoryType(cat_type, 0, "PAPER_" & page_id))
            .Layers.Last.Lock = True
            .Layers.Last.PenColor.ColorIndex = 249
            ret_layernames(prev_count + 1) = .Layers.Last.Name

            .Layers.Add(GetLayerNameForCategoryType(cat_type, 0, page_id))
            .Layers.Last.PenColor.ColorIndex = 249
            ret_layernames(prev_count + 2) = .Layers.Last.Name

            If cat_type = 1 Then
                ReDim Preserve ret_layernames(prev_count + 7)

                .Layers.Add(GetLayerNameForCategoryType(1, 1, page_id))
                .Layers.Last.PenColor.ColorIndex = 249
                ret_layernames(prev_count + 3) = .Layers.Last.Name

                .Layers.Add(GetLayerNameForCategoryType(1, 2, page_id))
                .Layers.Last.PenColor.ColorIndex = 249
                ret_layernames(prev_count + 4) = .Layers.Last.Name

                .Layers.Add(GetLayerNameForCategoryType(1, 3, page_id))
                .Layers.Last.PenColor.ColorIndex = 249
                ret_layernames(prev_count + 5) = .Layers.Last.Name

                .Layers.Add(GetLayerNameForCategoryType(1, 4, page_id))
                .Layers.Last.PenColor.ColorIndex = 249
                ret_layernames(prev_count + 6) = .Layers.Last.Name

                .Layers.Add(GetLayerNameForCategoryType(1, 5, page_id))
                .Layers.Last.PenColor.ColorIndex = 249
                ret_layernames(prev_count + 7) = .Layers.Last.Name
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes 15 printer properties onto the figure. Each is found by name and added only when
    ''' absent, so repeated calls overwrite rather than duplicate. Numbers are stored as strings
    ''' through CStr, and the printer, bin and paper names are trimmed. The 'Printer' prefix keeps
    ''' these apart from the PaperName, PaperWidth and margin properties that CreateCategoryPage
    ''' adds for the paper itself. A Nothing figure is ignored.
    ''' </summary>
    Public Sub SetCategoryPagePrinterInfo(ByRef vd_figure As vdPrimaries.vdFigure, ByRef printer_info As CategoryPagePrinterInformationType)
        If Not (vd_figure Is Nothing) Then
            Dim xprop As vdObjects.vdXProperty
            Dim temp_page As vdPrimaries.vdFigure = vd_figure

            xprop = temp_page.XProperties.FindName("PrinterName")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterName")
            End If
            xprop.PropValue = Trim(printer_info.PrinterName)

            xprop = temp_page.XProperties.FindName("PrinterPort")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPort")
            End If
            xprop.PropValue = printer_info.PrinterPort

            xprop = temp_page.XProperties.FindName("PrinterPaperBinIndex")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperBinIndex")
            End If
            xprop.PropValue = CStr(printer_info.PrinterPaperBinIndex)

            xprop = temp_page.XProperties.FindName("PrinterPaperBinName")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperBinName")
            End If
            xprop.PropValue = Trim(printer_info.PrinterPaperBinName)

            xprop = temp_page.XProperties.FindName("PrinterPaperName")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperName")
            End If
            xprop.PropValue = Trim(printer_info.PaperName)

            xprop = temp_page.XProperties.FindName("PrinterPaperIndex")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperIndex")
            End If
            xprop.PropValue = CStr(printer_info.PaperIndex)

            xprop = temp_page.XProperties.FindName("PrinterPaperOrientation")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperOrientation")
            End If
            xprop.PropValue = CStr(printer_info.PaperOrientation)

            xprop = temp_page.XProperties.FindName("PrinterPaperWidth")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperWidth")
            End If
            xprop.PropValue = CStr(printer_info.PaperWidth)

            xprop = temp_page.XProperties.FindName("PrinterPaperHeight")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperHeight")
            End If
            xprop.PropValue = CStr(printer_info.PaperHeight)

            xprop = temp_page.XProperties.FindName("PrinterPaperMarginLeft")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMarginLeft")
            End If
            xprop.PropValue = CStr(printer_info.PaperMarginLeft)

            xprop = temp_page.XProperties.FindName("PrinterPaperMarginRight")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMarginRight")
            End If
            xprop.PropValue = CStr(printer_info.PaperMarginRight)

            xprop = temp_page.XProperties.FindName("PrinterPaperMarginTop")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMarginTop")
            End If
            xprop.PropValue = CStr(printer_info.PaperMarginTop)

            xprop = temp_page.XProperties.FindName("PrinterPaperMarginBottom")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMarginBottom")
            End If
            xprop.PropValue = CStr(printer_info.PaperMarginBottom)

            xprop = temp_page.XProperties.FindName("PrinterPaperMinMarginX")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMinMarginX")
            End If
            xprop.PropValue = CStr(printer_info.PaperMinMarginX)

            xprop = temp_page.XProperties.FindName("PrinterPaperMinMarginY")
            If (xprop Is Nothing) Then
                xprop = temp_page.XProperties.Add("PrinterPaperMinMarginY")
            End If
            xprop.PropValue = CStr(printer_info.PaperMinMarginY)

            temp_page = Nothing
            xprop = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a 30-field comma-separated ruler string, indexes 0 to 29 as the inline notes mark.
    ''' Field 0 is empty because the string starts with a comma, and fields 19 to 28 are empty. The
    ''' two branches differ only in fields 9 and 10. Only RULERTYPE_page selects the first branch;
    ''' RULERTYPE_floorplan and RULERTYPE_none both take the second.
    ''' </summary>
    Public Function GetDefaultRulerURLString(ByVal ruler_index As Integer) As String
        Dim ret_str As String

        If ruler_index = RULERTYPE_page Then
            '(
            '[0] - Unique ConvertGroupID used for MeasurementType assignment purposes. - STRING
            '[1] - IsVector: L(0)/M(1)/S(2)/M1(3)/M2(4) - LONG
            '[2] - RulerType: None(0)/ScaleRuler(1) - LONG
            '[3] - ApplyToScreen: False(0)/True(1) - LONG
            '[4] - ApplyToPrint: False(0)/True(1) - LONG
            '[5] - InchesLargeFormat: 12 Inches - STRING
            '[6] - InchesLargeFormat: 31 Centimeters - STRING
            '[7] - InchesSmallFormat: 12 Inches - STRING
            '[8] - InchesSmallFormat: 31 Centimeters - STRING
            '[9] - InchesLargeNoFormat: 1/16 Inch - STRING
            '[10] - InchesSmallNoFormat: 1 Millimeter - STRING
            '[11] - InchesFormatFraction: 8(256ths) - LONG
            '[12] - InchesNumberType: 0 FormatNumber / 1 FormatThousands / 2 FormatCurrency - LONG
            '[13] - InchesMeasurementType: velIntMeasurementFractionalInt - LONG
            '[14] - InchesAlwaysAsFraction: 0 False / -1 True - LONG
            '[15] - InchesIntegerNumTrailingZeros: - LONG
            '[16] - InchesFloatingDecimals: - LONG
            '[17] - Layer state: V5 = 0/ V5.1 = 1 - LONG
            '[18] - Layer name: Empty string for V4. - STRING
            '[19-28] - XRefBlockName, current XRef attachement type, current z order in block and entity index of group, LoadStatus, LoadMessage: V4 empty. - STRING
            '[29] - DPI for a ruler used on a background image.
            ')
            ret_str = ","                                                               '[0]
            ret_str = ret_str & "0,"                                                    '[1]
            ret_str = ret_str & "1,"                                                    '[2]
            ret_str = ret_str & "0,"                                                    '[3]
            ret_str = ret_str & "1,"                                                    '[4]
            ret_str = ret_str & "12 Inches,"                                            '[5]
            ret_str = ret_str & "31 Centimeters,"                                       '[6]
            ret_str = ret_str & "12 Inches,"                                            '[7]
            ret_str = ret_str & "31 Centimeters,"                                       '[8]
            ret_str = ret_str & "1/16 Inch,"                                            '[9]
            ret_str = ret_str & "1 Millimeter,"                                         '[10]
            ret_str = ret_str & "8,"                                                    '[11]
            ret_str = ret_str & "2,"                                                    '[12]
            ret_str = ret_str & "2,"                                                    '[13]
            ret_str = ret_str & "8,"                                                    '[14]
            ret_str = ret_str & "0,"                                                    '[15]
            ret_str = ret_str & "0,"                                                    '[16]
            ret_str = ret_str & "0,"                                                    '[17]
            ret_str = ret_str & "1,"                                                    '[18]
            ret_str = ret_str & ","                                                     '[19]
            ret_str = ret_str & ","                                                     '[20]
            ret_str = ret_str & ","                                                     '[21]
            ret_str = ret_str & ","                                                     '[22]
            ret_str = ret_str & ","                                                     '[23]
            ret_str = ret_str & ","                                                     '[24]
            ret_str = ret_str & ","                                                     '[25]
            ret_str = ret_str & ","                                                     '[26]
            ret_str = ret_str & ","                                                     '[27]
            ret_str = ret_str & ","                                                     '[28]
            ret_str = ret_str & "12345.54321"                                           '[29]
        Else
            '(
            '[0] - Unique ConvertGroupID used for MeasurementType assignment purposes. - STRING
            '[1] - IsVector: L(0)/M(1)/S(2)/M1(3)/M2(4) - LONG
            '[2] - RulerType: None(0)/ScaleRuler(1) - LONG
            '[3] - ApplyToScreen: False(0)/True(1) - LONG
            '[4] - ApplyToPrint: False(0)/True(1) - LONG
            '[5] - InchesLargeFormat: 12 Inches - STRING
            '[6] - InchesLargeFormat: 31 Centimeters - STRING
            '[7] - InchesSmallFormat: 12 Inches - STRING
            '[8] - InchesSmallFormat: 31 Centimeters - STRING
            '[9] - InchesLargeNoFormat: 1 Inch - STRING
            '[10] - InchesSmallNoFormat: 25 Millimeters - STRING
            '[11] - InchesFormatFraction: 8(256ths) - LONG
            '[12] - InchesNumberType: 0 FormatNumber / 1 FormatThousands / 2 FormatCurrency - LONG
            '[13] - InchesMeasurementType: velIntMeasurementFractionalInt - LONG
            '[14] - InchesAlwaysAsFraction: 0 False / -1 True - LONG
            '[15] - InchesIntegerNumTrailingZeros: - LONG
            '[16] - InchesFloatingDecimals: - LONG
            '[17] - Layer state: V5 = 0/ V5.1 = 1 - LONG
            '[18] - Layer name: Empty string for V4. - STRING
            '[19-28] - XRefBlockName, current XRef attachement type, current z order in block and entity index of group, LoadStatus, LoadMessage: V4 empty. - STRING
            '[29] - DPI for a ruler used on a background image.
            ')
            ret_str = ","                                                               '[0]
            ret_str = ret_str & "0,"                                                    '[1]
            ret_str = ret_str & "1,"                                                    '[2]
            ret_str = ret_str & "0,"                                                    '[3]
            ret_str = ret_str & "1,"                                                    '[4]
            ret_str = ret_str & "12 Inches,"                                            '[5]
            ret_str = ret_str & "31 Centimeters,"                                       '[6]
            ret_str = ret_str & "12 Inches,"                                            '[7]
            ret_str = ret_str & "31 Centimeters,"                                       '[8]
            ret_str = ret_str & "1 Inch,"                                               '[9]
            ret_str = ret_str & "25 Millimeters,"                                       '[10]
            ret_str = ret_str & "8,"                                                    '[11]
            ret_str = ret_str & "2,"                                                    '[12]
            ret_str = ret_str & "2,"                                                    '[13]
            ret_str = ret_str & "8,"                                                    '[14]
            ret_str = ret_str & "0,"                                                    '[15]
            ret_str = ret_str & "0,"                                                    '[16]
            ret_str = ret_str & "0,"                                                    '[17]
            ret_str = ret_str & "1,"                                                    '[18]
            ret_str = ret_str & ","                                                     '[19]
            ret_str = ret_str & ","                                                     '[20]
            ret_str = ret_str & ","                                                     '[21]
            ret_str = ret_str & ","                                                     '[22]
            ret_str = ret_str & ","                                                     '[23]
            ret_str = ret_str & ","                                                     '[24]
            ret_str = ret_str & ","                                                     '[25]
            ret_str = ret_str & ","                                                     '[26]
            ret_str = ret_str & ","                                                     '[27]
            ret_str = ret_str & ","                                                     '[28]
            ret_str = ret_str & "12345.54321"                                           '[29]
        End If
        Return ret_str
    End Function

    ''' <summary>
    ''' Uses the absolute tick count, as decimal text, for the new id. If that text is already in
    ''' ids, it calls again until a new value appears. The caller must append the result to ids
    ''' itself, as ConvertProjectPages does, for later calls to avoid it.
    ''' </summary>
    Public Function NewPageId(ByRef ids() As String) As String
        Dim temp_str As String = ""

        Do
            ' Assigning the number to a String turns it into its decimal text, which Array.IndexOf
            ' then compares with the stored ids.
            temp_str = Math.Abs(GetTickCount())
        Loop While Array.IndexOf(ids, temp_str) > -1

        Return temp_str
    End Function

    ''' <summary>
    ''' Builds a text listing the caption, the active layer name (empty when there is none), and one
    ''' line per layer with its frozen and lock flags. Lines are separated by CRLF and the text ends
    ''' with a dashed rule.
    ''' </summary>
    Public Sub DebugDisplayVDLayerNames(ByRef vd_pro As VectorDraw.Professional.Control.VectorDrawBaseControl, ByVal caption As String)
        Dim counter As Integer
        Dim temp_str As String = ""
        Dim activelayer As String = ""

        temp_str = caption & vbCrLf
        If Not (vd_pro.ActiveDocument.ActiveLayer Is Nothing) Then
            activelayer = vd_pro.ActiveDocument.ActiveLayer.Name
        End If
        temp_str = temp_str & "Activelayer: " & activelayer

        With vd_pro.ActiveDocument.Layers
            For counter = 0 To .Count - 1
                If temp_str > "" Then
                    temp_str = temp_str & vbCrLf
                End If
                temp_str = temp_str & .Item(counter).Name & ", frozen: " & .Item(counter).Frozen & ", lock: " & .Item(counter).Lock
            Next counter
        End With
        temp_str = temp_str & vbCrLf & "--------------------------------------------------------------------"
    End Sub

    ''' <summary>
    ''' Splits the image at file_path into tiles of GLB_TileSize pixels and saves each one as a JPEG
    ''' twice: into the editing folder GLB_TilesPath(0) at GLB_TilesDPI(0), and into the final
    ''' folder GLB_TilesPath(1) at GLB_TilesDPI(1). Both folders are emptied first, and the tile row
    ''' and column counts are stored in the Declare_Module globals. It returns an empty string on
    ''' success, or a message on the first failure, on cancellation or on an exception. The tile
    ''' data file is written only after every tile succeeded.
    ''' </summary>
    Public Function CreateTilesFromImage(ByVal file_path As String, ByVal page_id As String, Optional ByVal no_progress As Boolean = False) As String
        Dim currenti As Single = 0
        Dim increment As Single = Nothing
        Dim sourcerowcount As Integer = 0
        Dim sourcecolcount As Integer = 0
        Dim errstr As String = ""

        Call WriteToLog("                  - CreateTilesFromImage")

        Try

            With FrmMain
                ' DoEvents processes pending window messages so the form stays responsive. The
                ' tile loop calls it again before each tile, which gives an Esc press the chance
                ' to set GLB_EscPressed.
                Call Application.DoEvents()

                file_path = file_path.Trim
                Call WriteToLog("                       - File path: " & file_path)
                Call WriteToLog("                       - JPG quality: " & GLB_TileJPGQuality)

                If (file_path = "") Then
                    Call WriteToLog("                       - Error ")
                    Return "An image path was not specified."
                End If
                If (Not (System.IO.File.Exists(file_path))) Then
                    Return "The image file specified does not exist."
                End If

                ' The Using block disposes the image at the end. Image.FromFile keeps the file
                ' locked until disposal, and the caller deletes this temporary file right after
                ' this method returns.
                Using img As System.Drawing.Image = System.Drawing.Image.FromFile(file_path)

                    If (img Is Nothing) Then
                        Call WriteToLog("                       - Error ")
                        Return "The source image is nothing."
                    End If
                    If (img.Width < 1) Then
                        Call WriteToLog("                       - Error ")
                        Return "Invalid image width."
                    End If
                    If (img.Height < 1) Then
                        Call WriteToLog("                       - Error ")
                        Return "Invalid image height."
                    End If
                    If (Not (Directory.Exists(GLB_TilesPath(0)))) Then
                        If (Not (Directory.Exists(GLB_TilesPath(0)))) Then
                            Call WriteToLog("                       - Error ")
                            Return "The destination directory for the ediing tiles does not exist."
                        End If
                    End If
                    If (Not (Directory.Exists(GLB_TilesPath(1)))) Then
                        If (Not (Directory.Exists(GLB_TilesPath(1)))) Then
                            Call WriteToLog("                       - Error ")
                            Return "The destination directory for the ediing tiles does not exist."
                        End If
                    End If

                    Dim sourcewidth As Integer = img.Width
                    Dim sourceheight As Integer = img.Height

                    Call WriteToLog("                       - Image size: " & sourcewidth & ", " & sourceheight)
                    Call WriteToLog("                       - Tile size: " & GLB_TileSize)

                    ' Ceiling division. A 1000 by 700 image with 256-pixel tiles gives 700 \ 256 =
                    ' 2 rows plus 1 for the 188-pixel remainder, and 1000 \ 256 = 3 columns plus 1
                    ' for the remaining 232, so 3 rows by 4 columns.
                    sourcerowcount = sourceheight \ GLB_TileSize
                    If (sourceheight Mod GLB_TileSize <> 0) Then
                        sourcerowcount = sourcerowcount + 1
                    End If
                    sourcecolcount = sourcewidth \ GLB_TileSize
                    If (sourcewidth Mod GLB_TileSize <> 0) Then
                        sourcecolcount = sourcecolcount + 1
                    End If

                    Call WriteToLog("                       - Rows/cols: " & sourcerowcount & ", " & sourcecolcount)

                    'Clear the folder for this new page.
                    errstr = ClearTileFolder(GLB_TilesPath(0), no_progress)
                    Call WriteToLog("                       - Clear editing tile folder: " & errstr)
                    If (errstr <> "") Then
                        Return errstr
                    End If
                    ' Both folders are emptied before writing, so only this image's tiles remain
                    ' there.
                    errstr = ClearTileFolder(GLB_TilesPath(1), no_progress)
                    Call WriteToLog("                       - Clear final tile folder: " & errstr)
                    If (errstr <> "") Then
                        Return errstr
                    End If

                    Declare_Module.GLB_TilesRowCount(0) = sourcerowcount
                    Declare_Module.GLB_TilesColCount(0) = sourcecolcount
                    Declare_Module.GLB_TilesRowCount(1) = sourcerowcount
                    Declare_Module.GLB_TilesColCount(1) = sourcecolcount

                    'Loop through each tile.
                    Dim tile_source_x As Integer = 0
                    Dim tile_dest_y As Integer = 0
                    Dim tile_width As Integer = 0
                    Dim tile_height As Integer = 0

                    Call WriteToLog("                       - Begin image parse")
                    ' Rows run from the highest number down to 1 while tile_dest_y climbs from 0
                    ' by each finished row's height. With 3 rows of a 700-pixel image, row 3
                    ' starts at 0, row 2 at 256 and row 1 at 512 with height 188. The offset is
                    ' then passed through GetY with GLB_TileDirection to give the source y.
                    For i As Integer = sourcerowcount To 1 Step -1
                        Call WriteToLog("                         - Row: " & i)

                        tile_source_x = 0
                        tile_width = 0
                        ' tile_height still holds the previous row's height here. It is 0 before
                        ' the first row, so the first row starts at offset 0.
                        tile_dest_y = tile_dest_y + tile_height

                        For j As Integer = 1 To sourcecolcount
                            Call WriteToLog("                         - Col: " & j)

                            currenti = currenti + increment
                            If (currenti > 100.0) Then
                                currenti = 100.0
                            End If

                            Call Application.DoEvents()

                            ' On Esc, both folders are emptied again so no partial tile set is
                            ' left behind, and the cancel message is returned.
                            If (Declare_Module.GLB_EscPressed) Then
                                'Clear the folder for this new page.
                                errstr = ClearTileFolder(GLB_TilesPath(0), no_progress)
                                errstr = ClearTileFolder(GLB_TilesPath(1), no_progress)

                                Call WriteToLog("                         - Clear tile folders: ERROR")

                                Return "The process was cancelled."
                            End If

                            ' x advances by the previous tile's width. The last column is trimmed
                            ' to what remains: 232 pixels in the 1000-pixel example.
                            tile_source_x = tile_source_x + tile_width
                            tile_width = Declare_Module.GLB_TileSize
                            If (sourcewidth - tile_source_x < Declare_Module.GLB_TileSize) Then
                                tile_width = sourcewidth - tile_source_x
                            End If

                            tile_height = Declare_Module.GLB_TileSize
                            If (sourceheight - tile_dest_y < Declare_Module.GLB_TileSize) Then
                                tile_height = sourceheight - tile_dest_y
                            End If

                            Call WriteToLog("                         - Tile width/height: " & tile_width & ", " & tile_height)

                            Dim temp_jpgfile As String = ""
                            Dim src_rect As Rectangle = New Rectangle(tile_source_x, GetY(tile_dest_y, Declare_Module.GLB_TileDirection), tile_width, tile_height)

                            Call WriteToLog("                         - Crop rect: " & src_rect.X & ", " & src_rect.Y & ", " & tile_width & ", " & tile_height)

                            Call WriteToLog("                         - Create bitmap")

                            Using cropped_image As New Bitmap(tile_width, tile_height)
                                Call WriteToLog("                         - Create graphics")
                                Using cropped_graphics As Graphics = Graphics.FromImage(cropped_image)
                                    Call WriteToLog("                         - Graphics drawimage")

                                    ' Copies only the source rectangle, pixel for pixel, into the
                                    ' top-left of the tile bitmap, which has exactly that size.
                                    cropped_graphics.DrawImage(img, New Rectangle(0, 0, src_rect.Width, src_rect.Height), src_rect, GraphicsUnit.Pixel)

                                    'Set image formatting values.
                                    'Create an encoder parameter.
                                    Call WriteToLog("                         - Encoder quality")
                                    ' Quality comes from GLB_TileJPGQuality and is handed to the
                                    ' JPEG encoder, which is found by MIME type.
                                    Dim myEncoderParameter_Quality As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(GLB_TileJPGQuality))
                                    Call WriteToLog("                         - ImageCodecInfo")
                                    Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
                                    Call WriteToLog("                         - EncoderParameters")
                                    Dim myEncoderParameters_One As New System.Drawing.Imaging.EncoderParameters(1)
                                    myEncoderParameters_One.Param(0) = myEncoderParameter_Quality

                                    'Create editing tiles.
                                    temp_jpgfile = page_id & "_" & i.ToString & "_" & j.ToString & "_Tile.jpg"
                                    Call WriteToLog("                         - Tile file name: " & temp_jpgfile)
                                    ' Names combine page id, row and column: page id 123, row 3,
                                    ' column 1 gives '123_3_1_Tile.jpg', and both folders use the
                                    ' same name. An existing tile is deleted first. DeleteFile
                                    ' returns a message on failure, and any message stops the run
                                    ' as a locked file.
                                    If (System.IO.File.Exists(System.IO.Path.Combine(GLB_TilesPath(0), temp_jpgfile))) Then
                                        errstr = DeleteFile(System.IO.Path.Combine(GLB_TilesPath(0), temp_jpgfile))
                                        Call WriteToLog("                         - File already exists. Delete file: " & errstr)
                                    End If
                                    If (errstr > "") Then
                                        Return "One or more of the existing editing tile files is locked and could not be overwritten."
                                    End If

                                    Call WriteToLog("                         - Set editing resolution: " & GLB_TilesDPI(0))
                                    ' SetResolution changes only the DPI recorded in the saved
                                    ' file; the pixel size stays the same.
                                    cropped_image.SetResolution(GLB_TilesDPI(0), GLB_TilesDPI(0))
                                    Call WriteToLog("                         - Save image")
                                    cropped_image.Save(System.IO.Path.Combine(GLB_TilesPath(0), temp_jpgfile), myImageCodecInfo, myEncoderParameters_One)
                                    ' The file's existence is checked after Save, as a second
                                    ' signal of failure besides an exception.
                                    If (Not (File.Exists(System.IO.Path.Combine(GLB_TilesPath(0), temp_jpgfile)))) Then
                                        Call WriteToLog("                               - ERROR")

                                        Return "Errors occurred while trying to create an editing background image file."
                                    End If

                                    'Create final tiles.
                                    If (System.IO.File.Exists(System.IO.Path.Combine(GLB_TilesPath(1), temp_jpgfile))) Then
                                        errstr = DeleteFile(System.IO.Path.Combine(GLB_TilesPath(1), temp_jpgfile))
                                        Call WriteToLog("                         - File already exists. Delete file: " & errstr)
                                    End If
                                    If (errstr > "") Then
                                        Return "One or more of the existing final tile files is locked and could not be overwritten."
                                    End If

                                    Call WriteToLog("                         - Set final resolution: " & GLB_TilesDPI(1))
                                    cropped_image.SetResolution(GLB_TilesDPI(1), GLB_TilesDPI(1))
                                    Call WriteToLog("                         - Save image")
                                    cropped_image.Save(System.IO.Path.Combine(GLB_TilesPath(1), temp_jpgfile), myImageCodecInfo, myEncoderParameters_One)
                                    If (Not (File.Exists(System.IO.Path.Combine(GLB_TilesPath(1), temp_jpgfile)))) Then
                                        Call WriteToLog("                               - ERROR")

                                        Return "Errors occurred while trying to create a final background image file."
                                    End If
                                    Call WriteToLog("                               - SUCCESS")
                                    myEncoderParameters_One.Dispose()
                                End Using
                            End Using
                        Next j
                    Next i
                End Using
            End With '======================================================================================================================================

            'Create an XML data file.
            Call WriteToLog("                       - CreateTileDataFile")
            ' Reached only after every tile was written to both folders; any earlier return skips
            ' the data file.
            CreateTilesDataFile()
        Catch ex As Exception
            Call WriteToLog("                       - Exception thrown")
            Return "Exception: " & ex.Message
        End Try

        Return ""
    End Function

    ''' <summary>
    ''' Appends to the global list by growing it to Count, which is the old upper bound plus one,
    ''' and storing at the new last index. The global must already hold an array. The data file
    ''' writer skips slot 0.
    ''' </summary>
    Public Sub AddToFoldersCreatedArray(ByVal folder_path As String)
        ReDim Preserve GLB_ConvertFoldersCreated(GLB_ConvertFoldersCreated.Count)
        GLB_ConvertFoldersCreated(GLB_ConvertFoldersCreated.GetUpperBound(0)) = folder_path.Trim
    End Sub

    ''' <summary>
    ''' Same append pattern as AddToFoldersCreatedArray, for the list of created files. Paths are
    ''' trimmed before they are stored.
    ''' </summary>
    Public Sub AddToFilesCreatedArray(ByVal file_path As String)
        ReDim Preserve GLB_ConvertFilesCreated(GLB_ConvertFilesCreated.Count)
        GLB_ConvertFilesCreated(GLB_ConvertFilesCreated.GetUpperBound(0)) = file_path.Trim
    End Sub

    ''' <summary>
    ''' Fills project_info from PROJECTINFOPROPERTIES. Pair values (scale ratio, display formats,
    ''' accuracy and the symbol list formats) are read as PropValue(0) and PropValue(1). Under On
    ''' Error Resume Next, a missing property or a bad value skips only that assignment while its
    ''' log line still runs, so the field keeps its New(True) default.
    ''' </summary>
    Public Sub ReadV4ProjectMeasurementInfoProperties(ByRef project_info As ProjectMeasurementType)
        On Error Resume Next

        Call WriteToLog("")
        Call WriteToLog("ReadV4ProjectMeasurementInfoProperties")

        project_info = New ProjectMeasurementType(True)

        Dim projectinfo_object As vdFigures.vdRect
        Dim xprop As vdObjects.vdXProperty
        projectinfo_object = GetMainPropertyObject(FrmMain.VDMain.BaseControl, "PROJECTINFOPROPERTIES", 0)
        Call WriteToLog("      - GetMainPropertyObject = " & Not (projectinfo_object Is Nothing))

        If (Not (projectinfo_object Is Nothing)) Then
            xprop = projectinfo_object.XProperties.FindName("MEASUREMENTSCALE")
            project_info.MeasurementScale = xprop.PropValue
            Call WriteToLog("      - MeasurementScale: " & project_info.MeasurementScale)

            xprop = projectinfo_object.XProperties.FindName("SCALERATIO")
            project_info.ScaleRatio(0) = xprop.PropValue(0)
            project_info.ScaleRatio(1) = xprop.PropValue(1)
            Call WriteToLog("      - ScaleRatio: " & project_info.ScaleRatio(0) & ":" & project_info.ScaleRatio(1))

            xprop = projectinfo_object.XProperties.FindName("DISPLAYFORMAT")
            project_info.DefaultMeasurementDisplayFormat(0) = xprop.PropValue(0)
            project_info.DefaultMeasurementDisplayFormat(1) = xprop.PropValue(1)
            Call WriteToLog("      - DefaultMeasurementFormats: " & project_info.DefaultMeasurementDisplayFormat(0) & ", " & project_info.DefaultMeasurementDisplayFormat(1))
            xprop = projectinfo_object.XProperties.FindName("DISPLAYFORMATFRACTION")
            project_info.DefaultMeasurementDisplayFormatFraction = xprop.PropValue
            Call WriteToLog("      - DisplayFormatFraction: " & project_info.DefaultMeasurementDisplayFormatFraction)
            xprop = projectinfo_object.XProperties.FindName("DISPLAYFORMATACCURACY")
            project_info.DefaultMeasurementDisplayFormatAccuracy(0) = xprop.PropValue(0)
            project_info.DefaultMeasurementDisplayFormatAccuracy(1) = xprop.PropValue(1)
            Call WriteToLog("      - DisplayFormatAccuracy: " & project_info.DefaultMeasurementDisplayFormatAccuracy(0) & ", " & project_info.DefaultMeasurementDisplayFormatAccuracy(1))

            xprop = projectinfo_object.XProperties.FindName("SYMBOLLISTNOFORMAT")
            project_info.DefaultSymbolListNoMeasurementFormat(0) = xprop.PropValue(0)
            project_info.DefaultSymbolListNoMeasurementFormat(1) = xprop.PropValue(1)
            Call WriteToLog("      - SymbolListNoFormat: " & project_info.DefaultSymbolListNoMeasurementFormat(0) & ", " & project_info.DefaultSymbolListNoMeasurementFormat(1))
            xprop = projectinfo_object.XProperties.FindName("SYMBOLLISTSMALLFORMAT")
            project_info.DefaultSymbolListSmallMeasurementFormat(0) = xprop.PropValue(0)
            project_info.DefaultSymbolListSmallMeasurementFormat(1) = xprop.PropValue(1)
            Call WriteToLog("      - SymbolListSmallFormat: " & project_info.DefaultSymbolListSmallMeasurementFormat(0) & ", " & project_info.DefaultSymbolListSmallMeasurementFormat(1))
            xprop = projectinfo_object.XProperties.FindName("SYMBOLLISTLARGEFORMAT")
            project_info.DefaultSymbolListLargeMeasurementFormat(0) = xprop.PropValue(0)
            project_info.DefaultSymbolListLargeMeasurementFormat(1) = xprop.PropValue(1)
            Call WriteToLog("      - SymbolListLargeFormat: " & project_info.DefaultSymbolListLargeMeasurementFormat(0) & ", " & project_info.DefaultSymbolListLargeMeasurementFormat(1))
            xprop = projectinfo_object.XProperties.FindName("SYMBOLLISTFORMATFRACTION")
            project_info.DefaultSymbolListMeasurementFormatFraction = xprop.PropValue
            Call WriteToLog("      - SymbolListFormatFraction: " & project_info.DefaultSymbolListMeasurementFormatFraction)
            projectinfo_object = Nothing
            xprop = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the FILEVERSION property as a Single, or 0 when the property rect or the property is
    ''' missing. A stored 0 is reported as 1.01 when the rect carries any properties.
    ''' </summary>
    Public Function GetProjectVersion() As Single
        Dim ret_single As Single = 0.0
        Dim fileversion_info As vdFigures.vdRect
        Dim xprop As vdObjects.vdXProperty

        fileversion_info = GetMainPropertyObject(FrmMain.VDMain.BaseControl, "VERSIONINFOPROPERTIES", 0)
        If (Not (fileversion_info Is Nothing)) Then
            With fileversion_info
                xprop = .XProperties.FindName("FILEVERSION")
                If (Not (xprop Is Nothing)) Then
                    ret_single = xprop.PropValue
                    If (ret_single = 0.0) Then
                        If (.XProperties.Count > 0) Then
                            ret_single = 1.01 'There were not changes made to V4 for v5x1. This is an old project.
                        Else
                            ret_single = 1.0
                        End If
                    End If
                End If
            End With
        End If
        xprop = Nothing
        fileversion_info = Nothing

        Return ret_single
    End Function

    ''' <summary>
    ''' Marks the project as version 1.3 and moves the inventory strings read by
    ''' ReadV4ProjectVersionInfoProperties into sectioned properties of at most 250 characters. It
    ''' then removes the old single INVENTORYINDEXSTRING and INVENTORYQUANTITYSTRING properties. It
    ''' depends on GLB_ConvertV4VersionInfo having been filled earlier in the same run.
    ''' ADDITIONALINVENTORYLISTITEMIDS gets an empty string, which writes only a section count of 0.
    ''' </summary>
    Public Sub WriteProjectVersionInfo()
        Dim fileversion_info As vdFigures.vdRect
        Dim xprop As vdObjects.vdXProperty

        fileversion_info = GetMainPropertyObject(FrmMain.VDMain.BaseControl, "VERSIONINFOPROPERTIES", 0)
        If (Not (fileversion_info Is Nothing)) Then
            With fileversion_info
                xprop = .XProperties.FindName("FILEVERSION")
                If (Not (xprop Is Nothing)) Then
                    xprop.PropValue = 1.3
                End If

                Call WriteSectionedStringToXProp(fileversion_info, "ADDITIONALINVENTORYINDEXES", GLB_ConvertV4VersionInfo.InventoryIndexString.Trim, 250)
                Call WriteSectionedStringToXProp(fileversion_info, "ADDITIONALINVENTORYQTY", GLB_ConvertV4VersionInfo.InventoryQuantityString.Trim, 250)
                Call WriteSectionedStringToXProp(fileversion_info, "ADDITIONALINVENTORYLISTITEMIDS", "", 250)

                xprop = .XProperties.FindName("INVENTORYINDEXSTRING")
                If Not (xprop Is Nothing) Then
                    .XProperties.RemoveItem(xprop)
                End If

                xprop = .XProperties.FindName("INVENTORYQUANTITYSTRING")
                If Not (xprop Is Nothing) Then
                    .XProperties.RemoveItem(xprop)
                End If
            End With
        End If
        xprop = Nothing
        fileversion_info = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the data file at file_path with four CRLF-ended lines: Result, ResultMsg, Files and
    ''' Folders, with the two lists comma-joined from index 1 upward. Returns an empty string, or a
    ''' message if the old file cannot be deleted or writing throws.
    ''' </summary>
    Public Function CreateNewProjectConversionDataFile(ByVal file_path As String, ByVal err_level As Integer, ByVal error_string As String, ByRef files_created() As String, ByRef folders_created() As String) As String
        Dim counter As Integer = 0

        Try
            If (System.IO.File.Exists(file_path)) Then
                If (DeleteFile(file_path) > "") Then
                    Return "Unable to delete existing data file."
                End If
            End If

            Using sw = New StreamWriter(file_path)
                Dim temp_str As String = ""
                Dim temp_file As String = ""
                Dim temp_folder As String = ""

                ' CInt of a Boolean gives -1 for True and 0 for False. The line therefore reads
                ' 'Result:-1' for any non-zero err_level, a positive step count included, and
                ' 'Result:0' only for 0.
                temp_str = "Result:" & CInt(err_level <> 0) & vbCrLf
                temp_str = temp_str & "ResultMsg:" & error_string & vbCrLf

                'Write file names.
                temp_file = ""
                ' Slot 0 is skipped; AddToFilesCreatedArray and AddToFoldersCreatedArray append
                ' after it.
                For counter = 1 To files_created.GetUpperBound(0)
                    If (temp_file > "") Then
                        temp_file = temp_file & ","
                    End If

                    temp_file = temp_file & files_created(counter)
                Next counter
                temp_str = temp_str & "Files:" & temp_file & vbCrLf

                'Write folder names.
                temp_folder = ""
                For counter = 1 To folders_created.GetUpperBound(0)
                    If (temp_folder > "") Then
                        temp_folder = temp_folder & ","
                    End If

                    temp_folder = temp_folder & folders_created(counter)
                Next counter
                temp_str = temp_str & "Folders:" & temp_folder & vbCrLf

                sw.Write(temp_str)
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try

        Return ""
    End Function

    'This will give image objects without an image definition an empty one.
    Public Function FixVDImages(ByVal convertprocess_type As Integer) As Object
        ' In convert mode it changes each image without an ImageDefinition, in the active layout
        ' and in every block, and returns 0. In any other mode it changes nothing and returns the
        ' number of layout entities plus all block entities. Any exception returns -1. The result
        ' is typed Object, and ConvertProject only tests whether it is negative.
        Dim counter As Integer
        Dim counter2 As Integer
        Dim entities_total As Integer = 0
        Dim vdimage As vdFigures.vdImage = Nothing

        Try
            With FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities
                If (convertprocess_type = CONVERTPROCESS_convert) Then
                    Call SetProgressbarText("Updating all images ...")

                    For counter = 0 To .Count - 1
                        If .Item(counter)._TypeName.ToUpper = "VDIMAGE" Then
                            vdimage = .Item(counter)

                            If (vdimage.ImageDefinition Is Nothing) Then
                                vdimage.ImageDefinition = New vdPrimaries.vdImageDef()
                                vdimage.Update()
                            End If
                        End If
                    Next counter
                Else
                    entities_total = .Count
                End If
            End With

            With FrmMain.VDMain.BaseControl.ActiveDocument.Blocks
                For counter2 = 0 To .Count - 1
                    If (convertprocess_type = CONVERTPROCESS_convert) Then
                        For counter = 0 To .Item(counter2).Entities.Count - 1
                            If .Item(counter2).Entities.Item(counter)._TypeName.ToUpper = "VDIMAGE" Then
                                vdimage = .Item(counter2).Entities.Item(counter)

                                If (vdimage.ImageDefinition Is Nothing) Then
                                    vdimage.ImageDefinition = New vdPrimaries.vdImageDef()
                                    vdimage.Update()
                                End If
                            End If
                        Next counter
                    Else
                        entities_total = entities_total + .Item(counter2).Entities.Count
                    End If
                Next counter2
            End With
        Catch ex As Exception
            Return -1
        Finally
            vdimage = Nothing
        End Try

        Return entities_total
    End Function

    'Because there are instances where the paper will slice through an object we will need
    'to find all of the empty areas on a sheet so that we can cut the object where appropriate and
    'locate each piece of dangling object onto a page.
    'Returns all extra empty areas for the specific page selected.
    Public Function GetEmptySpaceAreaForPage(ByRef entire_boundary As Box, ByRef page_boundaries() As Box, ByVal page_index As Integer) As Box()
        ' Finds up to four strips around page page_index that lie outside it. The left and right
        ' strips span the page's height. The strips beyond Max.y and below Min.y span the full
        ' width, including the left and right strips, so the corners are covered too. Each strip
        ' reaches to the first other page on that side in the same row (same Max.y) or column
        ' (same Min.x), taken in index order, or else to the drawing extent in entire_boundary.
        ' Strips of zero width or height are dropped. The result keeps slot 0 unused and lists
        ' strips from index 1 in the order left, right, Max.y side, Min.y side.
        Dim counter As Integer
        Dim pnt1 As gPoint = New gPoint()
        Dim pnt2 As gPoint = New gPoint()
        Dim found_item As Boolean = False
        Dim empty_area_count As Integer = 0
        Dim empty_area_index As Integer = 0
        Dim proposed_empty_areas(3) As Box
        Dim return_empty_areas(0) As Box

        If Not (entire_boundary Is Nothing) And page_boundaries.GetUpperBound(0) > 0 Then
            '###################################################################
            '## FIND FIRST EMPTY AREA LEFT/RIGHT
            'Move first point to top of cell.
            pnt1.x = page_boundaries(page_index).Min.x
            pnt1.y = page_boundaries(page_index).Min.y
            'Move second point to bottom of cell.
            pnt2.x = page_boundaries(page_index).Min.x
            pnt2.y = page_boundaries(page_index).Max.y
            'Find any invisible areas to the left using the entity bounding region.
            found_item = False
            'Group points with entity boundaries to find closest left point.
            For counter = 1 To page_boundaries.GetUpperBound(0)
                ' Example: for a page (0,0)-(10,8) with no page to its left in the same row and
                ' entire_boundary.Min.x = -3, the left strip runs from x -3 to 0 and y 0 to 8. A
                ' same-row page ending at x -1 would stop the strip at -1 instead.
                If (page_index <> counter) Then
                    If (page_boundaries(counter).Max.y = page_boundaries(page_index).Max.y) Then
                        If (page_boundaries(counter).Max.x <= pnt1.x) Then
                            found_item = True
                            pnt1.x = page_boundaries(counter).Max.x
                            Exit For
                        End If
                    End If
                End If
            Next counter
            'Check entire drawing for left extents of the box.
            If (found_item = False) Then
                ' The drawing extent can only widen the strip. If the drawing reaches no further
                ' left than the page, pnt1.x stays at the page edge and the strip is dropped
                ' below.
                If (entire_boundary.Min.x < pnt1.x) Then
                    pnt1.x = entire_boundary.Min.x
                End If
            End If
            If (pnt1.x <> pnt2.x) Then proposed_empty_areas(0) = New Box(pnt1, pnt2)

            'Move first point to top of cell.
            pnt1.x = page_boundaries(page_index).Max.x
            pnt1.y = page_boundaries(page_index).Min.y
            'Move second point to bottom of cell.
            pnt2.x = page_boundaries(page_index).Max.x
            pnt2.y = page_boundaries(page_index).Max.y
            'Find any invisible areas to the right using the entity bounding region.
            found_item = False
            'Group points with entity boundaries to find closest right point.
            For counter = 1 To page_boundaries.GetUpperBound(0)
                If (page_index <> counter) Then
                    If (page_boundaries(counter).Max.y = page_boundaries(page_index).Max.y) Then
                        If (page_boundaries(counter).Min.x >= pnt2.x) Then
                            found_item = True
                            pnt2.x = page_boundaries(counter).Min.x
                            Exit For
                        End If
                    End If
                End If
            Next counter
            'Check entire drawing for right extents of the box.
            If (found_item = False) Then
                If (entire_boundary.Max.x > pnt2.x) Then
                    pnt2.x = entire_boundary.Max.x
                End If
            End If
            If (pnt1.x <> pnt2.x) Then proposed_empty_areas(1) = New Box(pnt1, pnt2)

            '###################################################################
            '## FIND SECOND EMPTY AREA BELOW
            If (proposed_empty_areas(0) Is Nothing) Then
                ' The Max.y strip spans from the left strip's Min.x, or the page's Min.x when
                ' there is no left strip, to the right strip's Max.x, or the page's Max.x. Its far
                ' edge is the first same-column page whose Min.y is at or beyond the page's Max.y,
                ' else entire_boundary.Max.y. Example: page (0,0)-(10,8), a left strip from -3, no
                ' right strip, drawing Max.y 12 and no page beyond gives (-3,8)-(10,12).
                pnt1.x = page_boundaries(page_index).Min.x
            Else
                pnt1.x = proposed_empty_areas(0).Min.x
            End If
            If (proposed_empty_areas(1) Is Nothing) Then
                pnt2.x = page_boundaries(page_index).Max.x
            Else
                pnt2.x = proposed_empty_areas(1).Max.x
            End If

            'Move first point to top of cell.
            pnt1.y = page_boundaries(page_index).Max.y
            'Move second point to bottom of cell.
            pnt2.y = page_boundaries(page_index).Max.y
            'Find any invisible areas to the bottom using the entity bounding region.
            found_item = False
            'Group points with entity boundaries to find closest top point.
            For counter = 1 To page_boundaries.GetUpperBound(0)
                If (page_index <> counter) Then
                    If (page_boundaries(counter).Min.x = page_boundaries(page_index).Min.x) Then
                        If (page_boundaries(counter).Min.y >= pnt2.y) Then
                            found_item = True
                            pnt2.y = page_boundaries(counter).Min.y
                            Exit For
                        End If
                    End If
                End If
            Next counter
            'Check entire drawing for bottom extents of the box.
            If (found_item = False) Then
                If (entire_boundary.Max.y > pnt2.y) Then
                    pnt2.y = entire_boundary.Max.y
                End If
            End If
            If (pnt1.y <> pnt2.y) Then proposed_empty_areas(2) = New Box(pnt1, pnt2)
        End If

        '###################################################################
        '## FIND FIRST EMPTY AREA ABOVE
        If (proposed_empty_areas(0) Is Nothing) Then
            ' The Min.y strip is built the same way toward smaller y. It ends at a same-column
            ' page whose Max.y is at or below the page's Min.y, else at entire_boundary.Min.y.
            pnt1.x = page_boundaries(page_index).Min.x
        Else
            pnt1.x = proposed_empty_areas(0).Min.x
        End If
        If (proposed_empty_areas(1) Is Nothing) Then
            pnt2.x = page_boundaries(page_index).Max.x
        Else
            pnt2.x = proposed_empty_areas(1).Max.x
        End If

        'Move first point to top of cell.
        pnt1.y = page_boundaries(page_index).Min.y
        'Move second point to bottom of cell.
        pnt2.y = page_boundaries(page_index).Min.y
        'Find any invisible areas to the bottom using the entity bounding region.
        found_item = False
        'Group points with entity boundaries to find closest top point.
        For counter = 1 To page_boundaries.GetUpperBound(0)
            If (page_index <> counter) Then
                If (page_boundaries(counter).Min.x = page_boundaries(page_index).Min.x) Then
                    If (page_boundaries(counter).Max.y <= pnt1.y) Then
                        found_item = True
                        pnt1.y = page_boundaries(counter).Max.y
                        Exit For
                    End If
                End If
            End If
        Next counter
        'Check entire drawing for bottom extents of the box.
        If (found_item = False) Then
            If (entire_boundary.Min.y < pnt1.y) Then
                pnt1.y = entire_boundary.Min.y
            End If
        End If
        If (pnt1.y <> pnt2.y) Then proposed_empty_areas(3) = New Box(pnt1, pnt2)

        'Accumulate total number of extra analyzed cells.
        For counter = 0 To proposed_empty_areas.GetUpperBound(0)
            If Not (proposed_empty_areas(counter) Is Nothing) Then
                empty_area_count = empty_area_count + 1
            End If
        Next counter

        'Convert proposed table to real table.
        ReDim Preserve return_empty_areas(empty_area_count)
        ' Non-empty proposals are copied into index 1 upward, after they were counted above.
        ' ConvertProjectPages' pass index minus 2 therefore lands on the right strip.
        For counter = 0 To proposed_empty_areas.GetUpperBound(0)
            If Not (proposed_empty_areas(counter) Is Nothing) Then
                empty_area_index = empty_area_index + 1
                return_empty_areas(empty_area_index) = New Box(proposed_empty_areas(counter))
            End If
        Next counter

        Return return_empty_areas
    End Function

    ''' <summary>
    ''' Opens file_path into FrmMain's active document. Returns an empty string on success, or a
    ''' message for a blank path, a missing file or a failed open. The existence check runs before
    ''' Open so that a missing file gets its own message.
    ''' </summary>
    Function OpenVDFFile(ByVal file_path As String) As String
        Call WriteToLog("Path: " & file_path)

        If (file_path.Trim = "") Then
            Return "A  path was not specified."
        End If

        If (Not (System.IO.File.Exists(file_path))) Then
            Return "The file specified could not be found."
        End If

        If Not (FrmMain.VDMain.BaseControl.ActiveDocument.Open(file_path)) Then
            Return "The file could not be loaded."
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Fills version_info from VERSIONINFOPROPERTIES. It runs without On Error Resume Next, and
    ''' apart from the two inventory strings it reads each FindName result directly, so every listed
    ''' property must exist or the exception reaches the caller. If the property rect itself is
    ''' missing, the New(True) defaults remain.
    ''' </summary>
    Public Sub ReadV4ProjectVersionInfoProperties(ByRef version_info As V4VersionInfoType)
        Call WriteToLog("")
        Call WriteToLog("ReadV4ProjectVersionInfoProperties")

        version_info = New V4VersionInfoType(True)

        Dim versioninfo_object As vdFigures.vdRect
        Dim xprop As vdObjects.vdXProperty
        versioninfo_object = GetMainPropertyObject(FrmMain.VDMain.BaseControl, "VERSIONINFOPROPERTIES", 0)
        Call WriteToLog("      - GetMainPropertyObject = " & Not (versioninfo_object Is Nothing))

        If Not (versioninfo_object Is Nothing) Then
            xprop = versioninfo_object.XProperties.FindName("FILEVERSION")
            version_info.FileVersion = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("DESIGNPLATFORM")
            version_info.DesignPlatform = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("EDITLOCKLEVEL")
            version_info.EditLockLevel = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("PRINTLOCKLEVEL")
            version_info.PrintLockLevel = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("EXPORTLOCKLEVEL")
            version_info.ExportLockLevel = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("OWNERNAME")
            version_info.OwnerName = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERCOMPANY")
            version_info.OwnerCompany = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERADDRESS1")
            version_info.OwnerAddress1 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERADDRESS2")
            version_info.OwnerAddress2 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERADDRESS3")
            version_info.OwnerAddress3 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERADDRESS4")
            version_info.OwnerAddress4 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERPHONE")
            version_info.OwnerPhone = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNEREMAIL")
            version_info.OwnerEMail = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERWEB")
            version_info.OwnerWEB = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERNOTE")
            version_info.OwnerNote = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("CREATENAME")
            version_info.CreateName = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("CREATETIME")
            version_info.CreateTime = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("CREATEDATE")
            version_info.CreateDate = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("MODIFYNAMES")
            version_info.ModifyNames = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("MODIFYTIMES")
            version_info.ModifyTimes = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("MODIFYDATES")
            version_info.ModifyDates = xprop.PropValue

            ' The four lock passwords go into AccessPassword slots 2, 3, 4 and 1, in the order
            ' edit, print, export, owner info.
            xprop = versioninfo_object.XProperties.FindName("EDITLOCKPASSWORD")
            version_info.AccessPassword(2) = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("PRINTLOCKPASSWORD")
            version_info.AccessPassword(3) = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXPORTLOCKPASSWORD")
            version_info.AccessPassword(4) = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("OWNERINFOPASSWORD")
            version_info.AccessPassword(1) = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("FLAGBITS")
            version_info.FlagBits = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("EXTRASTRING1")
            version_info.ExtraString1 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXTRASTRING2")
            version_info.ExtraString2 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXTRALONG1")
            version_info.ExtraLong1 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXTRALONG2")
            version_info.ExtraLong2 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXTRADOUBLE1")
            version_info.ExtraDouble1 = xprop.PropValue
            xprop = versioninfo_object.XProperties.FindName("EXTRADOUBLE2")
            version_info.ExtraDouble2 = xprop.PropValue

            xprop = versioninfo_object.XProperties.FindName("INVENTORYINDEXSTRING")
            If Not (xprop Is Nothing) Then
                version_info.InventoryIndexString = Trim(xprop.PropValue)
            Else
                version_info.InventoryIndexString = ""
            End If

            xprop = versioninfo_object.XProperties.FindName("INVENTORYQUANTITYSTRING")
            ' The quantity string is kept only when the property exists and a non-empty index
            ' string was read; otherwise it is set to an empty string.
            If Not (xprop Is Nothing) And version_info.InventoryIndexString > "" Then
                version_info.InventoryQuantityString = Trim(xprop.PropValue)
            Else
                version_info.InventoryQuantityString = ""
            End If
            versioninfo_object = Nothing
            xprop = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Splits data_string into chunks of at most max_stringlen characters and stores them as the
    ''' base name plus 'SECTION_1', 'SECTION_2' and so on, with the chunk total under the base name
    ''' plus 'SECTIONCOUNT'. Each property is created or overwritten, and the base name is trimmed
    ''' and upper-cased. Returns the number of sections written: 0 for an empty string or a Nothing
    ''' rect. max_stringlen must be positive because it is used as a divisor. Section properties
    ''' numbered above the new count are left untouched, so readers must go by SECTIONCOUNT.
    ''' </summary>
    Public Function WriteSectionedStringToXProp(ByRef vd_rect As vdFigures.vdRect, ByVal base_propname As String, ByVal data_string As String, Optional ByVal max_stringlen As Long = 250L) As Long
        Dim counter As Long
        Dim count As Long
        Dim starti As Long
        Dim endi As Long
        Dim section_str As String
        Dim ret_long As Long = 0L
        Dim sectioncount As Long = 0L
        Dim xprop As vdObjects.vdXProperty

        If Not (vd_rect Is Nothing) Then
            base_propname = UCase(Trim(base_propname))
            ' Example: 600 characters with the default 250 gives 600 \ 250 = 2 full sections plus
            ' 1 for the 100 characters left, so 3.
            sectioncount = Len(data_string) \ max_stringlen
            If (Len(data_string) Mod max_stringlen <> 0) Then
                sectioncount = sectioncount + 1
            End If

            'Init the string arrays.
            xprop = vd_rect.XProperties.FindName(base_propname & "SECTIONCOUNT")
            If (xprop Is Nothing) Then
                vd_rect.XProperties.Add(base_propname & "SECTIONCOUNT", sectioncount)
            Else
                xprop.PropValue = sectioncount
            End If

            'Write the text into each string array sevared.
            starti = 0
            endi = 0

            ' Mid is 1-based. With 600 characters the sections cover 1 to 250, 251 to 500 and 501
            ' to 600, the last end clamped to the string length.
            For counter = 1 To sectioncount
                starti = endi + 1
                endi = starti + (max_stringlen - 1)
                If (endi > Len(data_string)) Then
                    endi = Len(data_string)
                End If
                section_str = Mid(data_string, starti, endi - starti + 1)

                xprop = vd_rect.XProperties.FindName(base_propname & "SECTION_" & counter)
                If (xprop Is Nothing) Then
                    vd_rect.XProperties.Add(base_propname & "SECTION_" & counter, section_str)
                Else
                    xprop.PropValue = section_str
                End If
                count = count + 1
            Next
            ret_long = count
            xprop = Nothing
        End If
        Return ret_long
    End Function
End Module
