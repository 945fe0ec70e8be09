Imports DebenuPDFLibrary64AX1811

Public Class FrmPDFPageSelect
  ''' <summary>
  ''' 1 means Ok and 0 means Cancel. Closing with the window's X leaves this at 0, but the other
  ''' return fields keep their values.
  ''' </summary>
  Public PRV_RetButton As Integer                           'Returned button that was clicked to close this form
  Public PRV_RetPageNumber As Integer                       'Returns the pdf page number
  Public PRV_RetEditingDPI As Integer                       'Returns the editing resolution for used with the page
  Public PRV_RetPDFTotalPages As Integer                    'Returns the total pages in the PDF
  Public PRV_RetTempFilePath As String = ""                 'Returns the temporary file name created for use by this form
  Public PRV_RetWidth As Integer = 0                        'Returns the width of the pdf page in pixels (at the Editing DPI)
  Public PRV_RetHeight As Integer = 0                       'Returns the height of the pdf page in pixels (at the Editing DPI)
  Private PRV_PDF As PDFLibrary                             'PDF object
  Private PRV_SourceFilePath As String = ""                 'Source file path (read only)
  Private PRV_PDFId As Integer                              'Edit PDF file id set when file is opened
  Private PRV_FormSize As Size = Nothing                    'This the form size we'll save when the form is resized and restore it the next tim the form is opened
  Private PRV_PageNumberHighlightColor As Color = Nothing   'Backcolor used to highlight page numbers in the Fast Select bar
  Private PRV_LabelPageNumbers() As Label                   'Array of page number labels
