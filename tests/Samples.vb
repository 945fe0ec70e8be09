Imports PdfSharp.Pdf

'Files made for a run: a project page in the drawing stand-in's XML format and PDF files.
Public Module Samples

    ''' <summary>
    ''' A project with page 1 on Letter paper whose lower-left corner is at 10,20: PAPER_1 and
    ''' PAPERWORKRECT_1 (half-inch margins) on FLOORPLAN_PAPER_1, a rect on FLOORPLAN_1 and a line
    ''' on WALLS_1. Without the paper, only the work area is written.
    ''' </summary>
    Public Function WriteLetterProject(ByVal folder As String, Optional ByVal with_paper As Boolean = True) As String
        Dim project_path As String = Path.Combine(folder, "project.vdml")
        File.WriteAllText(project_path,
            "<vdDocument format=""VD5x1"" nextHandle=""10"" activeLayer=""0""><layers>" &
            "<layer handle=""1"" name=""0"" /><layer handle=""2"" name=""FLOORPLAN_PAPER_1"" lock=""1"" />" &
            "<layer handle=""3"" name=""FLOORPLAN_1"" /><layer handle=""4"" name=""WALLS_1"" /></layers><entities>" &
            If(with_paper, "<vdRect handle=""5"" layer=""FLOORPLAN_PAPER_1"" label=""PAPER_1"" x=""10"" y=""20"" width=""8.5"" height=""11"" fill=""solid"" fillColor=""#FFFFFF"" />", "") &
            "<vdRect handle=""6"" layer=""FLOORPLAN_PAPER_1"" label=""PAPERWORKRECT_1"" x=""10.5"" y=""20.5"" width=""7.5"" height=""10"" />" &
            "<vdRect handle=""7"" layer=""FLOORPLAN_1"" x=""12"" y=""22"" width=""3"" height=""2"" penColor=""#0000FF"" />" &
            "<vdLine handle=""8"" layer=""WALLS_1"" startx=""11"" starty=""21"" endx=""17"" endy=""21"" penColor=""#FF0000"" />" &
            "</entities></vdDocument>")
        Return project_path
    End Function

    'A PDF with one page a size (width, height in points, rotation), optionally with a password.
    Public Function WritePdf(ByVal folder As String, ByVal name As String, ByVal pages(,) As Integer, Optional ByVal password As String = "") As String
        Dim pdf_path As String = Path.Combine(folder, name)
        Using doc As New PdfDocument
            For i As Integer = 0 To pages.GetUpperBound(0)
                Dim page As PdfPage = doc.AddPage
                page.Width = PdfSharp.Drawing.XUnit.FromPoint(pages(i, 0))
                page.Height = PdfSharp.Drawing.XUnit.FromPoint(pages(i, 1))
                page.Rotate = pages(i, 2)
            Next
            If password > "" Then
                doc.SecuritySettings.UserPassword = password
                doc.SecuritySettings.OwnerPassword = password & "_owner"
            End If
            doc.Save(pdf_path)
        End Using
        Return pdf_path
    End Function

End Module
