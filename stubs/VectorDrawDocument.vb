' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the document (layers, blocks, images, the layout's entities, view, switches), its layout,
' and Open/SaveAs in a plain XML format of the stand-in's own (see the project README).
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.Linq
Imports System.Xml.Linq
Imports VectorDraw.Actions
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Render

Namespace VectorDraw.Professional.vdObjects

    Public Class vdDocument
        Public Enum LockLayerMethodEnum
            None = 0
        End Enum

        Friend mControl As VectorDraw.Professional.Control.VectorDrawBaseControl
        Private mNextHandle As Long = 1
        Private mLoading As Boolean
        Private mTemporary As vdSelection

        Public Sub New()
            ActiveLayOut = New vdLayout(Me)
            Reset()
        End Sub

        ' An empty drawing: layer "0" (active), no blocks, images or entities.
        Private Sub Reset()
            Layers.RemoveAll()
            Blocks.RemoveAll()
            Images.RemoveAll()
            ActiveLayOut.Entities.RemoveAll()
            mTemporary = Nothing
            mNextHandle = 1
            ActiveLayer = Layers.Add("0")
        End Sub

        Public ReadOnly Property Layers As New vdLayers(Me)
        Public ReadOnly Property Blocks As New vdBlocks(Me)
        Public ReadOnly Property Images As New vdImages(Me)
        ''' <summary>The named selection sets (the stand-in keeps none).</summary>
        Public ReadOnly Property Selections As New vdSelections()
        Public ReadOnly Property ActiveLayOut As vdLayout
        Public Property ActiveLayer As vdLayer
        Public ReadOnly Property Palette As New vdPalette()
        Public Property Background As Color = Color.Black
        Public ReadOnly Property GlobalRenderProperties As New vdRenderGlobalProperties()

        ' Switches the program sets, kept as plain values.
        Public Property FreezeActions As Boolean
        Public Property ShowUCSAxis As Boolean = True
        Public Property EnableAutoFocus As Boolean = True
        Public Property EnableAutoGripOn As Boolean = True
        Public Property EnableUrls As Boolean = True
        Public Property EnableToolTips As Boolean = True
        Public Property MouseWheelZoomScale As Double = 0.8
        Public Property LockLayerMethod As LockLayerMethodEnum
        Public Property RenderingQuality As vdRender.RenderingQualityMode
        Public Property RenderMode As vdRender.Mode
        Public Property ImageSaveJPGQuality As Integer = 75

        ''' <summary>When off, freezing the active layer is refused.</summary>
        Public Property EnableActiveLayerFrozen As Boolean

        ''' <summary>The height of the view in drawing units, around ViewCenter.</summary>
        Public Property ViewSize As Double = 10.0
        Friend Property ViewCenter As gPoint = New gPoint()

        ' ---- view ----

        Friend Function ViewPixels() As Size
            If mControl Is Nothing Then Return New Size(1, 1)
            Return New Size(Math.Max(1, mControl.ClientSize.Width), Math.Max(1, mControl.ClientSize.Height))
        End Function

        Friend Function World2Pixel() As Matrix
            Dim sz As Size = ViewPixels()
            Dim ps As Double = ViewSize / sz.Height
            Return New Matrix(1 / ps, 0, 0, -1 / ps, sz.Width / 2 - ViewCenter.x / ps, sz.Height / 2 + ViewCenter.y / ps)
        End Function

        Friend Function Pixel2World(px As Double, py As Double) As gPoint
            Dim sz As Size = ViewPixels()
            Dim ps As Double = ViewSize / sz.Height
            Return New gPoint(ViewCenter.x + (px - sz.Width / 2) * ps, ViewCenter.y - (py - sz.Height / 2) * ps)
        End Function

        ''' <summary>Centres the view on the visible entities of layers that are not frozen and fits them.</summary>
        Public Sub ZoomExtents()
            Dim b As Box = ActiveLayOut.Entities.GetBoundingBox(True, True)
            If b.IsEmpty Then Return
            Dim sz As Size = ViewPixels()
            ViewCenter = b.MidPoint
            Dim size As Double = Math.Max(b.Height, b.Width * sz.Height / sz.Width)
            If size > 0 Then ViewSize = size
        End Sub

        ''' <summary>Repaints the view (at once with regen, else on the next paint) and drops what
        ''' DrawScreenTemporary showed.</summary>
        Public Sub Redraw(Optional regen As Boolean = True)
            mTemporary = Nothing
            ObjectChanged(regen)
        End Sub

        Friend Sub ObjectChanged(now As Boolean)
            If mControl Is Nothing Then Return
            If now Then mControl.Refresh() Else mControl.Invalidate()
        End Sub

        ''' <summary>Shows the selection's current state at once, drawn over the drawing even where its
        ''' entities are invisible, until the next Redraw.</summary>
        Public Sub DrawScreenTemporary(selection As vdSelection)
            mTemporary = selection
            ObjectChanged(True)
        End Sub

        ''' <summary>Paints the shown entities, then the temporary selection, through m (drawing units to pixels).</summary>
        Friend Sub DrawEntities(g As Graphics, m As Matrix)
            For Each f As vdFigure In ActiveLayOut.Entities.Items
                If f.IsShown() Then f.Draw(g, m, Me)
            Next
            If mTemporary IsNot Nothing Then
                For Each f As vdFigure In mTemporary.Items
                    If Not f.Deleted Then f.Draw(g, m, Me)
                Next
            End If
        End Sub

        ''' <summary>The mouse position in drawing units.</summary>
        Public Function CCS_CursorPos() As gPoint
            If mControl Is Nothing Then Return New gPoint(ActiveLayOut.OverAllActiveAction.MouseLocation)
            Dim p As System.Drawing.Point = mControl.PointToClient(System.Windows.Forms.Control.MousePosition)
            Return Pixel2World(p.X, p.Y)
        End Function

        ''' <summary>The top-most shown entity with grips showing that has a grip within the pick size of
        ''' pt (drawing units); gripIndex is that grip's index, -1 when none.</summary>
        Public Function GetGripFromPoint(pt As gPoint, ByRef gripIndex As Integer) As vdFigure
            Dim tol As Double = GlobalRenderProperties.PickSize * ActiveLayOut.PixelSize
            For i As Integer = ActiveLayOut.Entities.Count - 1 To 0 Step -1
                Dim f As vdFigure = ActiveLayOut.Entities(i)
                If Not f.ShowGrips OrElse Not f.IsShown() Then Continue For
                Dim grips() As gPoint = f.GetGrips()
                For g As Integer = 0 To grips.Length - 1
                    If grips(g).Distance2D(pt) <= tol Then
                        gripIndex = g
                        Return f
                    End If
                Next
            Next
            gripIndex = -1
            Return Nothing
        End Function

        ' ---- handles ----

        Friend Sub AssignHandle(obj As vdPrimary)
            If mLoading OrElse obj.Handle <> 0 Then Return
            obj.Handle = mNextHandle
            mNextHandle += 1
        End Sub

        ''' <summary>The entities of the layout and of the blocks that are not deleted.</summary>
        Friend Iterator Function AllFigures() As IEnumerable(Of vdFigure)
            For Each f As vdFigure In ActiveLayOut.Entities.Items
                If Not f.Deleted Then Yield f
            Next
            For Each b As vdBlock In Blocks.Items
                For Each f As vdFigure In b.Entities.Items
                    If Not f.Deleted Then Yield f
                Next
            Next
        End Function

        Private Iterator Function AllObjects() As IEnumerable(Of vdPrimary)
            For Each l As vdLayer In Layers.Items
                Yield l
            Next
            For Each d As vdImageDef In Images.Items
                Yield d
            Next
            For Each b As vdBlock In Blocks.Items
                Yield b
            Next
            For Each f As vdFigure In AllFigures()
                Yield f
            Next
        End Function

        ' ---- files ----

        ''' <summary>Reads a drawing written by SaveAs (README: "The drawing file"). False when the file
        ''' cannot be read; the document is then empty.</summary>
        Public Function Open(fileName As String) As Boolean
            Try
                Dim root As XElement = XElement.Load(fileName)
                ' Only a file whose root element is vdDocument is read, so a vdml, vdcl, DXF or
                ' DWG drawing, which VectorDraw itself opens, gives False and the document is left
                ' empty.
                If root.Name.LocalName <> "vdDocument" Then Return False
                mLoading = True
                Reset()
                ActiveLayer = Nothing
                For Each le As XElement In root.Elements("layers").Elements("layer")
                    Dim l As vdLayer = Layers.Add(GetS(le, "name", "0"))
                    l.Handle = CLng(GetD(le, "handle"))
                    l.Frozen = GetB(le, "frozen", False)
                    l.Lock = GetB(le, "lock", False)
                    l.PenColor = vdColor.Parse(GetS(le, "color", "#FF000000"))
                Next
                For Each ie As XElement In root.Elements("images").Elements("image")
                    Images.Add(GetS(ie, "name")).Handle = CLng(GetD(ie, "handle"))
                Next
                Dim blockElements As List(Of XElement) = root.Elements("blocks").Elements("block").ToList()
                For Each be As XElement In blockElements
                    Dim b As New vdBlock()
                    b.Name = GetS(be, "name")
                    b.Handle = CLng(GetD(be, "handle"))
                    Blocks.Add(b)
                Next
                For i As Integer = 0 To blockElements.Count - 1
                    For Each fe As XElement In blockElements(i).Elements()
                        Blocks(i).Entities.AddItem(FigureFromXml(fe))
                    Next
                Next
                For Each fe As XElement In root.Elements("entities").Elements()
                    ActiveLayOut.Entities.AddItem(FigureFromXml(fe))
                Next
                ActiveLayer = Layers.Add(GetS(root, "activeLayer", "0"))
                mLoading = False
                mNextHandle = Math.Max(CLng(GetD(root, "nextHandle", 1)), AllObjects().Select(Function(o) o.Handle).DefaultIfEmpty(0).Max() + 1)
                For Each o As vdPrimary In AllObjects().ToList()
                    AssignHandle(o)
                Next
                Return True
            Catch ex As Exception
                mLoading = False
                Reset()
                Return False
            End Try
        End Function

        Private Function FigureFromXml(el As XElement) As vdFigure
            Dim f As vdFigure
            Select Case el.Name.LocalName
                Case "vdRect" : f = New vdRect()
                Case "vdInsert" : f = New vdInsert()
                Case "vdImage" : f = New vdImage()
                Case "vdText" : f = New vdText()
                Case "vdLine" : f = New vdLine(Nothing)
                Case "vdPolyline" : f = New vdPolyline()
                Case "vdCircle" : f = New vdCircle()
                Case "vdEllipse" : f = New vdEllipse()
                Case "vdArc" : f = New vdArc()
                Case Else : Return Nothing
            End Select
            f.Document = Me
            f.ReadXml(el, Me)
            Return f
        End Function

        ''' <summary>Writes the drawing (deleted objects left out) in the stand-in's XML format; format is
        ''' recorded in the file. False when the file cannot be written.</summary>
        Public Function SaveAs(fileName As String, options As Object, format As String) As Boolean
            ' The output is always this XML whatever the file name or format says, and options is
            ' never read; VectorDraw instead writes vdml, vdcl, DXF and other formats depending on
            ' the file's extension.
            Try
                Dim root As New XElement("vdDocument")
                root.SetAttributeValue("format", If(format, ""))
                root.SetAttributeValue("nextHandle", mNextHandle)
                root.SetAttributeValue("activeLayer", If(ActiveLayer Is Nothing, "0", ActiveLayer.Name))
                Dim layers As New XElement("layers")
                For Each l As vdLayer In Me.Layers.Items
                    If l.Deleted Then Continue For
                    layers.Add(New XElement("layer", New XAttribute("handle", l.Handle), New XAttribute("name", l.Name),
                                            New XAttribute("frozen", If(l.Frozen, "1", "0")), New XAttribute("lock", If(l.Lock, "1", "0")),
                                            New XAttribute("color", l.PenColor.ToText())))
                Next
                Dim images As New XElement("images")
                For Each d As vdImageDef In Me.Images.Items
                    If Not d.Deleted Then images.Add(New XElement("image", New XAttribute("handle", d.Handle), New XAttribute("name", d.Name)))
                Next
                Dim blocks As New XElement("blocks")
                For Each b As vdBlock In Me.Blocks.Items
                    If b.Deleted Then Continue For
                    Dim be As New XElement("block", New XAttribute("handle", b.Handle), New XAttribute("name", b.Name))
                    AddFigures(be, b.Entities)
                    blocks.Add(be)
                Next
                Dim entities As New XElement("entities")
                AddFigures(entities, ActiveLayOut.Entities)
                root.Add(layers, images, blocks, entities)
                root.Save(fileName)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Sub AddFigures(parent As XElement, entities As vdEntities)
            For Each f As vdFigure In entities.Items
                If f.Deleted Then Continue For
                Dim el As New XElement(f._TypeName)
                f.WriteXml(el, Me)
                parent.Add(el)
            Next
        End Sub
    End Class

    ''' <summary>The model layout: its entities, picking and the view's matrices.</summary>
    Public Class vdLayout
        Private ReadOnly mDoc As vdDocument

        Friend Sub New(doc As vdDocument)
            mDoc = doc
            Entities.Document = doc
            ActiveActionRender = New vdRender(doc)
        End Sub

        Public ReadOnly Property Entities As New vdEntities()

        ''' <summary>Drawing units per screen pixel.</summary>
        Public ReadOnly Property PixelSize As Double
            Get
                Return mDoc.ViewSize / mDoc.ViewPixels().Height
            End Get
        End Property

        Public ReadOnly Property ActiveActionRender As vdRender
        Public ReadOnly Property OverAllActiveAction As New BaseAction()

        ''' <summary>Drawing units to view units (drawing units relative to the view centre).</summary>
        Public ReadOnly Property World2ViewMatrix As Matrix
            Get
                Dim m As New Matrix()
                m.TranslateMatrix(-1 * mDoc.ViewCenter)
                Return m
            End Get
        End Property

        ''' <summary>The top-most shown entity under the pixel pt, within pickSize pixels; with
        ''' skipLockedLayers, entities on locked layers are passed over.</summary>
        Public Function GetEntityFromPoint(pt As VectorDraw.Geometry.POINT, pickSize As Integer, skipLockedLayers As Boolean) As vdFigure
            Dim wp As gPoint = mDoc.Pixel2World(pt.x, pt.y)
            Dim tol As Double = pickSize * PixelSize
            For i As Integer = Entities.Count - 1 To 0 Step -1
                Dim f As vdFigure = Entities(i)
                If Not f.IsShown() Then Continue For
                If skipLockedLayers AndAlso f.Layer IsNot Nothing AndAlso f.Layer.Lock Then Continue For
                If f.HitTest(wp, tol) Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Paints the part of the drawing inside viewBox (view units) over width x height pixels.</summary>
        Public Sub RenderToGraphics(g As Graphics, viewBox As Box, width As Integer, height As Integer)
            Dim m As Matrix = World2ViewMatrix
            m.TranslateMatrix(-viewBox.Left, -viewBox.Top, 0)
            m.ScaleMatrix(width / viewBox.Width, -height / viewBox.Height)
            g.Clear(mDoc.Background)
            mDoc.DrawEntities(g, m)
        End Sub
    End Class

    ''' <summary>Reading and writing the XML attributes of the drawing file (invariant culture).</summary>
    Friend Module VdXml
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Function Num(v As Double) As String
            Return v.ToString("R", Inv)
        End Function

        Function GetS(el As XElement, name As String, Optional def As String = "") As String
            Dim a As XAttribute = el.Attribute(name)
            Return If(a Is Nothing, def, a.Value)
        End Function

        Function GetD(el As XElement, name As String, Optional def As Double = 0.0) As Double
            Dim a As XAttribute = el.Attribute(name)
            Return If(a Is Nothing OrElse a.Value.Trim() = "", def, Double.Parse(a.Value, NumberStyles.Float, Inv))
        End Function

        Function GetB(el As XElement, name As String, def As Boolean) As Boolean
            Dim s As String = GetS(el, name, "").Trim().ToLowerInvariant()
            If s = "" Then Return def
            Return s = "1" OrElse s = "true"
        End Function

        Sub WritePoint(el As XElement, p As gPoint, prefix As String)
            el.SetAttributeValue(prefix & "x", Num(p.x))
            el.SetAttributeValue(prefix & "y", Num(p.y))
            el.SetAttributeValue(prefix & "z", Num(p.z))
        End Sub

        Function ReadPoint(el As XElement, prefix As String) As gPoint
            Return New gPoint(GetD(el, prefix & "x"), GetD(el, prefix & "y"), GetD(el, prefix & "z"))
        End Function

        ''' <summary>One &lt;xprop name type&gt;value&lt;/xprop&gt; per property; type string, int, long,
        ''' double, single, bool, point ("x y z") or null.</summary>
        Sub WriteXProps(el As XElement, props As vdXProperties)
            For Each p As vdXProperty In props.Items
                Dim v As Object = p.PropValue
                Dim type As String = "string", text As String
                If v Is Nothing Then
                    type = "null" : text = ""
                ElseIf TypeOf v Is gPoint Then
                    Dim pt As gPoint = CType(v, gPoint)
                    type = "point" : text = Num(pt.x) & " " & Num(pt.y) & " " & Num(pt.z)
                ElseIf TypeOf v Is Integer OrElse TypeOf v Is Short Then
                    type = "int" : text = CInt(v).ToString(Inv)
                ElseIf TypeOf v Is Long Then
                    type = "long" : text = CLng(v).ToString(Inv)
                ElseIf TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                    type = "double" : text = Num(CDbl(v))
                ElseIf TypeOf v Is Single Then
                    type = "single" : text = CSng(v).ToString("R", Inv)
                ElseIf TypeOf v Is Boolean Then
                    type = "bool" : text = If(CBool(v), "1", "0")
                Else
                    text = v.ToString()
                End If
                el.Add(New XElement("xprop", New XAttribute("name", p.Name), New XAttribute("type", type), text))
            Next
        End Sub

        Sub ReadXProps(el As XElement, props As vdXProperties)
            For Each xe As XElement In el.Elements("xprop")
                Dim text As String = xe.Value
                Dim v As Object
                Select Case GetS(xe, "type", "string").ToLowerInvariant()
                    Case "null" : v = Nothing
                    Case "point"
                        Dim parts() As String = text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim c(2) As Double
                        For i As Integer = 0 To Math.Min(2, parts.Length - 1)
                            c(i) = Double.Parse(parts(i), NumberStyles.Float, Inv)
                        Next
                        v = New gPoint(c(0), c(1), c(2))
                    Case "int" : v = Integer.Parse(text, Inv)
                    Case "long" : v = Long.Parse(text, Inv)
                    Case "double" : v = Double.Parse(text, NumberStyles.Float, Inv)
                    Case "single" : v = Single.Parse(text, NumberStyles.Float, Inv)
                    Case "bool" : v = (text.Trim() = "1" OrElse text.Trim().ToLowerInvariant() = "true")
                    Case Else : v = text
                End Select
                props.Add(GetS(xe, "name"), v)
            Next
        End Sub
    End Module

End Namespace
