Imports System.IO

Partial Module Module1

    ''' <summary>
    ''' Writes page page_number of the source PDF into destination_path as a PDF of its own (page 1)
    ''' and hands back the page's width and height in PDF points and its rotation. Returns "" or the
    ''' error.
    ''' </summary>
    Public Function ExtractPDFPageFromFile(ByVal source_path As String, ByVal password As String, ByVal page_number As Integer, ByVal destination_path As String,
                                           ByRef ret_width As Integer, ByRef ret_height As Integer, ByRef ret_rotation As Integer) As String
        Dim pdf As New DebenuPDFLibrary64AX1811.PDFLibrary
        Try
            If pdf.UnlockKey("YOUR-PDF-UNLOCK-KEY") <> 1 Then Return "Invalid PDF unlock key."
            File.Copy(source_path, destination_path, True)
            Dim handle As Integer = pdf.DAOpenFile(destination_path, password)
            If handle = 0 Then Return "Error opening the PDF file."
            Try
                Dim page_ref As Integer = pdf.DAFindPage(handle, page_number)
                If page_ref = 0 Then Return "The PDF page " & page_number & " could not be found."
                ret_width = CInt(pdf.DAGetPageWidth(handle, page_ref))
                ret_height = CInt(pdf.DAGetPageHeight(handle, page_ref))
                ret_rotation = pdf.DAPageRotation(handle, page_ref)
                'Capturing a page takes it out of the document, so every other page goes.
                For page_index As Integer = pdf.DAGetPageCount(handle) To 1 Step -1
                    If page_index <> page_number Then pdf.DACapturePageEx(handle, pdf.DAFindPage(handle, page_index), 0)
                Next
                If pdf.DAAppendFile(handle) = 0 Then Return "Error saving the extracted PDF page."
            Finally
                pdf.DACloseFile(handle)
            End Try
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    'Sets the rotation (0, 90, 180 or 270) of a page in the file. Returns "" or the error.
    Public Function SetPDFPageRotationInFile(ByVal file_path As String, ByVal page_number As Integer, ByVal rotation As Integer) As String
        Dim pdf As New DebenuPDFLibrary64AX1811.PDFLibrary
        Try
            If pdf.UnlockKey("YOUR-PDF-UNLOCK-KEY") <> 1 Then Return "Invalid PDF unlock key."
            Dim handle As Integer = pdf.DAOpenFile(file_path, GLB_SourceImagePassword)
            If handle = 0 Then Return "Error opening the PDF file."
            Try
                Dim page_ref As Integer = pdf.DAFindPage(handle, page_number)
                If page_ref = 0 OrElse pdf.DARotatePage(handle, page_ref, rotation, 0) = 0 Then Return "The PDF page " & page_number & " could not be rotated."
                If pdf.DAAppendFile(handle) = 0 Then Return "Error saving the PDF file."
            Finally
                pdf.DACloseFile(handle)
            End Try
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The width, height (PDF points) and rotation of every page (page_number 0) or of one page,
    ''' from index 1 of the arrays as the other page arrays. Returns "" or the error.
    ''' </summary>
    Public Function GetPDFFilePageInfo(ByVal file_path As String, ByVal page_number As Integer, ByRef ret_widths() As Integer, ByRef ret_heights() As Integer, ByRef ret_rotations() As Integer) As String
        Dim pdf As New DebenuPDFLibrary64AX1811.PDFLibrary
        Try
            If pdf.UnlockKey("YOUR-PDF-UNLOCK-KEY") <> 1 Then Return "Invalid PDF unlock key."
            Dim handle As Integer = pdf.DAOpenFileReadOnly(file_path, GLB_SourceImagePassword)
            If handle = 0 Then Return "Error opening the PDF file."
            Dim first_page As Integer = If(page_number = 0, 1, page_number)
            Dim last_page As Integer = If(page_number = 0, pdf.DAGetPageCount(handle), page_number)
            ReDim ret_widths(last_page - first_page + 1)
            ReDim ret_heights(last_page - first_page + 1)
            ReDim ret_rotations(last_page - first_page + 1)
            For page_index As Integer = first_page To last_page
                Dim page_ref As Integer = pdf.DAFindPage(handle, page_index)
                ret_widths(page_index - first_page + 1) = CInt(pdf.DAGetPageWidth(handle, page_ref))
                ret_heights(page_index - first_page + 1) = CInt(pdf.DAGetPageHeight(handle, page_ref))
                ret_rotations(page_index - first_page + 1) = pdf.DAPageRotation(handle, page_ref)
            Next
            pdf.DACloseFile(handle)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

End Module