#Region "Form Methods & Events"
  Private Sub FrmPDFPageSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    PanelStatus.BackColor = Color.FromArgb(220, 240, 255)

    '----- Enables the resize timer
    TimerResizeForm.Enabled = True
  End Sub
  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
    Dim ary_export As Byte()

    Try

      PRV_PDF.DAFindPage(PRV_PDFId, 1)

      ary_export = CObj(PRV_PDF).extra.DAGetObjectToVariant(PRV_PDFId, 1)

      MsgBox(ary_export.Count)

    Catch ex As Exception
      MsgBox(ex.Message)
    End Try

  End Sub
  Private Sub FrmPDFPageSelect_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    SetControlPositions()
    ' Only the normal-state size is kept, so a maximized size is never saved as the restore size.
    If Me.WindowState = FormWindowState.Normal Then PRV_FormSize = Me.Size
  End Sub
  ''' <summary>
  ''' Write errors are swallowed so a failing INI file can never stop the form from closing.
  ''' </summary>
  Private Sub FrmPDFPageSelect_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    '----- Ok and Cancel have released the PDF already; the window's close box has not
    If PRV_PDF IsNot Nothing Then PRV_PDF.DACloseFile(PRV_PDFId)
    Try
      Dim ini_file As New IniFile(Declare_Module.GLB_INIFilePath)

      '----- Save the main form's last screen position and window state
      ini_file.WriteInteger("Background Image Editor", "PDF Page Selector Form Width", PRV_FormSize.Width, "")
      ini_file.WriteInteger("Background Image Editor", "PDF Page Selector Form Height", PRV_FormSize.Height, "")
      ini_file.WriteInteger("Background Image Editor", "PDF Page Selector Form Maximized", CInt(Me.WindowState), "")

    Catch ex As Exception

    End Try
  End Sub
  Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
    ' Every return value is zeroed so the caller cannot use a page or DPI from a cancelled dialog.
    PRV_RetButton = 0
    PRV_RetEditingDPI = 0
    PRV_RetPageNumber = 0
    PRV_RetPDFTotalPages = 0
    PRV_RetTempFilePath = ""
    PRV_RetWidth = 0
    PRV_RetHeight = 0

    '----- Release the PDF we were holding
    PRV_PDF.DACloseFile(PRV_PDFId)
    PRV_PDF = Nothing

    Me.Close()
  End Sub
  Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
    PRV_RetButton = 1
    PRV_RetTempFilePath = ""

    '----- Release the PDF we were holding
    PRV_PDF.DACloseFile(PRV_PDFId)
    PRV_PDF = Nothing

    Me.Close()
  End Sub
  Private Sub ToolStripPositionMove_Click(sender As Object, e As EventArgs) Handles ToolStripPositionMoveFirst.Click, ToolStripPositionMoveLast.Click,
                                                                                    ToolStripPositionMoveLeft.Click, ToolStripPositionMoveRight.Click
    Dim tag_value As Integer

    ' The designer tags are 0 First, 1 Previous, 2 Next and 3 Last. Changing a tag there changes
    ' what the button does here.
    tag_value = Val(sender.tag)
    If tag_value = 0 Then
      LabelPageNumber_Click(PRV_LabelPageNumbers(1), Nothing)
    ElseIf tag_value = 1 Then
      ' Previous and Next index one label away from the current page. They stay inside the array
      ' only because SetPageSelectControls disables them on the first and last page.
      LabelPageNumber_Click(PRV_LabelPageNumbers(PRV_RetPageNumber - 1), Nothing)
    ElseIf tag_value = 2 Then
      LabelPageNumber_Click(PRV_LabelPageNumbers(PRV_RetPageNumber + 1), Nothing)
    ElseIf tag_value = 3 Then
      LabelPageNumber_Click(PRV_LabelPageNumbers(PRV_LabelPageNumbers.GetUpperBound(0)), Nothing)
    End If

    '----- Recenter the page numbers in the FastSelect toolstrip
    With PanelPageNumbersInnerContainer
      ' GetPageNumberHiddenPixels returns a signed pixel count, so subtracting it scrolls either way. If
      ' page 12's label ends at 300 while the inner panel's Left is 0 and the outer panel is 223
      ' wide, the result is 77 and Left becomes -77, which puts that label's right edge at 223.
      .Left -= (GetPageNumberHiddenPixels(PRV_RetPageNumber))
    End With
  End Sub
  Private Sub ComboBoxEditingDPI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxEditingDPI.SelectedIndexChanged
    ' The combo index is used to look up GLB_DPI, so the items must stay in GLB_DPI's order.
    PRV_RetEditingDPI = GLB_DPI.FindIndex(ComboBoxEditingDPI.SelectedIndex).Value
  End Sub
  ''' <summary>
  ''' Returns "" on success, otherwise a message for the caller to show. Any exception is turned
  ''' into its message.
  ''' </summary>
  Public Function Setup(ByVal file_name As String, password As String, editing_dpi As Integer, Optional print_debug As Boolean = False) As String
    Dim editor_width As Integer
    Dim editor_height As Integer
    Dim mform_size As Size

    Try

      Dim ini_file As New IniFile(Declare_Module.GLB_INIFilePath)

      '----- Get a PDF object
      PRV_PDF = New PDFLibrary()
      If PRV_PDF Is Nothing Then Return ("Unable to create PDF object.")

      If (PRV_PDF.UnlockKey("YOUR_PDF_LIBRARY_UNLOCK_KEY") <> 1) Then
        Return ("Invalid PDF unlock key.")
      End If

      '----- Open the PDF file for editing
      PRV_SourceFilePath = file_name
      PRV_PDFId = PRV_PDF.DAOpenFileReadOnly(file_name, password)
      If (PRV_PDFId = 0) Then
        ' The library's error code 404 after a failed open is taken to mean a wrong password.
        If PRV_PDF.LastErrorCode() = 404 Then Return ("Incorrect Password")
        Return ("File could not be opened.")
      End If

      '----- Save the total page number
      PRV_RetPDFTotalPages = PRV_PDF.DAGetPageCount(PRV_PDFId)

      '----- Define a new background highlight color for the page numbers (a softer version of the System highlight color)
      PRV_PageNumberHighlightColor = Color.FromArgb(190, 220, 255)

      '----- Find all the pages (this causes the attachments to parse faster later)
      For i As Integer = 1 To PRV_PDF.DAGetPageCount(PRV_PDFId)
        PRV_PDF.DAFindPage(PRV_PDFId, i)
      Next

      '----- Go to the first page
      PRV_PDF.DAFindPage(PRV_PDFId, 1)

      '----- Assume that this is page#1
      PRV_RetPageNumber = 1

      '----- Create the page section buttons
      CreatePageNumbers()

      '----- Highlight page label 1
      PRV_LabelPageNumbers(PRV_RetPageNumber).BorderStyle = BorderStyle.FixedSingle

      '----- Reposition all the form controls
      SetControlPositions()

      '----- Set the selection controls
      SetPageSelectControls()

      '----- Show the panel status
      SetPanelStatus(300, 50, Color.Black, Color.LightCyan, New Font("Microsoft Sans Serif", 11))

      '----- Set the form caption
      Me.Text = "PDF Page Selection" & "    [ " & IO.Path.GetFileNameWithoutExtension(file_name) & " ]"

      '----- Set and resize the editor form to the last saved size
      editor_width = ini_file.GetInteger("Background Image Editor", "PDF Page Selector Form Width", 900, "")
      editor_height = ini_file.GetInteger("Background Image Editor", "PDF Page Selector Form Height", 600, "")
      mform_size = New Size(editor_width, editor_height)

      ' The saved size comes from the INI file and is clamped to MinimumSize, with 900x600 used
      ' when nothing is saved.
      If mform_size.Width < Me.MinimumSize.Width Then mform_size.Width = Me.MinimumSize.Width
      If mform_size.Height < Me.MinimumSize.Height Then mform_size.Height = Me.MinimumSize.Height
      Me.Size = New Size(mform_size.Width, mform_size.Height)

      '----- Restore the editor screen's window state
      If ini_file.GetInteger("Background Image Editor", "PDF Page Selector Form Maximized", 0, "") = FormWindowState.Maximized Then
        Me.WindowState = FormWindowState.Maximized
      End If

      FillDPICombobox(ComboBoxEditingDPI)

      '----- Select the first EditingDPI value found
      ComboBoxEditingDPI.SelectedIndex = GLB_DPI.FindValue(editing_dpi).Index

    Catch ex As Exception
      Return (ex.Message)
    End Try

    Return ""
  End Function
  Private Sub DrawPDFPage()
    Dim page_id As Integer = 0
    Dim zoom_ratio As Double = 0
    Dim page_dc_offset_x As Integer = 0
    Dim page_dc_offset_y As Integer = 0

    '----- Show the panel status
    SetPanelStatus(300, 50, Color.Black, Color.LightCyan, New Font("Microsoft Sans Serif", 11))
    ShowPanelStatus(True, "Updating the display ...")

    '----- Find the correct page to draw
    page_id = PRV_PDF.DAFindPage(PRV_PDFId, PRV_RetPageNumber)
    PRV_RetWidth = GetDARotatedPageWidth(PRV_PDF, PRV_PDFId, page_id)
    PRV_RetHeight = GetDARotatedPageHeight(PRV_PDF, PRV_PDFId, page_id)

    '----- Get the zoom ratio
    zoom_ratio = 1
    ' The page is only ever shrunk to fit, never enlarged. A 1000x800 page in a 500x600 box gives
    ' ratios 0.5 and 0.75, so 0.5 is used. The offsets are then (500-500)\2 = 0 and (600-400)\2 =
    ' 100, which centers the page.
    If PRV_RetWidth > PicPDF.ClientSize.Width Or PRV_RetHeight > PicPDF.ClientSize.Height Then
      If (PicPDF.ClientSize.Width / PRV_RetWidth) < (PicPDF.ClientSize.Height / PRV_RetHeight) Then
        zoom_ratio = (PicPDF.ClientSize.Width / PRV_RetWidth)
      Else
        zoom_ratio = (PicPDF.ClientSize.Height / PRV_RetHeight)
      End If
    End If

    '----- Get the new rendering DC offset
    page_dc_offset_x = CInt((PicPDF.ClientSize.Width - (PRV_RetWidth * zoom_ratio)) \ 2)
    page_dc_offset_y = CInt((PicPDF.ClientSize.Height - (PRV_RetHeight * zoom_ratio)) \ 2)

    '----- Setup the new rendering scale and offset to draw the rotated page
    PRV_PDF.SetRenderScale(zoom_ratio)
    PRV_PDF.SetRenderDCOffset(page_dc_offset_x, page_dc_offset_y)

    '----- Render the rotated page in the editor to the correct size
    Using bmpMyImage As New Bitmap(PicPDF.ClientSize.Width, PicPDF.ClientSize.Height)
      Using Graphic As Graphics = Graphics.FromImage(bmpMyImage)
        Dim hdc As Integer = Graphic.GetHdc
        PRV_PDF.DARenderPageToDC(PRV_PDFId, page_id, 72, hdc)
        ' The HDC has to be released before the Graphics is disposed or used again.
        Graphic.ReleaseHdc()
      End Using
      ' The bitmap is disposed when this Using ends, so the PictureBox must hold a clone; the
      ' previous clone is disposed first.
      If PicPDF.BackgroundImage IsNot Nothing Then PicPDF.BackgroundImage.Dispose()
      PicPDF.BackgroundImage = bmpMyImage.Clone
    End Using

    '----- Hide the panel status
    ShowPanelStatus(False)
  End Sub
  Private Sub ClearDisplay()
    If PicPDF.BackgroundImage IsNot Nothing Then PicPDF.BackgroundImage.Dispose()
    PicPDF.BackgroundImage = Nothing
    PicPDF.Refresh()
  End Sub
  Private Function CalcPageNumberContainerWidth() As Integer
    Dim total_width As Integer = 0
    Dim count As Integer

    '----- Set the 1's
    If PRV_RetPDFTotalPages > 0 Then
      count = PRV_RetPDFTotalPages
      If count > 9 Then count = 9
      ' The widths of labels 1, 10, 100 and 1000 stand for every label of the same digit count.
      ' Each If checks the page count, so that label is known to exist. For 25 pages the width is
      ' 9*20 + 16*27 = 612.
      total_width = count * PRV_LabelPageNumbers(1).Width
    End If

    '----- Set the 10's
    If PRV_RetPDFTotalPages > 9 Then
      count = PRV_RetPDFTotalPages - 9
      If count > 90 Then count = 90
      total_width += (count * PRV_LabelPageNumbers(10).Width)
    End If

    '----- Set the 100's
    If PRV_RetPDFTotalPages > 99 Then
      count = PRV_RetPDFTotalPages - 99
      If count > 900 Then count = 900
      total_width += (count * PRV_LabelPageNumbers(100).Width)
    End If

    '----- Set the 1000's
    If PRV_RetPDFTotalPages > 999 Then
      count = PRV_RetPDFTotalPages - 999
      If count > 9000 Then count = 9000
      total_width += (count * PRV_LabelPageNumbers(1000).Width)
    End If

    Return total_width
  End Function
  Private Sub SetPageSelectControls()
    ToolStripPositionMoveLeft.Enabled = (PRV_RetPageNumber > 1)
    ToolStripPositionMoveFirst.Enabled = (PRV_RetPageNumber > 1)
    ToolStripPositionMoveRight.Enabled = (PRV_RetPageNumber < PRV_RetPDFTotalPages)
    ToolStripPositionMoveLast.Enabled = (PRV_RetPageNumber < PRV_RetPDFTotalPages)
  End Sub
  Private Sub TimerResizeForm_Tick(sender As Object, e As EventArgs) Handles TimerResizeForm.Tick
    TimerResizeForm.Enabled = False
    ' Load starts this timer at 10 ms so the first page draws right after the form shows. From
    ' here on every tick waits 350 ms.
    TimerResizeForm.Interval = 350

    '----- Resize the displayed PDF Page
    DrawPDFPage()
  End Sub
  ''' <summary>
  ''' Turning the timer off and on again restarts its countdown. During a drag the page is redrawn
  ''' only once, 350 ms after the last resize.
  ''' </summary>
  Private Sub PicPDF_Resize(sender As Object, e As EventArgs) Handles PicPDF.Resize
    TimerResizeForm.Enabled = False
    TimerResizeForm.Enabled = True

    '----- Clear the PDF to prevent stretching
    ClearDisplay()
  End Sub
#End Region
#Region "Page Numbering"
  Private Sub CreatePageNumbers()
    Dim label_width As Integer = 0
    Dim label_font As New Font("Microsoft Sans Serif", 11)
    Dim total_width As Integer = 0

    '----- Redefine the array of page number labels sized based on the total pages
    ReDim PRV_LabelPageNumbers(PRV_RetPDFTotalPages)

    '----- Add a label for each page
    For page As Integer = 1 To PRV_RetPDFTotalPages
      Dim page_label_width As Integer = 0
      ' Index 0 is never filled, so a page number is also its array index. The Tag repeats the
      ' number for the click handler.
      PRV_LabelPageNumbers(page) = New Label()
      With PRV_LabelPageNumbers(page)
        .Font = label_font
        .Text = page.ToString
        .TextAlign = ContentAlignment.MiddleCenter
        .BorderStyle = BorderStyle.None
        .Tag = page.ToString
        ' Label width grows with the digit count (20/27/34/40) and labels sit edge to edge. With
        ' these widths, page 10 starts at 9*20 = 180.
        If page < 10 Then
          page_label_width = 20
        ElseIf page < 100 Then
          page_label_width = 27
        ElseIf page < 1000 Then
          page_label_width = 34
        Else
          page_label_width = 40
        End If
        .Size = New Size(page_label_width, 30)
        .Location = New Point(total_width, 0)
        PanelPageNumbersInnerContainer.Controls.Add(PRV_LabelPageNumbers(page))
        AddHandler PRV_LabelPageNumbers(page).MouseClick, AddressOf LabelPageNumber_Click
        AddHandler PRV_LabelPageNumbers(page).MouseEnter, AddressOf LabelPageNumber_MouseEnter
        AddHandler PRV_LabelPageNumbers(page).MouseLeave, AddressOf LabelPageNumber_MouseLeave

        total_width += page_label_width
      End With
    Next
  End Sub
  Private Sub SetLabelPageNumberBackcolor(ByVal label_index As Integer, set_highlighted As Boolean)
    '----- Validate
    Try
      If set_highlighted = True Then
        PRV_LabelPageNumbers(label_index).BackColor = PRV_PageNumberHighlightColor
      Else
        PRV_LabelPageNumbers(label_index).BackColor = SystemColors.Control
      End If
    Catch ex As Exception

    End Try
  End Sub
  Private Sub ResetAllLabelPageNumberHighlights()
    '----- Reset all the page number labels to their default colors
    For count = 1 To PRV_LabelPageNumbers.GetUpperBound(0)
      SetLabelPageNumberBackcolor(count, False)
    Next
  End Sub
  Private Sub LabelPageNumber_Click(sender As Object, e As EventArgs)
    '----- Skip if this object is already selected
    If PRV_LabelPageNumbers(PRV_RetPageNumber) Is sender Then Exit Sub

    '----- Clear the border color of the last selected page number
    If PRV_RetPageNumber > 0 Then
      PRV_LabelPageNumbers(PRV_RetPageNumber).BorderStyle = BorderStyle.None
      PRV_LabelPageNumbers(PRV_RetPageNumber).Refresh()
    End If

    '----- Get the new page number
    PRV_RetPageNumber = Val(sender.tag)

    '----- Reset the background color of all page number to default
    ResetAllLabelPageNumberHighlights()

    '----- Set the border for this object
    PRV_LabelPageNumbers(PRV_RetPageNumber).BorderStyle = BorderStyle.FixedSingle
    PRV_LabelPageNumbers(PRV_RetPageNumber).Refresh()

    '----- Clear the display
    ClearDisplay()

    '----- Display this page on the PDF control
    DrawPDFPage()

    '----- Set the page selection controls
    SetPageSelectControls()
  End Sub
  Private Sub LabelPageNumber_MouseEnter(sender As Object, e As EventArgs)
    '----- Skip if this object is already selected
    If PRV_LabelPageNumbers(PRV_RetPageNumber) Is sender Then Exit Sub

    '----- Highlight then entered page number
    CType(sender, Label).BackColor = PRV_PageNumberHighlightColor
  End Sub
  Private Sub LabelPageNumber_MouseLeave(sender As Object, e As EventArgs)
    '----- Reset the background color this object is left to default
    CType(sender, Label).BackColor = SystemColors.Control
  End Sub
#End Region
#Region "Screen Layout"
  Private Sub SetControlPositions()
    Dim pagenumber_container_width As Integer
    Dim outer_container_width As Integer
    Dim all_other_controls_width As Integer

    '----- Adjust the height of the PDF control based on visible controls
    If PRV_RetPDFTotalPages > 1 Then
      PicPDF.Height = Me.ClientSize.Height - 122

      '----- Show the page number tool bar
      ToolStripPageNumbers.Visible = True

      '----- Show the page number container
      PanelPageNumbersOuterContainer.Visible = True

      '------ Get the size of the page number container
      pagenumber_container_width = CalcPageNumberContainerWidth()

      '----- Set the width of the inner page number container
      PanelPageNumbersInnerContainer.Width = pagenumber_container_width

      '----- Width of the page number container
      outer_container_width = pagenumber_container_width

      '----- Get the width all other controls
      all_other_controls_width = PanelEditingResolutionContainer.Width +
                                 PanelEditingResolutionContainer.Width +
                                 ToolStripPositionMoveFirst.Width +
                                 ToolStripPositionMoveLeft.Width +
                                 ToolStripPositionMoveRight.Width +
                                 ToolStripPositionMoveLast.Width +
                                 100

      '----- Check if the inner conainer is too wide and needs limiting
      If outer_container_width > (Me.ClientSize.Width - all_other_controls_width) Then
        ' Only the outer panel is clamped. The inner panel keeps the full width, and scrolling is
        ' done by moving its Left.
        outer_container_width = Me.ClientSize.Width - all_other_controls_width
      End If

      '----- Set the width of the outer page number container
      PanelPageNumbersOuterContainer.Width = outer_container_width

      '------ Add 8 for padding to the toolstrip's label when resizing
      ToolStripLabelPageNumbers.Width = outer_container_width + 8

      '----- Center the tool bar containing the pages button
      ToolStripPageNumbers.Location = New Point((Me.ClientSize.Width - ToolStripPageNumbers.Width) \ 2, PicPDF.Top + PicPDF.Height + 6)

      '------ Set the position of the page number container
      PanelPageNumbersOuterContainer.Location = New Point(ToolStripPageNumbers.Left + ToolStripPositionMoveFirst.Width + ToolStripPositionMoveLeft.Width + 4,
                                                                                      ToolStripPageNumbers.Top + 3)

      '----- Set the position of the Editing Resolution box
      PanelEditingResolutionContainer.Location = New Point(ToolStripPageNumbers.Left + ToolStripPageNumbers.Width - 1, ToolStripPageNumbers.Top + 5)
    Else
      PicPDF.Height = Me.ClientSize.Height - 112

      '----- Hide the page number tool bar
      ToolStripPageNumbers.Visible = False

      '----- Hide the page number container
      PanelPageNumbersOuterContainer.Visible = False

      '----- Set the position of the Editing Resolution box
      PanelEditingResolutionContainer.Location = New Point((Me.ClientSize.Width - PanelEditingResolutionContainer.Width - 36) \ 2,
                                                           PicPDF.Top + PicPDF.Height + 11)
    End If

    '----- Center the status control on the PictureBox
    With Me.PanelStatus
      .Location = New Point((PicPDF.Width - .Width) \ 2, (PicPDF.Height - .Height) \ 2)
    End With

    '----- Center the Ok and Cancel buttons
    With Me.ButtonOk
      ' This keeps the designer's gap between Ok and Cancel (535 - 527 = 8). With a client width
      ' of 1072, Ok lands at 536 - 100 - 4 = 432 and Cancel at 540.
      Dim space_between As Integer = ButtonCancel.Left - (.Left + .Width)
      .Location = New Point((Me.ClientSize.Width \ 2) - .Width - (space_between \ 2), Me.ClientSize.Height - .Height - 20)
      ButtonCancel.Location = New Point(.Left + .Width + (space_between), .Top)
    End With
  End Sub
  ''' <summary>
  ''' A zero size or an empty color or font means that property is left unchanged.
  ''' </summary>
  Private Sub SetPanelStatus(Optional panel_width As Integer = Nothing, Optional panel_height As Integer = Nothing,
                             Optional fore_color As Color = Nothing, Optional back_color As Color = Nothing, Optional text_font As Font = Nothing)
    With PanelStatus
      If panel_width > 0 Then .Width = panel_width
      If panel_height > 0 Then .Height = panel_height
      If fore_color <> Nothing Then .ForeColor = fore_color
      If back_color <> Nothing Then .BackColor = back_color
      If text_font IsNot Nothing Then .Font = text_font
    End With
  End Sub
  Private Sub ShowPanelStatus(ByVal show_type As Boolean, Optional panel_text As String = "", Optional x_ofs As Integer = Nothing, Optional y_ofs As Integer = Nothing)
    If show_type = True Then
      UpdatePanelStatusPosition(x_ofs, y_ofs)
      LabelStatus.Text = panel_text
    End If

    PanelStatus.Visible = show_type
    PanelStatus.Refresh()
  End Sub
  Private Sub UpdatePanelStatusPosition(Optional x_ofs As Integer = 0, Optional y_ofs As Integer = 0)
    Dim left_x As Integer

    left_x = PicPDF.Left + ((PicPDF.Width - PanelStatus.Width) \ 2) + x_ofs
    ' Clamping keeps the panel on the form when PicPDF is smaller than the panel.
    If left_x < 0 Then left_x = 0
    PanelStatus.Left = left_x

    Dim top_y As Integer = PicPDF.Top + ((PicPDF.Height - PanelStatus.Height) \ 2) + y_ofs
    If top_y < 0 Then top_y = 0
    PanelStatus.Top = top_y
  End Sub
