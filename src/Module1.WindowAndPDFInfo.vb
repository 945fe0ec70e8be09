' Saves and restores form window bounds in an INI file, works out page sizes of a PDF that allow
' for page rotation, and reports PDF metadata and security settings. GetINIFormScreenPosition
' reads the five keys that SaveINIFormPosition writes under the same section, using
' GLB_INIFilePath for both. The PDF routines open files through the direct-access or analysis
' calls of the PDF library and release the handle before returning. GetPDFFileInfo turns numeric
' security codes into text through GLB_PDFSecurityInfoResults, so LoadPDFSecurityInfoResults must
' fill that table first. GetBackgroundInsertScaleForPageDimension sizes GLB_BackgroundImageInsert
' against GLB_PageBoundary.
Imports VectorDraw.Actions
Imports VectorDraw.Serialize
Imports VectorDraw.Professional
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.CommandLine
Imports VectorDraw.Professional.Controls
Imports VectorDraw.Professional.Dialogs
Imports VectorDraw.Professional.ToolClasses
Imports VectorDraw.Render
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports VectorDraw.Professional.vdCollections
Imports DevExpress.LookAndFeel
Imports DevExpress.Skins
Imports DebenuPDFLibrary64AX1811

Partial Module Module1

    ''' <summary>
    ''' Index values for the Win32 GetWindowLong/SetWindowLong family. The negative values select
    ''' window data, and the DWLP_ values are offsets into a dialog's extra window data.
    ''' </summary>
    Public Enum WindowLongFlags As Integer
        GWL_EXSTYLE = -20
        GWLP_HINSTANCE = -6
        GWLP_HWNDPARENT = -8
        GWL_ID = -12
        GWL_STYLE = -16
        GWL_USERDATA = -21
        GWL_WNDPROC = -4
        DWLP_USER = &H8
        DWLP_MSGRESULT = &H0
        DWLP_DLGPROC = &H4
    End Enum

    ''' <summary>
    ''' Reads Left, Top, Width and Height from section key_name, falling back to the defaults for
    ''' missing keys. It raises the size to min_size and moves a rectangle lying wholly off its
    ''' screen back so that min_visiblepixels of it show. If frm is given, it applies the bounds to
    ''' frm and loads the stored Maximized flag. The rectangle is returned either way.
    ''' </summary>
    Public Function GetINIFormScreenPosition(ByVal key_name As String, ByVal default_location As Point, ByVal default_size As Size, ByRef min_size As Size, ByVal min_visiblepixels As Integer, Optional ByRef frm As Form = Nothing) As Rectangle
        Try

            Dim ini As New IniFile(GLB_INIFilePath)
            Dim form_left As Integer = ini.GetInteger(key_name, "Left", default_location.X, "")
            Dim form_top As Integer = ini.GetInteger(key_name, "Top", default_location.Y, "")
            Dim form_width As Integer = ini.GetInteger(key_name, "Width", default_size.Width, "")
            Dim form_height As Integer = ini.GetInteger(key_name, "Height", default_size.Height, "")

            ' Only a lower limit applies: a stored width of 200 with a minimum of 400 becomes 400,
            ' and a large stored size is kept as it is.
            If form_width < min_size.Width Then form_width = min_size.Width
            If form_height < min_size.Height Then form_height = min_size.Height

            Dim frm_rect As Rectangle = New Rectangle
            frm_rect.Location = New POINT(form_left, form_top)
            frm_rect.Size = New Size(form_width, form_height)

            ' Screen.FromRectangle picks the display holding the largest part of the rectangle, or
            ' the nearest one when none does. Rectangle.Intersect returns an empty rectangle when
            ' the two don't overlap.
            Dim form_screen As Screen = Screen.FromRectangle(frm_rect)
            Dim intersection As Rectangle = Rectangle.Intersect(form_screen.Bounds, frm_rect)

            ' An empty intersection has zero width and zero height together, so this block and the
            ' vertical one both run. Each moves the rectangle only along its own axis, and only if
            ' it lies past that axis's edge.
            If intersection.Width = 0 Then
                ' The -1 makes the right edge inclusive. With screen 0..1920, min_visiblepixels
                ' 50, width 800 and left -1000, the right edge is -201 < 50, so left becomes
                ' 50-800 = -750. That leaves columns 0..49 on screen.
                If frm_rect.Location.X + frm_rect.Width - 1 < form_screen.Bounds.Left + min_visiblepixels Then
                    frm_rect.Location = New POINT(form_screen.Bounds.Left + min_visiblepixels - frm_rect.Width, frm_rect.Location.Y)
                ElseIf frm_rect.Location.X > form_screen.Bounds.Right - min_visiblepixels Then
                    frm_rect.Location = New POINT(form_screen.Bounds.Right - min_visiblepixels, frm_rect.Location.Y)
                End If
            End If

            ' Same rule vertically: a form wholly above the screen is moved so that its bottom
            ' min_visiblepixels rows show, and one wholly below so that its top rows show.
            If intersection.Height = 0 Then
                If frm_rect.Location.Y + frm_rect.Height - 1 < form_screen.Bounds.Top + min_visiblepixels Then
                    frm_rect.Location = New POINT(frm_rect.Location.X, form_screen.Bounds.Top + min_visiblepixels - frm_rect.Height)
                ElseIf frm_rect.Location.Y > form_screen.Bounds.Bottom - min_visiblepixels Then
                    frm_rect.Location = New POINT(frm_rect.Location.X, form_screen.Bounds.Bottom - min_visiblepixels)
                End If
            End If

            If frm IsNot Nothing Then
                ' The state is forced to Normal first so that Location and Size set the restored
                ' bounds and not those of a maximized window.
                frm.WindowState = FormWindowState.Normal
                frm.Location = New System.Drawing.Point(frm_rect.Left, frm_rect.Top)
                frm.Size = New Size(frm_rect.Width, frm_rect.Height)

                ' The Maximized flag is not applied here; it goes to GLB_StartupSetFormMaximized
                ' for the caller to act on. It is read only when a form is passed.
                GLB_StartupSetFormMaximized = ini.GetInteger(key_name, "Maximized", 0, "")

            End If

            Return frm_rect

        Catch ex As Exception
            ' On any exception the defaults are returned unchanged, without the min_size check or
            ' screen adjustment, and the form and global are left as they were.
            Dim frm_rect As Rectangle = New Rectangle
            frm_rect.Location = New POINT(default_location.X, default_location.Y)
            frm_rect.Size = New Size(default_size.Width, default_size.Height)
            Return frm_rect
        End Try
    End Function

    ''' <summary>
    ''' Writes the five keys that GetINIFormScreenPosition reads. For a maximized form it stores
    ''' RestoreBounds, so a later restore gets the normal-state size and the maximized flag
    ''' separately. Errors are swallowed.
    ''' </summary>
    Public Sub SaveINIFormPosition(ByVal key_name As String, ByRef frm As Form)

        ' With no form there is nothing to save, so the INI file is not opened.
        If frm Is Nothing Then Exit Sub

        Try
            Dim form_left As Integer = 0
            Dim form_top As Integer = 0
            Dim form_width As Integer = 0
            Dim form_height As Integer = 0

            ' CInt(True) is -1 in VB, so Abs maps True to 1 and False to 0, and the stored
            ' Maximized value is 1 or 0.
            Dim maximized As Integer = Math.Abs(CInt(frm.WindowState = FormWindowState.Maximized))

            Dim ini As New IniFile(GLB_INIFilePath)

            If maximized Then
                form_left = frm.RestoreBounds.X
                form_top = frm.RestoreBounds.Y

                form_width = frm.RestoreBounds.Width
                form_height = frm.RestoreBounds.Height

            Else
                form_left = frm.Location.X
                form_top = frm.Location.Y

                form_width = frm.Size.Width
                form_height = frm.Size.Height
            End If

            ini.WriteInteger(key_name, "Left", form_left, "")
            ini.WriteInteger(key_name, "Top", form_top, "")
            ini.WriteInteger(key_name, "Width", form_width, "")
            ini.WriteInteger(key_name, "Height", form_height, "")
            ini.WriteInteger(key_name, "Maximized", maximized, "")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the page width as seen after rotation. At 90 or 270 degrees the stored height is the
    ''' visible width, so a 612 x 792 page rotated 90 returns 792. Any other rotation value returns
    ''' the stored width. Any exception returns 0.
    ''' </summary>
    Public Function GetDARotatedPageWidth(ByRef pdf As PDFLibrary, ByVal pdf_id As Integer, ByVal pdf_pageid As Integer) As Integer
        Dim page_rotation As Integer = 0
        Try
            page_rotation = pdf.DAPageRotation(pdf_id, pdf_pageid)

            If page_rotation = 90 Or page_rotation = 270 Then
                Return pdf.DAGetPageHeight(pdf_id, pdf_pageid)
            Else
                Return pdf.DAGetPageWidth(pdf_id, pdf_pageid)
            End If

        Catch ex As Exception
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Counterpart of GetDARotatedPageWidth: the same 612 x 792 page rotated 90 returns 612. It
    ''' also returns 0 on any exception.
    ''' </summary>
    Public Function GetDARotatedPageHeight(ByRef pdf As PDFLibrary, ByVal pdf_id As Integer, ByVal pdf_pageid As Integer) As Integer
        Dim page_rotation As Integer = 0
        Try
            page_rotation = pdf.DAPageRotation(pdf_id, pdf_pageid)

            If page_rotation = 90 Or page_rotation = 270 Then
                Return pdf.DAGetPageWidth(pdf_id, pdf_pageid)
            Else
                Return pdf.DAGetPageHeight(pdf_id, pdf_pageid)
            End If

        Catch ex As Exception
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' Runs one page check or edit chosen by test_type and returns an empty string on success or a
    ''' message text on failure. A test_type outside 1..3 opens and closes the file without acting
    ''' on the page.
    ''' </summary>
    Public Function TestPDFPage(ByVal test_type As Long, ByVal file_path As String, ByVal page_number As Integer, ByVal value As Integer) As String

        '1 = PAGE SIZE
        '2 = PAGE ROTATE
        '3 = SWAP PAGE SIZE


        Dim pdf As New PDFLibrary
        Dim pdf_id As Integer = 0
        Dim pdf_pageid As Integer = 0

        Dim pdfpage_width_pre As Integer = 0
        Dim pdfpage_height_pre As Integer = 0

        If pdf Is Nothing Then Return "Unable to create PDF object."

        With pdf
            If .UnlockKey("YOUR_PDF_LIBRARY_LICENSE_KEY") <> 1 Then Return "Invalid PDF unlock key."

            ' A zero id means the open failed, so the error is returned before any page call.
            pdf_id = .DAOpenFile(file_path, "")
            If pdf_id = 0 Then Return "Invalid PDF Id."

            Dim maxpage_count As Integer = .DAGetPageCount(pdf_id)

            ' The file is closed before this early return, and before the page-not-found one
            ' below, so the handle does not stay open.
            If page_number > maxpage_count Then .DACloseFile(pdf_id) : Return "Page number out of range."

            pdf_pageid = .DAFindPage(pdf_id, page_number)
            If pdf_pageid = 0 Then .DACloseFile(pdf_id) : Return "Page not found." & vbNewLine

            ' Width and height are read before any change, so type 3 swaps the original values.
            pdfpage_width_pre = .DAGetPageWidth(pdf_id, pdf_pageid)
            pdfpage_height_pre = .DAGetPageHeight(pdf_id, pdf_pageid)

            ' Type 1 only shows message boxes, type 2 rotates the page by value, and type 3 swaps
            ' the page width and height.
            If test_type = 1 Then
                'PAGE SIZE
                MsgBox("Page size: " & pdfpage_width_pre & ", " & pdfpage_height_pre)
                MsgBox("Rotate Value: " & .DAPageRotation(pdf_id, pdf_pageid))
            ElseIf test_type = 2 Then
                '2 = PAGE ROTATE
                .DARotatePage(pdf_id, pdf_pageid, value, 0)
            ElseIf test_type = 3 Then
                '3 = SWAP PAGE SIZE
                MsgBox("pre swap: " & pdfpage_width_pre & ", " & pdfpage_height_pre)
                ' Height is passed as the new width and width as the new height, which turns an
                ' 612 x 792 page into 792 x 612.
                .DASetPageSize(pdf_id, pdf_pageid, pdfpage_height_pre, pdfpage_width_pre)
            End If

            ' The file is appended to and then closed on every test type that gets this far,
            ' including type 1, which changed nothing.
            .DAAppendFile(pdf_id)
            .DACloseFile(pdf_id)
        End With

        Return ""

    End Function

    ''' <summary>
    ''' Analyses file_path and fills ret_pdffileinfo with text values. Returns -1 if the library
    ''' unlock fails, the library's LastErrorCode if the analysis fails, and 0 on success.
    ''' </summary>
    Public Function GetPDFFileInfo(ByVal file_path As String, ByVal password As String, ByRef ret_pdffileinfo As PDFFileInfo, Optional ByVal show_info As Integer = 0) As Integer
        Dim pdf_analysisid As Integer = 0

        Dim pdf As New PDFLibrary

        If pdf.UnlockKey("YOUR_PDF_LIBRARY_LICENSE_KEY") = 0 Then Return -1

        pdf_analysisid = pdf.AnalyseFile(file_path, password)

        ' On this path ret_pdffileinfo is left untouched.
        If pdf_analysisid = 0 Then Return pdf.LastErrorCode

        ' Every field is cleared first, so an item the analysis leaves as Nothing ends up as an
        ' empty string rather than a value from earlier use of this ByRef structure.
        ret_pdffileinfo.FileName = ""
        ret_pdffileinfo.FileSize = ""
        ret_pdffileinfo.Author = ""
        ret_pdffileinfo.Title = ""
        ret_pdffileinfo.Subject = ""
        ret_pdffileinfo.Keywords = ""
        ret_pdffileinfo.Creator = ""
        ret_pdffileinfo.Producer = ""
        ret_pdffileinfo.PDFVersion = ""
        ret_pdffileinfo.PageCount = ""
        ret_pdffileinfo.CreationDate = ""
        ret_pdffileinfo.ModificationDate = ""
        ret_pdffileinfo.DocumentId = ""
        ret_pdffileinfo.SuppliedPassword = ""
        ret_pdffileinfo.OwnerPassword = ""
        ret_pdffileinfo.UserPassword = ""
        ret_pdffileinfo.SecurityMethod = ""
        ret_pdffileinfo.UsageRights = ""
        ret_pdffileinfo.ContentCopyAndExtraction = ""
        ret_pdffileinfo.ContentAccessibility = ""
        ret_pdffileinfo.Printing = ""
        ret_pdffileinfo.ChangingTheDocument = ""

        ' Each item is fetched twice: once to test for Nothing, then again for the value. Items 0
        ' to 14 are copied as the library's text.
        If pdf.GetAnalysisInfo(pdf_analysisid, 0) IsNot Nothing Then ret_pdffileinfo.FileName = pdf.GetAnalysisInfo(pdf_analysisid, 0)
        If pdf.GetAnalysisInfo(pdf_analysisid, 1) IsNot Nothing Then ret_pdffileinfo.FileSize = pdf.GetAnalysisInfo(pdf_analysisid, 1)
        If pdf.GetAnalysisInfo(pdf_analysisid, 2) IsNot Nothing Then ret_pdffileinfo.Author = pdf.GetAnalysisInfo(pdf_analysisid, 2)
        If pdf.GetAnalysisInfo(pdf_analysisid, 3) IsNot Nothing Then ret_pdffileinfo.Title = pdf.GetAnalysisInfo(pdf_analysisid, 3)
        If pdf.GetAnalysisInfo(pdf_analysisid, 4) IsNot Nothing Then ret_pdffileinfo.Subject = pdf.GetAnalysisInfo(pdf_analysisid, 4)
        If pdf.GetAnalysisInfo(pdf_analysisid, 5) IsNot Nothing Then ret_pdffileinfo.Keywords = pdf.GetAnalysisInfo(pdf_analysisid, 5)
        If pdf.GetAnalysisInfo(pdf_analysisid, 6) IsNot Nothing Then ret_pdffileinfo.Creator = pdf.GetAnalysisInfo(pdf_analysisid, 6)
        If pdf.GetAnalysisInfo(pdf_analysisid, 7) IsNot Nothing Then ret_pdffileinfo.Producer = pdf.GetAnalysisInfo(pdf_analysisid, 7)
        If pdf.GetAnalysisInfo(pdf_analysisid, 8) IsNot Nothing Then ret_pdffileinfo.PDFVersion = pdf.GetAnalysisInfo(pdf_analysisid, 8)
        If pdf.GetAnalysisInfo(pdf_analysisid, 9) IsNot Nothing Then ret_pdffileinfo.PageCount = pdf.GetAnalysisInfo(pdf_analysisid, 9)
        If pdf.GetAnalysisInfo(pdf_analysisid, 10) IsNot Nothing Then ret_pdffileinfo.CreationDate = pdf.GetAnalysisInfo(pdf_analysisid, 10)
        If pdf.GetAnalysisInfo(pdf_analysisid, 11) IsNot Nothing Then ret_pdffileinfo.ModificationDate = pdf.GetAnalysisInfo(pdf_analysisid, 11)
        If pdf.GetAnalysisInfo(pdf_analysisid, 12) IsNot Nothing Then ret_pdffileinfo.DocumentId = pdf.GetAnalysisInfo(pdf_analysisid, 12)
        If pdf.GetAnalysisInfo(pdf_analysisid, 13) IsNot Nothing Then ret_pdffileinfo.SuppliedPassword = pdf.GetAnalysisInfo(pdf_analysisid, 13)
        If pdf.GetAnalysisInfo(pdf_analysisid, 14) IsNot Nothing Then ret_pdffileinfo.UsageRights = pdf.GetAnalysisInfo(pdf_analysisid, 14)
        ' Items 20 to 25 and 28 are numeric codes. Val turns each into a number that indexes
        ' GLB_PDFSecurityInfoResults; for example, a code "5" for printing gives "Not Allowed".
        ' Non-numeric text gives 0, which maps to "None". Codes must fall within 0 to 15, the
        ' table's bounds.
        If pdf.GetAnalysisInfo(pdf_analysisid, 20) IsNot Nothing Then ret_pdffileinfo.SecurityMethod = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 20)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 21) IsNot Nothing Then ret_pdffileinfo.UserPassword = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 21)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 22) IsNot Nothing Then ret_pdffileinfo.OwnerPassword = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 22)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 23) IsNot Nothing Then ret_pdffileinfo.Printing = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 23)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 24) IsNot Nothing Then ret_pdffileinfo.ChangingTheDocument = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 24)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 25) IsNot Nothing Then ret_pdffileinfo.ContentCopyAndExtraction = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 25)))
        If pdf.GetAnalysisInfo(pdf_analysisid, 28) IsNot Nothing Then ret_pdffileinfo.ContentAccessibility = GLB_PDFSecurityInfoResults(Val(pdf.GetAnalysisInfo(pdf_analysisid, 28)))

        ' The analysis is freed once all values are copied; its id is not used afterwards.
        pdf.DeleteAnalysis(pdf_analysisid)

        ' The summary is built for any nonzero show_info but shown only when show_info is
        ' negative.
        If show_info <> 0 Then
            Dim dspstr As String

            dspstr = "File Name: " & ret_pdffileinfo.FileName & vbNewLine
            dspstr = dspstr & "File Size: " & ret_pdffileinfo.FileSize & vbNewLine
            dspstr = dspstr & "Author: " & ret_pdffileinfo.Author & vbNewLine
            dspstr = dspstr & "Title: " & ret_pdffileinfo.Title & vbNewLine
            dspstr = dspstr & "Subject: " & ret_pdffileinfo.Subject & vbNewLine
            dspstr = dspstr & "Keywords: " & ret_pdffileinfo.Keywords & vbNewLine
            dspstr = dspstr & "Creator: " & ret_pdffileinfo.Creator & vbNewLine
            dspstr = dspstr & "Producer: " & ret_pdffileinfo.Producer & vbNewLine
            dspstr = dspstr & "PDF Version: " & ret_pdffileinfo.PDFVersion & vbNewLine
            dspstr = dspstr & "Page Count: " & ret_pdffileinfo.PageCount & vbNewLine
            dspstr = dspstr & "Creation Date: " & ret_pdffileinfo.CreationDate & vbNewLine
            dspstr = dspstr & "Modification Date: " & ret_pdffileinfo.ModificationDate & vbNewLine
            dspstr = dspstr & "Document Id: " & ret_pdffileinfo.DocumentId & vbNewLine
            dspstr = dspstr & "Useage Rights: " & ret_pdffileinfo.UsageRights & vbNewLine
            dspstr = dspstr & "Supplied Password: " & ret_pdffileinfo.SuppliedPassword & vbNewLine
            dspstr = dspstr & "Owner Password: " & ret_pdffileinfo.OwnerPassword & vbNewLine
            dspstr = dspstr & "User Password: " & ret_pdffileinfo.UserPassword & vbNewLine
            dspstr = dspstr & "Security Method: " & ret_pdffileinfo.SecurityMethod & vbNewLine
            dspstr = dspstr & "Printing: " & ret_pdffileinfo.Printing & vbNewLine
            dspstr = dspstr & "Copy/Extraction: " & ret_pdffileinfo.ContentCopyAndExtraction & vbNewLine
            dspstr = dspstr & "Changing The Document: " & ret_pdffileinfo.ChangingTheDocument & vbNewLine
            dspstr = dspstr & "Content Accesibility: " & ret_pdffileinfo.ContentAccessibility & vbNewLine

            ' The arrays are passed to GetPDFFilePageInfo to be filled. The loop below reads page
            ' n at index n, starting at 1, so index 0 is not used.
            Dim pdf_width_arr(0) As Integer
            Dim pdf_height_arr(0) As Integer
            Dim pdf_rotate_arr(0) As Integer

            Dim pdf_dimstr As String = ""

            GetPDFFilePageInfo(file_path, 0, pdf_width_arr, pdf_height_arr, pdf_rotate_arr)

            ' For two pages this yields "Page (1) w, h, r" and "Page (2) w, h, r" on separate
            ' lines, with a newline only between entries.
            For cnt As Integer = 1 To pdf_width_arr.GetUpperBound(0)
                If cnt > 1 Then
                    pdf_dimstr = pdf_dimstr & vbNewLine
                End If
                pdf_dimstr = pdf_dimstr & "Page (" & cnt & ") " & pdf_width_arr(cnt) & ", " & pdf_height_arr(cnt) & ", " & pdf_rotate_arr(cnt)
            Next

            dspstr = dspstr & "-------------------------------------------------------" & vbNewLine
            dspstr = dspstr & pdf_dimstr & vbNewLine
            dspstr = dspstr & "-------------------------------------------------------"

            If show_info < 0 Then
                MsgBox(dspstr)
            End If

        End If

        Return 0

    End Function

    ''' <summary>
    ''' Returns the insert scale that makes GLB_BackgroundImageInsert span the page boundary. A
    ''' dimension_type of 1 fits the height; any other value fits the width. For example, a page
    ''' height of 800 and a unit-scale box height of 400 give 2.
    ''' </summary>
    Public Function GetBackgroundInsertScaleForPageDimension(ByVal dimension_type As Integer) As Double
        Dim ret_scale As Double = 0
        Dim insert As vdInsert = GLB_BackgroundImageInsert
        Dim work_page_width As Double = GLB_PageBoundary.x2 - GLB_PageBoundary.x1
        Dim work_page_height As Double = GLB_PageBoundary.y2 - GLB_PageBoundary.y1
        ' Only Xscale is saved, and both scales are restored from it below, so Yscale ends equal
        ' to the old Xscale.
        Dim temp_scale As Double = insert.Xscale
        insert.Xscale = 1
        insert.Yscale = 1
        ' Update is called after setting unit scale so that BoundingBox is measured at scale 1,
        ' which keeps the ratio independent of the current scale.
        insert.Update()
        Dim bound_box As Box = New Box(insert.BoundingBox)
        If dimension_type = 1 Then
            ret_scale = (work_page_height / bound_box.Height)
        Else
            ret_scale = (work_page_width / bound_box.Width)
        End If
        insert.Xscale = temp_scale
        insert.Yscale = temp_scale
        ' Update runs again so that the insert's geometry matches the restored scale.
        insert.Update()
        insert = Nothing
        Return ret_scale
    End Function

    Public Sub LoadPDFSecurityInfoResults()
        ' ReDim with upper bound 15 creates 16 entries, 0 to 15, and discards any earlier
        ' contents. The index is the numeric security code that GetPDFFileInfo looks up.
        ReDim GLB_PDFSecurityInfoResults(15)
        GLB_PDFSecurityInfoResults(0) = "None"
        GLB_PDFSecurityInfoResults(1) = "Adobe Standard Security"
        GLB_PDFSecurityInfoResults(2) = "No"
        GLB_PDFSecurityInfoResults(3) = "Yes"
        GLB_PDFSecurityInfoResults(4) = "Fully Allowed"
        GLB_PDFSecurityInfoResults(5) = "Not Allowed"
        GLB_PDFSecurityInfoResults(6) = "Allowed"
        GLB_PDFSecurityInfoResults(7) = "40-bit RC4 (Acrobat 3.x, 4.x)"
        GLB_PDFSecurityInfoResults(8) = " 128-bit RC4 (Acrobat 5.x)"
        GLB_PDFSecurityInfoResults(9) = " Unknown"
        GLB_PDFSecurityInfoResults(10) = " Low resolution"
        GLB_PDFSecurityInfoResults(11) = " Blank"
        GLB_PDFSecurityInfoResults(12) = " 128-bit AES (Acrobat 7)"
        GLB_PDFSecurityInfoResults(13) = " 256-bit AES (Acrobat 9)"
        GLB_PDFSecurityInfoResults(14) = " Variable length RC4"
        GLB_PDFSecurityInfoResults(15) = " 256-bit AES (Acrobat X)"
    End Sub

End Module
