' Shows an image file so the user can confirm it and pick a DPI value no higher than the image's
' own horizontal resolution. A caller runs Setup, shows the form, then reads PRV_RetButton and
' PRV_RetDPI after it closes. Setup loads the image, fills the DPI list and restores the saved
' window size and state. Closing writes the size and state back to the INI file and releases the
' image. Resizing is debounced: the picture is hidden while the box resizes and put back by a
' timer.
Imports System.ComponentModel

Public Class FormImageViewer
    Private PRV_MaxDPI As Integer = 0
    Private PRV_Image As Image = Nothing
    Private PRV_FormSize As Size = Nothing
    ''' <summary>
    ''' 1 after Ok and 0 after Cancel.
    ''' </summary>
    Public PRV_RetButton As Integer
    ''' <summary>
    ''' Set from the DPI combo text, so it holds the number alone, e.g. 300 for "300 DPI".
    ''' </summary>
    Public PRV_RetDPI As Integer
    Public PRV_RetTempFilePath As String = ""

    'events
    Private Sub FormImageViewer_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        With PanelResolutionContainer
            ' Centres the resolution panel horizontally, 12 px below the picture box.
            .Location = New Point((Me.ClientSize.Width - (PanelResolutionContainer.Width)) \ 2, PictureBoxImage.Top + PictureBoxImage.Height + 12)
        End With

        With ButtonOk
            ' Keeps the gap already set between the two buttons. E.g. width 800, button width 75,
            ' gap 10: Ok goes to 320 and Cancel to 405, so the gap is centred on 400.
            Dim offset As Integer = ((ButtonCancel.Left - (.Left + .Width)))
            .Location = New Point(Me.ClientSize.Width \ 2 - (.Width) - (offset \ 2), Me.ClientSize.Height - .Height - 20)
            ButtonCancel.Location = New Point(.Left + .Width + offset, .Top)
        End With
        ' Only a normal-state size is kept, so a maximized size is never saved as the window size.
        If Me.WindowState = FormWindowState.Normal Then PRV_FormSize = Me.Size
    End Sub
    Private Sub FormImageViewer_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' INI errors are swallowed so that a write failure cannot stop the form from closing.
        Try
            Dim ini_File As New IniFile(GLB_INIFilePath)
            ini_File.WriteInteger("Background Image Editor", "Image Selector Form Width", PRV_FormSize.Width, "")
            ini_File.WriteInteger("Background Image Editor", "Image Selector Form Height", PRV_FormSize.Height, "")
            ' Stored as the enum's integer; Setup compares it with FormWindowState.Maximized.
            ini_File.WriteInteger("Background Image Editor", "Image Selector Form Maximized", Me.WindowState, "")
        Catch ex As Exception

        End Try
        ' The image file stays locked until the image is disposed.
        PictureBoxImage.BackgroundImage = Nothing
        If PRV_Image IsNot Nothing Then PRV_Image.Dispose()
    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        PRV_RetButton = 1
        Me.Close()
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        PRV_RetButton = 0
        ' Clears every returned value, so a cancelled dialog yields no DPI or path.
        PRV_RetDPI = 0
        PRV_RetTempFilePath = ""
        Me.Close()
    End Sub
    Private Sub TimerResizeForm_Tick(sender As Object, e As EventArgs) Handles TimerResizeForm.Tick
        TimerResizeForm.Enabled = False
        ' Later restarts from PictureBoxImage_Resize wait 100 ms.
        TimerResizeForm.Interval = 100
        PictureBoxImage.BackgroundImage = PRV_Image
        PictureBoxImage.BackgroundImageLayout = ImageLayout.Zoom
    End Sub
    Private Sub PictureBoxImage_Resize(sender As Object, e As EventArgs) Handles PictureBoxImage.Resize
        TimerResizeForm.Enabled = False
        ' Restarting the timer means the image is redrawn only after resize events stop for one
        ' interval.
        TimerResizeForm.Enabled = True
        PictureBoxImage.BackgroundImage = Nothing
    End Sub
    Private Sub ComboBoxDPI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxDPI.SelectedIndexChanged
        PRV_RetDPI = Val(ComboBoxDPI.Text)
    End Sub

    'public functions
    Public Function Setup(ByVal file_path As String, ByVal dpi_value As Integer) As String
        Try
            Dim ini_File As New IniFile(GLB_INIFilePath)

            ' FromFile keeps the file locked while PRV_Image holds it, so an earlier image is
            ' disposed first.
            If PRV_Image IsNot Nothing Then PRV_Image.Dispose()
            PRV_Image = Image.FromFile(file_path)
            Me.Text = "Image Selector  [ " & IO.Path.GetFileName(file_path) & " ]"

            'get current max dpi
            ' Must be set before FillDPIList, which caps the choices at this value. The image's
            ' own resolution is read, as a Graphics cannot be made from an indexed image.
            PRV_MaxDPI = PRV_Image.HorizontalResolution

            'get form size
            FillDPIList()
            Dim form_width As Integer = ini_File.GetInteger("Background Image Editor", "Image Selector Form Width", "900", "")
            Dim form_height As Integer = ini_File.GetInteger("Background Image Editor", "Image Selector Form Height", "600", "")
            Dim new_size As New Size(form_width, form_height)
            ' A saved size below MinimumSize is raised to it.
            If new_size.Width < Me.MinimumSize.Width Then new_size.Width = Me.MinimumSize.Width
            If new_size.Height < Me.MinimumSize.Height Then new_size.Height = Me.MinimumSize.Height
            Me.Size = new_size
            If ini_File.GetInteger("Background Image Editor", "Image Selector Form Maximized", 0, "") = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            End If

            'init dpi combobox
            SetComboBoxDPIValue(dpi_value)

        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""

    End Function
    Public Sub FillDPIList()
        With ComboBoxDPI
            .Items.Clear()
            .Text = ""
            ' An image below 72 DPI gets its own value as the only entry, with no " DPI" suffix.
            If PRV_MaxDPI > 0 And PRV_MaxDPI < 72 Then .Items.Add(PRV_MaxDPI.ToString)
            ' With no resolution (0) every value from 72 to 900 is offered. Otherwise each value
            ' is offered only if it is not above the image resolution.
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 71 Then .Items.Add("72 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 95 Then .Items.Add("96 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 149 Then .Items.Add("150 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 179 Then .Items.Add("180 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 199 Then .Items.Add("200 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 299 Then .Items.Add("300 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 349 Then .Items.Add("350 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 399 Then .Items.Add("400 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 499 Then .Items.Add("500 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 599 Then .Items.Add("600 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 699 Then .Items.Add("700 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 799 Then .Items.Add("800 DPI")
            If PRV_MaxDPI = 0 Or PRV_MaxDPI > 899 Then .Items.Add("900 DPI")

            ' Val reads the leading digits, e.g. "200 DPI" gives 200. At 240 DPI the list ends at
            ' 200, so "240 DPI" is appended as the top choice.
            Dim max_dpi_value As Integer = Val(.Items(.Items.Count - 1).ToString)
            If PRV_MaxDPI > max_dpi_value Then .Items.Add(PRV_MaxDPI.ToString & " DPI")

            'enabled
            .Enabled = .Items.Count > 0
        End With

    End Sub
    Private Sub SetComboBoxDPIValue(ByVal dpi_value As Integer)
        ' Values below 72 are raised to 72, the smallest standard entry.
        If dpi_value < 72 Then dpi_value = 72
        ComboBoxDPI.Text = dpi_value.ToString & " DPI"
        ' An empty Text means the assignment did not take. The code then tries 300 DPI and finally
        ' the first list entry.
        If ComboBoxDPI.Text.Trim = "" Then
            ComboBoxDPI.Text = "300 DPI"
            If ComboBoxDPI.Text.Trim = "" Then ComboBoxDPI.Text = CStr(ComboBoxDPI.Items(0))
        End If
    End Sub
    Private Sub FormImageViewer_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
