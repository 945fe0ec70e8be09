' Stand-in for the parent program's own library RWP564.RWPDLL: the paper catalog, reading typed
' measurements, the angle helpers, the process check and ByteArray, as the program's files call them.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Globalization
Imports System.Text

Namespace RWP564

    ' A block of bytes; the program only makes one.
    Public Class ByteArray
    End Class

    Public NotInheritable Class RWPDLL

        Private Const CustomPaperIndex As Integer = 40

        Private Structure PaperInfo
            Public Name As String
            Public Width As Double      ' inches, the shorter side
            Public Height As Double
        End Structure

        Private Shared Papers As List(Of PaperInfo)

        ' Fills the paper catalog: US and ISO sizes in inches, index 40 the custom entry.
        Public Shared Sub InitializePageDescriptions()
            Papers = New List(Of PaperInfo)
            ' The first 20 (US) in inches, the ISO sizes from A0 in millimetres.
            Dim sizes As Object(,) = {{"Letter", 8.5, 11}, {"Legal", 8.5, 14}, {"Tabloid", 11, 17}, {"Executive", 7.25, 10.5},
                                      {"Statement", 5.5, 8.5}, {"Folio", 8.5, 13}, {"Government Letter", 8, 10.5}, {"Junior Legal", 5, 8},
                                      {"Index Card", 4, 6}, {"ANSI C", 17, 22}, {"ANSI D", 22, 34}, {"ANSI E", 34, 44},
                                      {"Arch A", 9, 12}, {"Arch B", 12, 18}, {"Arch C", 18, 24}, {"Arch D", 24, 36},
                                      {"Arch E", 36, 48}, {"Arch E1", 30, 42}, {"Arch E2", 26, 38}, {"Arch E3", 27, 39},
                                      {"A0", 841, 1189}, {"A1", 594, 841}, {"A2", 420, 594}, {"A3", 297, 420}, {"A4", 210, 297},
                                      {"A5", 148, 210}, {"A6", 105, 148}, {"A7", 74, 105}, {"B0", 1000, 1414}, {"B1", 707, 1000},
                                      {"B2", 500, 707}, {"B3", 353, 500}, {"B4", 250, 353}, {"B5", 176, 250}, {"B6", 125, 176},
                                      {"C3", 324, 458}, {"C4", 229, 324}, {"C5", 162, 229}, {"C6", 114, 162}, {"DL", 110, 220}}
            For i As Integer = 0 To sizes.GetUpperBound(0)
                Dim per_inch As Double = If(i < 20, 1, 25.4)
                Papers.Add(New PaperInfo With {.Name = CStr(sizes(i, 0)), .Width = CDbl(sizes(i, 1)) / per_inch, .Height = CDbl(sizes(i, 2)) / per_inch})
            Next
            Papers.Add(New PaperInfo With {.Name = "Custom"})
        End Sub

        ' The catalog index of a paper of width by height inches (either way round), or -1. The size
        ' may differ by 1/32 inch (measurement_scale 0, inches) or 1 mm (any other scale, metric).
        Public Shared Function GetPaperIndexFromPaperSize(ByVal measurement_scale As Integer, ByVal width As Double, ByVal height As Double, ByRef paper_index As Integer) As Integer
            If Papers Is Nothing Then InitializePageDescriptions()
            Dim tolerance As Double = If(measurement_scale = 0, 1 / 32, 1 / 25.4)
            Dim short_side As Double = Math.Min(width, height), long_side As Double = Math.Max(width, height)
            paper_index = -1
            For i As Integer = 0 To CustomPaperIndex - 1
                If Math.Abs(Papers(i).Width - short_side) <= tolerance AndAlso Math.Abs(Papers(i).Height - long_side) <= tolerance Then
                    paper_index = i
                    Exit For
                End If
            Next
            Return paper_index
        End Function

        ' The name of catalog entry paper_index, "" when there is none.
        Public Shared Function GetPaperInfoName(ByVal paper_index As Integer) As String
            If Papers Is Nothing Then InitializePageDescriptions()
            If paper_index < 0 OrElse paper_index >= Papers.Count Then Return ""
            Return Papers(paper_index).Name
        End Function

        ' True when a process named process_name (with or without ".exe") is running; ignore_case compares
        ' the names without regard to case, and exclude_self leaves this program's own process out.
        Public Shared Function IsApplicationRunning(ByVal process_name As String, ByVal ignore_case As Boolean, ByVal exclude_self As Boolean) As Boolean
            Dim name As String = process_name.Trim()
            If name.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
            Dim self_id As Integer = Process.GetCurrentProcess().Id
            For Each p As Process In Process.GetProcesses()
                Try
                    If exclude_self AndAlso p.Id = self_id Then Continue For
                    If String.Compare(p.ProcessName, name, ignore_case) = 0 Then Return True
                Catch ex As Exception
                    ' the process ended while the list was read
                End Try
            Next
            Return False
        End Function

        ' The signed turn in degrees from last_angle to current_angle the short way across 0/360, its
        ' size kept between minimum and maximum.
        Public Shared Function GetOffsetFromAngles(ByVal last_angle As Double, ByVal current_angle As Double, ByVal minimum As Double, ByVal maximum As Double) As Double
            Dim turn As Double = (current_angle - last_angle) Mod 360
            If turn > 180 Then turn -= 360
            If turn <= -180 Then turn += 360
            Dim size As Double = Math.Min(Math.Max(Math.Abs(turn), minimum), maximum)
            Return If(turn < 0, -size, size)
        End Function

        ' The next multiple of step_degrees past angle in the step's direction: 30 with 45 gives 45,
        ' 45 with 45 gives 90, 30 with -45 gives 0.
        Public Shared Function RotateToNextDegreeValue(ByVal angle As Double, ByVal step_degrees As Double) As Double
            If step_degrees = 0 Then Return angle
            Dim size As Double = Math.Abs(step_degrees)
            Dim steps As Double = Math.Round(angle / size, 9)
            If step_degrees > 0 Then Return (Math.Floor(steps) + 1) * size
            Return (Math.Ceiling(steps) - 1) * size
        End Function

        ' radians + delta, brought into 0 to 2π.
        Public Shared Function RotateRadiansValue(ByVal radians As Double, ByVal delta As Double) As Double
            Dim value As Double = (radians + delta) Mod (2 * Math.PI)
            If value < 0 Then value += 2 * Math.PI
            Return value
        End Function

        ' The position-th (1-based) part of text between delimiters, read as a number; 0 when there is none.
        Public Shared Function GetValueFromStringByPosition(ByVal text As String, ByVal position As Integer, ByVal delimiter As String) As Double
            If text Is Nothing OrElse position < 1 Then Return 0
            Dim parts As String() = text.Split(New String() {delimiter}, StringSplitOptions.None)
            If position > parts.Length Then Return 0
            Return Val(parts(position - 1).Trim())
        End Function

        ' Puts one space between each number (3, 27.25, 1/2) and each unit (Feet, mm, ', ") of a typed
        ' measurement: "2'3-1/2""" gives "2 ' 3 1/2 """. Anything else is kept as its own part.
        Public Shared Function SeparateMeasurementsInTextString(ByVal text As String) As String
            Dim parts As New List(Of String)
            Dim current As New StringBuilder()
            Dim kind As Integer = 0     ' 0 none, 1 number, 2 word
            For Each c As Char In text.Replace(ChrW(&H2032), "'").Replace(ChrW(&H2033), """")
                Dim c_kind As Integer = If(Char.IsDigit(c) OrElse c = "/"c OrElse (c = "."c AndAlso kind <> 2), 1, If(Char.IsLetter(c) OrElse c = "."c, 2, 3))
                If c_kind <> kind OrElse c_kind = 3 Then
                    If current.Length > 0 Then parts.Add(current.ToString())
                    current.Clear()
                End If
                kind = c_kind
                If Char.IsWhiteSpace(c) OrElse c = "-"c Then
                    kind = 0
                Else
                    current.Append(c)
                End If
            Next
            If current.Length > 0 Then parts.Add(current.ToString())
            Return String.Join(" ", parts)
        End Function

        ' The inches of a measurement as SeparateMeasurementsInTextString gives it: feet, inches,
        ' millimetres, centimetres or metres, in words, abbreviations or ' and ", parts added together
        ' ("2 Feet 3 Inches", "2 ' 3 """, "27.25 Inches", "450 mm", "3 1/2 """). A number with no unit is
        ' inches, or after feet the inches. -1 when more than max_inches (a max_inches of 0 or less is no
        ' limit), 0 when the text is no measurement. found_count gets the number of values read and
        ' measurement_type 1 for imperial, 2 for metric units.
        Public Shared Function ConvertTextStringValueToInches(ByVal text As String, ByVal max_inches As Double, ByRef found_count As Integer, ByRef measurement_type As Integer) As Double
            Dim parts As String() = text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim total As Double = 0
            Dim pending As Double = 0, has_pending As Boolean = False, pending_whole As Boolean = False
            Dim last_unit As Double = 0
            found_count = 0
            For Each part As String In parts
                Dim number As Double
                If ReadNumber(part, number) Then
                    ' "3 1/2": a fraction right after a whole number is added to it.
                    If has_pending AndAlso pending_whole AndAlso part.Contains("/") Then
                        pending += number
                        pending_whole = False
                    ElseIf has_pending Then
                        Return 0
                    Else
                        pending = number
                        has_pending = True
                        pending_whole = Not part.Contains("/") AndAlso Not part.Contains(".")
                    End If
                Else
                    Dim unit As Double = UnitInches(part)
                    If unit = 0 OrElse Not has_pending Then Return 0
                    total += pending * unit
                    found_count += 1
                    measurement_type = If(unit = 1 OrElse unit = 12, 1, 2)
                    last_unit = unit
                    has_pending = False
                End If
            Next
            If has_pending Then
                ' A bare number is inches; after feet it is the inches, after a metric unit it is invalid.
                If last_unit <> 0 AndAlso last_unit <> 12 Then Return 0
                total += pending
                found_count += 1
                If measurement_type = 0 Then measurement_type = 1
            End If
            If found_count = 0 Then Return 0
            If max_inches > 0 AndAlso total > max_inches Then Return -1
            Return total
        End Function

        Private Shared Function ReadNumber(ByVal part As String, ByRef number As Double) As Boolean
            Dim slash As Integer = part.IndexOf("/"c)
            If slash < 0 Then Return Double.TryParse(part, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, number)
            Dim top As Double, bottom As Double
            If Not Double.TryParse(part.Substring(0, slash), NumberStyles.None, CultureInfo.InvariantCulture, top) Then Return False
            If Not Double.TryParse(part.Substring(slash + 1), NumberStyles.None, CultureInfo.InvariantCulture, bottom) OrElse bottom = 0 Then Return False
            number = top / bottom
            Return True
        End Function

        ' Inches per unit, 0 for a word that is no unit.
        Private Shared Function UnitInches(ByVal unit As String) As Double
            Select Case unit.ToLowerInvariant().TrimEnd("."c)
                Case "'", "ft", "foot", "feet" : Return 12
                Case """", "in", "inch", "inches" : Return 1
                Case "mm", "millimeter", "millimeters", "millimetre", "millimetres" : Return 1 / 25.4
                Case "cm", "centimeter", "centimeters", "centimetre", "centimetres" : Return 1 / 2.54
                Case "m", "meter", "meters", "metre", "metres" : Return 1 / 0.0254
            End Select
            Return 0
        End Function

    End Class

End Namespace
