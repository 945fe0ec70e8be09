Imports System.IO
Imports VectorDraw.Professional.vdCollections

Partial Module Module1

    Private PRV_LogWriter As StreamWriter

    'Starts a new conversion log at the path; an empty path keeps logging off.
    Public Sub OpenLogWriter(ByVal file_path As String)
        CloseLogWriter()
        If file_path.Trim = "" Then Exit Sub
        Try
            PRV_LogWriter = New StreamWriter(file_path, False) With {.AutoFlush = True}
            GLB_LogWriterEnabled = True
        Catch ex As Exception
            PRV_LogWriter = Nothing
        End Try
    End Sub

    'Writes a line to the log, nothing while GLB_LogWriterEnabled is False or no log is open.
    Public Sub WriteToLog(ByVal text As String)
        If GLB_LogWriterEnabled AndAlso PRV_LogWriter IsNot Nothing Then PRV_LogWriter.WriteLine(text)
    End Sub

    Public Sub CloseLogWriter()
        GLB_LogWriterEnabled = False
        If PRV_LogWriter IsNot Nothing Then PRV_LogWriter.Close()
        PRV_LogWriter = Nothing
    End Sub

    ''' <summary>
    ''' Adds the handles of the selection's entities to the array, from index 1 as the other
    ''' arrays of the conversion. Without append the array is emptied first; without
    ''' allow_duplicates a handle already in the array is not added again.
    ''' </summary>
    Public Sub AddSelectionSetHandlesToArray(ByRef selection As vdSelection, ByRef handle_array() As String, ByVal append As Boolean, ByVal allow_duplicates As Boolean)
        If Not append Then ReDim handle_array(0)
        For i As Integer = 0 To selection.Count - 1
            Dim handle As String = selection.Item(i).Handle.ToString
            If allow_duplicates OrElse Array.IndexOf(handle_array, handle, 1) < 0 Then
                ReDim Preserve handle_array(handle_array.Length)
                handle_array(handle_array.GetUpperBound(0)) = handle
            End If
        Next
    End Sub

    'Takes out of the selection every entity whose handle is in the array.
    Public Sub RemoveSelectionSetItemsUsingHandleArray(ByRef selection As vdSelection, ByRef handle_array() As String)
        For i As Integer = selection.Count - 1 To 0 Step -1
            If Array.IndexOf(handle_array, selection.Item(i).Handle.ToString, 1) > 0 Then selection.RemoveItem(selection.Item(i))
        Next
    End Sub

End Module