#End Region
#Region "File Operations"
  Private Function ExportPDFPage(source_filepath As String, ByVal temp_filepath As String, page_number As Integer, start_dpi As Integer, ByRef ret_dpi As Integer) As String
    Dim result As Integer = 0
    Dim dpi As Integer = start_dpi
    ' The export opens its own library instance and document. It does not use PRV_PDF.
    Dim new_pdf As PDFLibrary = Nothing

    '----- Initialize the return value
    ret_dpi = 0

    '----- Show the panel status
    SetPanelStatus(300, 50, Color.Black, Color.LightCyan, New Font("Microsoft Sans Serif", 11))
    ShowPanelStatus(True, "Exporting the PDF page ...")
    ' DoEvents lets the status panel paint before the export, which can block for a while.
    Application.DoEvents()

    '----- Get a PDF object
    new_pdf = New PDFLibrary()
    If new_pdf Is Nothing Then
      ShowPanelStatus(False)
      Return ("Unable to create PDF object.")
    End If

    If (new_pdf.UnlockKey("YOUR_PDF_LIBRARY_UNLOCK_KEY") <> 1) Then
      ShowPanelStatus(False)
      Return ("Invalid PDF unlock key.")
    End If

    '----- Open the PDF file
    Dim export_pdf_id = new_pdf.DAOpenFileReadOnly(source_filepath, "")
    If (export_pdf_id = 0) Then
      ShowPanelStatus(False)
      Return ("Invalid PDF Id.")
    End If

    '----- Save the total page number
    Dim total_pages = new_pdf.DAGetPageCount(export_pdf_id)
    Dim page_id As Integer

    Try

      '----- Find the correct page to export
      page_id = new_pdf.DAFindPage(export_pdf_id, page_number)

      Do
        '----- Try to export the original PDF
        Try
          result = new_pdf.DARenderPageToFile(export_pdf_id, page_id, 1, dpi, temp_filepath)
        Catch ex As Exception
          result = 0
        End Try

        '----- Check the result
        If result <> 1 Then
          SetPanelStatus(450, 90, Color.Black, Color.LightCyan, New Font("Microsoft Sans Serif", 11))
          ShowPanelStatus(True, "The DPI setting was too high and will need to be reduced." & vbCrLf & vbCrLf &
                                                          "The largest DPI setting that can be used will automatically be detected, and then the PDF page will be exported ...")
          Application.DoEvents()

          '----- Reduce the export DPI resolution
          If dpi > 800 Then
            dpi = 800
          ElseIf dpi > 700 Then
            dpi = 700
          ElseIf dpi > 600 Then
            dpi = 600
          ElseIf dpi > 500 Then
            dpi = 500
          ElseIf dpi > 400 Then
            dpi = 400
          ElseIf dpi > 350 Then
            dpi = 350
          ElseIf dpi > 300 Then
            dpi = 300
          ElseIf dpi > 200 Then
            dpi = 200
          ElseIf dpi > 180 Then
            dpi = 180
          ElseIf dpi > 150 Then
            dpi = 150
          ElseIf dpi > 96 Then
            dpi = 96
          ElseIf dpi > 72 Then
            dpi = 72
          Else
            ShowPanelStatus(False)
            Return ("The PDF page could not be exported.")
          End If
        End If
      Loop Until result = 1

      '----- Hide the panel
      ShowPanelStatus(False)

      '----- Set the return value
      ret_dpi = dpi

      '----- Notify the user the DPI was reduced
      If dpi <> start_dpi Then
        MsgBox("The DPI setting was reduced from " & start_dpi.ToString & " DPI to " & dpi.ToString & " DPI.", MsgBoxStyle.Information, "DPI Reduced")
      End If

    Catch ex As Exception
      ShowPanelStatus(False)
      Return (ex.Message)
    Finally
      new_pdf.DACloseFile(export_pdf_id)
    End Try

    Return ("")
  End Function
#End Region
#Region "Support Methods"
  ''' <summary>
  ''' The result is positive when the label is hidden past the right edge, negative when hidden past
  ''' the left edge, and 0 when it is fully visible.
  ''' </summary>
  Private Function GetPageNumberHiddenPixels(page_number As Integer) As Integer
    Dim label_left As Integer
    Dim label_right As Integer
    Dim ret_value As Integer = 0

    '----- Determine the edges of the requested label
    label_left = PRV_LabelPageNumbers(page_number).Left
    label_right = PRV_LabelPageNumbers(page_number).Left + PRV_LabelPageNumbers(page_number).Width

    '-----Decision to return the full pixels hidden, or zero for visible
    If (label_right + PanelPageNumbersInnerContainer.Left) > PanelPageNumbersOuterContainer.Width Then
      ret_value = label_right + PanelPageNumbersInnerContainer.Left - PanelPageNumbersOuterContainer.Width
    ElseIf (label_left + PanelPageNumbersInnerContainer.Left) < 0 Then
      ret_value = label_left + PanelPageNumbersInnerContainer.Left
    End If

    Return ret_value
  End Function
#End Region
End Class
