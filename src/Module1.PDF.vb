Partial Module Module1

    Public Function ExtractPDFPageFromFile(ByVal source_path As String, ByVal password As String, ByVal page_number As Integer, ByVal destination_path As String,
                                           ByRef ret_width As Integer, ByRef ret_height As Integer, ByRef ret_rotation As Integer) As String
        Throw New NotImplementedException
    End Function

    Public Function SetPDFPageRotationInFile(ByVal file_path As String, ByVal page_number As Integer, ByVal rotation As Integer) As String
        Throw New NotImplementedException
    End Function

    Public Function GetPDFFilePageInfo(ByVal file_path As String, ByVal page_number As Integer, ByRef ret_widths() As Integer, ByRef ret_heights() As Integer, ByRef ret_rotations() As Integer) As String
        Throw New NotImplementedException
    End Function

End Module
