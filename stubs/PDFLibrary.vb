' Stand-in for the Debenu PDF Library (DebenuPDFLibrary64AX1811.PDFLibrary): the unlock call and the
' direct-access (DA...) calls the program makes, with the reading and changing of PDF files handed on
' to PDFsharp 6.2.4. Rendering is not done: DARenderPageToFile writes a white JPEG of the page's size
' at the DPI and DARenderPageToDC draws nothing. Sizes and boxes are in PDF points (72 per inch).
' Codes as the callers use them: box types 1 media, 2 crop, 3 bleed, 4 trim, 5 art; box dimensions
' 0 width, 1 height, 2 left, 3 bottom; LastErrorCode 404 is a wrong or missing password.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace DebenuPDFLibrary64AX1811

    Public Class PDFLibrary

        ' UnlockKey answers 1 only while this is set, and only tests set it; no key unlocks the stand-in.
        Friend Shared UnlockedForTests As Boolean = False

        Private Const ErrorCannotOpen As Integer = 400      ' missing file, not a PDF, damaged PDF
        Private Const ErrorPassword As Integer = 404        ' wrong or missing password
        Private Const ErrorBadId As Integer = 410           ' unknown file
        Private Const ErrorCannotWrite As Integer = 420     ' read-only file, or the save failed
        Private Shared ReadOnly BoxKeys As String() = {"", "/MediaBox", "/CropBox", "/BleedBox", "/TrimBox", "/ArtBox"}    ' by box type

        Private Class OpenPdf
            Public Doc As PdfDocument
            Public FilePath As String
            Public Password As String
            Public Data As Byte()           ' the file as last read or written, for captures
            Public IsReadOnly As Boolean
            Public FileIndex As New Dictionary(Of PdfPage, Integer)   ' page -> its index in Data
            Public Forms As New List(Of XPdfForm)
        End Class

        Private ReadOnly Files As New Dictionary(Of Integer, OpenPdf)
        Private ReadOnly Pages As New Dictionary(Of Integer, PdfPage)
        Private ReadOnly Captures As New Dictionary(Of Integer, XPdfForm)
        Private ReadOnly Analyses As New Dictionary(Of Integer, Dictionary(Of Integer, String))
        Private LastId As Integer = 0
        Private ErrorCode As Integer = 0
        Private JpegQuality As Integer = 75

        Public Function UnlockKey(ByVal license_key As String) As Integer
            Return If(UnlockedForTests, 1, 0)
        End Function

        Public Function LastErrorCode() As Integer
            Return ErrorCode
        End Function

        Public Function DAOpenFile(ByVal input_file_name As String, ByVal password As String) As Integer
            Return OpenFile(input_file_name, password, False)
        End Function

        Public Function DAOpenFileReadOnly(ByVal input_file_name As String, ByVal password As String) As Integer
            Return OpenFile(input_file_name, password, True)
        End Function

        Public Function DACloseFile(ByVal file_handle As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            If f Is Nothing Then Return 0
            For Each id In New List(Of Integer)(Pages.Keys)
                If f.Doc Is Pages(id).Owner Then Pages.Remove(id)
            Next
            For Each form In f.Forms
                For Each id In New List(Of Integer)(Captures.Keys)
                    If Captures(id) Is form Then Captures.Remove(id)
                Next
                form.Dispose()
            Next
            Files.Remove(file_handle)
            Return 1
        End Function

        Public Function DAGetPageCount(ByVal file_handle As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            If f Is Nothing Then Return 0
            Return f.Doc.PageCount
        End Function

        ' The id of page page_number (1-based), the same id each time for the same page; 0 if there is none.
        Public Function DAFindPage(ByVal file_handle As Integer, ByVal page_number As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            If f Is Nothing OrElse page_number < 1 OrElse page_number > f.Doc.PageCount Then Return 0
            Return PageId(f.Doc.Pages(page_number - 1))
        End Function

        Public Function DAGetPageWidth(ByVal file_handle As Integer, ByVal page_ref As Integer) As Double
            Return DAGetPageBox(file_handle, page_ref, 1, 0)
        End Function

        Public Function DAGetPageHeight(ByVal file_handle As Integer, ByVal page_ref As Integer) As Double
            Return DAGetPageBox(file_handle, page_ref, 1, 1)
        End Function

        ' The page's /Rotate value as 0, 90, 180 or 270.
        Public Function DAPageRotation(ByVal file_handle As Integer, ByVal page_ref As Integer) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 0
            Return ((page.Elements.GetInteger("/Rotate") Mod 360) + 360) Mod 360
        End Function

        ' Sets the page's rotation to angle (the program turns pages only this way, relative 0). Multiples of 90 only.
        Public Function DARotatePage(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal angle As Integer, ByVal relative As Integer) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing OrElse angle Mod 90 <> 0 Then Return 0
            page.Elements.SetInteger("/Rotate", ((angle Mod 360) + 360) Mod 360)
            Return 1
        End Function

        ' 0 when the page has the box itself (the way PrintPDFInfo reads the answer), 1 when it has not.
        Public Function DAHasPageBox(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal box_type As Integer) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 1
            Return If(page.Elements.ContainsKey(BoxKeys(box_type)), 0, 1)
        End Function

        ' A missing crop box is the media box, and a missing bleed, trim or art box is the crop box.
        Public Function DAGetPageBox(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal box_type As Integer, ByVal dimension As Integer) As Double
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 0
            Dim box As PdfRectangle = GetBox(page, box_type)
            Select Case dimension
                Case 0 : Return box.Width
                Case 1 : Return box.Height
                Case 2 : Return box.X1
                Case 3 : Return box.Y1
            End Select
            Return 0
        End Function

        Public Function DASetPageBox(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal box_type As Integer, ByVal left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 0
            Dim box As New PdfRectangle(New XPoint(left, bottom), New XPoint(right, top))
            ' The MediaBox property also updates the size XGraphics draws with.
            If box_type = 1 Then page.MediaBox = box Else page.Elements.SetRectangle(BoxKeys(box_type), box)
            Return 1
        End Function

        ' Adds an empty page at the end of the document and returns its id.
        Public Function DANewPage(ByVal file_handle As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            If f Is Nothing Then Return 0
            Return PageId(f.Doc.AddPage())
        End Function

        ' The media box becomes 0, 0, width, height.
        Public Function DASetPageSize(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal width As Double, ByVal height As Double) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 0
            page.MediaBox = New PdfRectangle(New XPoint(0, 0), New XPoint(width, height))
            Return 1
        End Function

        ' Takes the page out of the document (the pages after it move up) and keeps it, as its boxes and
        ' rotation are now, for drawing onto other pages. Only pages read from the file can be captured.
        Public Function DACapturePageEx(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal options As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing OrElse Not f.FileIndex.ContainsKey(page) Then Return 0
            Dim one_page As New PdfDocument()
            Using source As PdfDocument = PdfReader.Open(New MemoryStream(f.Data), f.Password, PdfDocumentOpenMode.Import)
                Dim copy As PdfPage = one_page.AddPage(source.Pages(f.FileIndex(page)))
                For box_type As Integer = 1 To 5
                    copy.Elements.Remove(BoxKeys(box_type))
                    If page.Elements.ContainsKey(BoxKeys(box_type)) Then copy.Elements.SetRectangle(BoxKeys(box_type), page.Elements.GetRectangle(BoxKeys(box_type)))
                Next
                copy.Elements.SetInteger("/Rotate", page.Elements.GetInteger("/Rotate"))
            End Using
            Dim stream As New MemoryStream()
            one_page.Save(stream, False)
            stream.Position = 0
            Dim form As XPdfForm = XPdfForm.FromStream(stream)
            f.Forms.Add(form)
            f.FileIndex.Remove(page)
            Pages.Remove(CInt(page.Tag))
            f.Doc.Pages.Remove(page)
            LastId += 1
            Captures(LastId) = form
            Return LastId
        End Function

        ' Draws the captured page with its lower left corner at x, y (from the page's lower left corner),
        ' stretched to width by height.
        Public Function DADrawCapturedPage(ByVal file_handle As Integer, ByVal capture_id As Integer, ByVal dest_page_ref As Integer, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double) As Integer
            Return DrawCapture(file_handle, capture_id, dest_page_ref, x, y, width, height, 0)
        End Function

        ' The same, turned by angle degrees anticlockwise about its lower left corner.
        Public Function DADrawRotatedCapturedPage(ByVal file_handle As Integer, ByVal capture_id As Integer, ByVal dest_page_ref As Integer, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal angle As Double) As Integer
            Return DrawCapture(file_handle, capture_id, dest_page_ref, x, y, width, height, angle)
        End Function

        ' Writes the document with its changes over its file. The file stays open: PDFsharp cannot go on
        ' with a saved document, so it is read again from what was written, and the page ids carry over.
        Public Function DAAppendFile(ByVal file_handle As Integer) As Integer
            Dim f As OpenPdf = GetFile(file_handle)
            If f Is Nothing Then Return 0
            If f.IsReadOnly Then
                ErrorCode = ErrorCannotWrite
                Return 0
            End If
            Dim ids As New List(Of Object)
            For i As Integer = 0 To f.Doc.PageCount - 1
                ids.Add(f.Doc.Pages(i).Tag)
            Next
            Try
                f.Doc.Save(f.FilePath)
                f.Data = File.ReadAllBytes(f.FilePath)
                f.Doc = PdfReader.Open(New MemoryStream(f.Data), f.Password, PdfDocumentOpenMode.Modify)
            Catch ex As Exception
                ErrorCode = ErrorCannotWrite
                Return 0
            End Try
            f.FileIndex.Clear()
            For i As Integer = 0 To f.Doc.PageCount - 1
                f.FileIndex(f.Doc.Pages(i)) = i
                f.Doc.Pages(i).Tag = ids(i)
                If ids(i) IsNot Nothing Then Pages(CInt(ids(i))) = f.Doc.Pages(i)
            Next
            Return 1
        End Function

        ' Writes a white JPEG the size of the page's crop box (media box when it has none) at dpi,
        ' turned with the page's rotation. 0 when the image cannot be made, e.g. at too high a DPI.
        Public Function DARenderPageToFile(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal options As Integer, ByVal dpi As Integer, ByVal output_file_name As String) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            If page Is Nothing Then Return 0
            Dim size As Size = RenderSize(page, dpi)
            Try
                Using bmp As New Bitmap(size.Width, size.Height, PixelFormat.Format24bppRgb)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                    End Using
                    Dim jpeg As ImageCodecInfo = Array.Find(ImageCodecInfo.GetImageEncoders(), Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                    Using params As New EncoderParameters(1)
                        params.Param(0) = New EncoderParameter(Encoder.Quality, CLng(JpegQuality))
                        bmp.Save(output_file_name, jpeg, params)
                    End Using
                End Using
            Catch ex As Exception
                Return 0
            End Try
            Return 1
        End Function

        ' Draws nothing: Mono cannot draw through a device context handle.
        Public Function DARenderPageToDC(ByVal file_handle As Integer, ByVal page_ref As Integer, ByVal dpi As Integer, ByVal dc As Integer) As Integer
            Return If(GetPage(file_handle, page_ref) Is Nothing, 0, 1)
        End Function

        Public Function SetJPEGQuality(ByVal quality As Integer) As Integer
            JpegQuality = quality
            Return 1
        End Function

        ' The scale and offset are for DARenderPageToDC, which draws nothing.
        Public Function SetRenderScale(ByVal scale As Double) As Integer
            Return 1
        End Function

        Public Function SetRenderDCOffset(ByVal offset_x As Integer, ByVal offset_y As Integer) As Integer
            Return 1
        End Function

        ' Reads the file's information and security into an analysis; fields as GetPDFFileInfo reads them.
        Public Function AnalyseFile(ByVal input_file_name As String, ByVal password As String) As Integer
            Dim doc As PdfDocument = ReadPdf(input_file_name, password, PdfDocumentOpenMode.Import, Nothing)
            If doc Is Nothing Then Return 0
            Dim info As New Dictionary(Of Integer, String)
            info(0) = input_file_name
            info(1) = New FileInfo(input_file_name).Length.ToString()
            info(2) = doc.Info.Author
            info(3) = doc.Info.Title
            info(4) = doc.Info.Subject
            info(5) = doc.Info.Keywords
            info(6) = doc.Info.Creator
            info(7) = doc.Info.Producer
            info(8) = (doc.Version \ 10) & "." & (doc.Version Mod 10)
            info(9) = doc.PageCount.ToString()
            info(10) = If(doc.Info.CreationDate = Date.MinValue, "", doc.Info.CreationDate.ToString("yyyy-MM-dd HH:mm:ss"))
            info(11) = If(doc.Info.ModificationDate = Date.MinValue, "", doc.Info.ModificationDate.ToString("yyyy-MM-dd HH:mm:ss"))
            info(12) = String.Concat(Array.ConvertAll(doc.Internals.FirstDocumentID.ToCharArray(), Function(c) AscW(c).ToString("X2")))
            Dim perms As PdfDictionary = TryCast(doc.Internals.Catalog.Elements.GetObject("/Perms"), PdfDictionary)
            info(14) = If(perms IsNot Nothing AndAlso (perms.Elements.ContainsKey("/UR") OrElse perms.Elements.ContainsKey("/UR3")), "Yes", "No")
            ' Codes are indexes into LoadPDFSecurityInfoResults: 0 None, 1 Adobe Standard Security, 2 No,
            ' 3 Yes, 4 Fully Allowed, 5 Not Allowed, 6 Allowed, 10 Low resolution.
            Dim encrypted As Boolean = doc.SecurityHandler.Elements.ContainsKey("/Filter")
            If Not encrypted Then
                info(13) = If(String.IsNullOrEmpty(password), "None", "Not needed")
                info(20) = "0" : info(21) = "2" : info(22) = "2"
                info(23) = "4" : info(24) = "6" : info(25) = "6" : info(28) = "6"
            Else
                Dim owner As Boolean = ReadPdf(input_file_name, password, PdfDocumentOpenMode.Modify, Nothing) IsNot Nothing
                Dim user_password As Boolean = ReadPdf(input_file_name, "", PdfDocumentOpenMode.Import, Nothing) Is Nothing
                info(13) = If(owner, "Owner", If(String.IsNullOrEmpty(password), "None", "User"))
                Dim p As Integer = doc.SecurityHandler.Elements.GetInteger("/P")
                Dim bit = Function(n As Integer) (p And (1 << (n - 1))) <> 0
                info(20) = "1"
                info(21) = If(user_password, "3", "2")
                info(22) = "3"
                info(23) = If(Not bit(3), "5", If(bit(12), "4", "10"))
                info(24) = If(bit(4), "6", "5")
                info(25) = If(bit(5), "6", "5")
                info(28) = If(bit(10), "6", "5")
            End If
            ErrorCode = 0
            LastId += 1
            Analyses(LastId) = info
            Return LastId
        End Function

        ' The text of one field of the analysis, or Nothing when the analysis has no such field.
        Public Function GetAnalysisInfo(ByVal analysis_id As Integer, ByVal analysis_item As Integer) As String
            Dim value As String = Nothing
            If Analyses.ContainsKey(analysis_id) Then Analyses(analysis_id).TryGetValue(analysis_item, value)
            Return value
        End Function

        Public Function DeleteAnalysis(ByVal analysis_id As Integer) As Integer
            Return If(Analyses.Remove(analysis_id), 1, 0)
        End Function

        ' ---- helpers ----

        Private Function OpenFile(ByVal path As String, ByVal password As String, ByVal read_only As Boolean) As Integer
            Dim data As Byte() = Nothing
            Dim doc As PdfDocument = ReadPdf(path, password, If(read_only, PdfDocumentOpenMode.Import, PdfDocumentOpenMode.Modify), data)
            If doc Is Nothing Then Return 0
            ' PDFsharp lets a document read for import (a user password is enough) not be changed, so a
            ' read-only file is worked on as a new document holding copies of its pages.
            If read_only Then
                Dim source As PdfDocument = doc
                doc = New PdfDocument()
                For i As Integer = 0 To source.PageCount - 1
                    doc.AddPage(source.Pages(i))
                Next
                source.Dispose()
            End If
            Dim f As New OpenPdf With {.Doc = doc, .FilePath = path, .Password = If(password, ""), .Data = data, .IsReadOnly = read_only}
            For i As Integer = 0 To doc.PageCount - 1
                f.FileIndex(doc.Pages(i)) = i
            Next
            LastId += 1
            Files(LastId) = f
            ErrorCode = 0
            Return LastId
        End Function

        ' Nothing on failure, with ErrorCode 404 when PDFsharp asked for a (further) password.
        Private Function ReadPdf(ByVal path As String, ByVal password As String, ByVal mode As PdfDocumentOpenMode, ByRef data As Byte()) As PdfDocument
            Dim asked As Boolean = False
            Dim ask As PdfPasswordProvider = Sub(args As PdfPasswordProviderArgs)
                                                 asked = True
                                                 args.Abort = True
                                             End Sub
            Dim doc As PdfDocument = Nothing
            Try
                data = File.ReadAllBytes(path)
                doc = PdfReader.Open(New MemoryStream(data), If(password, ""), mode, ask)
            Catch ex As Exception
                doc = Nothing
            End Try
            If doc Is Nothing Then ErrorCode = If(asked, ErrorPassword, ErrorCannotOpen)
            Return doc
        End Function

        Private Function GetFile(ByVal file_handle As Integer) As OpenPdf
            Dim f As OpenPdf = Nothing
            If Not Files.TryGetValue(file_handle, f) Then ErrorCode = ErrorBadId
            Return f
        End Function

        Private Function GetPage(ByVal file_handle As Integer, ByVal page_ref As Integer) As PdfPage
            Dim f As OpenPdf = GetFile(file_handle)
            Dim page As PdfPage = Nothing
            If f Is Nothing OrElse Not Pages.TryGetValue(page_ref, page) OrElse page.Owner IsNot f.Doc Then Return Nothing
            Return page
        End Function

        Private Function PageId(ByVal page As PdfPage) As Integer
            If page.Tag Is Nothing Then
                LastId += 1
                page.Tag = LastId
                Pages(LastId) = page
            End If
            Return CInt(page.Tag)
        End Function

        Private Shared Function GetBox(ByVal page As PdfPage, ByVal box_type As Integer) As PdfRectangle
            If page.Elements.ContainsKey(BoxKeys(box_type)) OrElse box_type = 1 Then Return page.Elements.GetRectangle(BoxKeys(box_type))
            Return GetBox(page, If(box_type = 2, 1, 2))
        End Function

        Private Shared Function RenderSize(ByVal page As PdfPage, ByVal dpi As Integer) As Size
            Dim box As PdfRectangle = GetBox(page, 2)
            Dim w As Integer = CInt(Math.Round(box.Width * dpi / 72.0))
            Dim h As Integer = CInt(Math.Round(box.Height * dpi / 72.0))
            If (page.Elements.GetInteger("/Rotate") Mod 180) <> 0 Then Return New Size(h, w)
            Return New Size(w, h)
        End Function

        Private Function DrawCapture(ByVal file_handle As Integer, ByVal capture_id As Integer, ByVal page_ref As Integer, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal angle As Double) As Integer
            Dim page As PdfPage = GetPage(file_handle, page_ref)
            Dim form As XPdfForm = Nothing
            If page Is Nothing OrElse Not Captures.TryGetValue(capture_id, form) Then Return 0
            ' XGraphics measures down from the top of the media box.
            Dim page_top As Double = page.Elements.GetRectangle("/MediaBox").Y2
            Using gfx As XGraphics = XGraphics.FromPdfPage(page, XGraphicsPdfPageOptions.Append)
                gfx.RotateAtTransform(-angle, New XPoint(x, page_top - y))
                gfx.DrawImage(form, x, page_top - y - height, width, height)
            End Using
            Return 1
        End Function

    End Class

End Namespace
