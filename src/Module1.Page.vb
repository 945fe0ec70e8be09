Imports VectorDraw.Geometry

Partial Module Module1

    'Moves every entity so that the paper's lower-left corner is at 0,0, then sets the page boundary.
    Public Sub ZeroAlignProjectObjects()
        If GLB_PaperObject Is Nothing Then Exit Sub
        Dim corner As gPoint = GLB_PaperObject.InsertionPoint
        If corner.x <> 0 Or corner.y <> 0 Then
            Using offset_matrix As New Matrix
                offset_matrix.TranslateMatrix(-corner.x, -corner.y, 0)
                With FrmMain.VDMain.BaseControl.ActiveDocument.ActiveLayOut.Entities
                    For i As Integer = 0 To .Count - 1
                        .Item(i).Transformby(offset_matrix)
                    Next
                End With
            End Using
        End If
        SetPageBoundaryObject()
    End Sub

    'The page boundary is the paper work area: x1, y1 its lower-left corner and x2, y2 the opposite one.
    Public Sub SetPageBoundaryObject()
        If GLB_PaperWorkAreaObject Is Nothing Then Exit Sub
        With GLB_PaperWorkAreaObject
            GLB_PageBoundary.x1 = .InsertionPoint.x
            GLB_PageBoundary.y1 = .InsertionPoint.y
            GLB_PageBoundary.x2 = .InsertionPoint.x + .Width
            GLB_PageBoundary.y2 = .InsertionPoint.y + .Height
        End With
    End Sub

    'The source image place, scale and rotation (radians) from the background image, cleared when there is none.
    Public Sub SetSourceImageVariables()
        If GLB_BackgroundImageInsert Is Nothing Then
            GLB_SourceImageX = 0
            GLB_SourceImageY = 0
            GLB_SourceImageScale = 0
            GLB_SourceImageRotation = 0
        Else
            With GLB_BackgroundImageInsert
                GLB_SourceImageX = .InsertionPoint.x
                GLB_SourceImageY = .InsertionPoint.y
                GLB_SourceImageScale = .Xscale
                GLB_SourceImageRotation = .Rotation
            End With
        End If
    End Sub

    ''' <summary>
    ''' Inches as text in the units and format of the Measurement* parameters: MeasurementScale 1 gives
    ''' millimeters ("450 mm"), otherwise MeasurementDisplayFormat 0 gives feet and inches (2' 3.5")
    ''' and 1 inches only (27.5"). MeasurementDisplayFormatFraction 1 shows inches as fractions of
    ''' 1/2^accuracy (2' 3 1/2"), otherwise MeasurementDisplayFormatAccuracy is the number of decimals.
    ''' </summary>
    Public Function GetFormattedTextFromInchesUsingDefaults(ByVal inches As Double) As String
        Dim accuracy As Integer = Math.Max(0, Math.Min(6, GLB_MeasurementDisplayFormatAccuracy))
        If GLB_MeasurementScale = 1 Then
            Return Math.Round(inches * 25.4, accuracy).ToString(Globalization.CultureInfo.InvariantCulture) & " mm"
        End If
        Dim denominator As Integer = If(GLB_MeasurementDisplayFormatFraction = 1, CInt(2 ^ accuracy), 0)
        Dim rounded As Double = If(denominator > 0, Math.Round(inches * denominator) / denominator, Math.Round(inches, accuracy))
        Dim feet As Integer = If(GLB_MeasurementDisplayFormat = 0, CInt(Math.Floor(rounded / 12)), 0)
        Dim rest As Double = rounded - feet * 12
        Dim inches_text As String
        If denominator > 0 Then
            Dim whole As Integer = CInt(Math.Floor(rest))
            Dim numerator As Integer = CInt(Math.Round((rest - whole) * denominator))
            Dim divisor As Integer = denominator
            Do While numerator > 0 AndAlso numerator Mod 2 = 0
                numerator \= 2
                divisor \= 2
            Loop
            inches_text = If(numerator = 0, whole.ToString, If(whole = 0, "", whole & " ") & numerator & "/" & divisor)
        Else
            inches_text = Math.Round(rest, accuracy).ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return If(feet > 0, feet & "' ", "") & inches_text & """"
    End Function

End Module
