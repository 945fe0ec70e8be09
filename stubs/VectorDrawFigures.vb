' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the figures (entities) - geometry, bounding boxes, transforms, picking, GDI+ drawing and
' their part of the XML file.
Imports System.Drawing
Imports System.Linq
Imports System.Xml.Linq
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries

Namespace VectorDraw.Professional.vdPrimaries

    ''' <summary>An entity. A figure whose Layer is Nothing is on layer "0".</summary>
    Public Class vdFigure
        Inherits vdPrimary

        Public Enum VisibilityEnum
            Visible = 0
            Invisible = 1
        End Enum

        Friend mLayer As vdLayer
        ' Insertion point and rotation (radians, counter-clockwise about it) of the figures that have one.
        Friend mIns As gPoint
        Friend mRotation As Double

        Public Property Visibility As VisibilityEnum = VisibilityEnum.Visible
        Public Property PenWidth As Double
        Public Property LineType As vdLineType
        Public Property ShowGrips As Boolean = True
        ''' <summary>
        ''' Here HighLight is only kept and written to the file: no Draw in this stub reads it,
        ''' while VectorDraw draws a highlighted figure so that it stands out.
        ''' </summary>
        Public Property HighLight As Boolean
        Public Property URL As String = ""
        Public Property PenColor As vdColor = New vdColor()
        ''' <summary>The fill (Nothing: none); the program sets it on rects, images, polylines, circles,
        ''' ellipses and arcs.</summary>
        Public Property HatchProperties As vdHatchProperties

        Public Property Layer As vdLayer
            Get
                If mLayer IsNot Nothing OrElse Document Is Nothing Then Return mLayer
                Return Document.Layers.FindName("0")
            End Get
            Set(value As vdLayer)
                mLayer = value
            End Set
        End Property

        ''' <summary>The box around the figure in drawing units (empty for a figure without geometry).</summary>
        Public Overridable ReadOnly Property BoundingBox As Box
            Get
                Return New Box()
            End Get
        End Property

        ' A figure without geometry has nothing to move.
        Public Overridable Sub Transformby(m As Matrix)
        End Sub

        ''' <summary>A copy (new handle), for doc or, with Nothing, for the same document.</summary>
        Public Overridable Function Clone(doc As vdDocument) As Object
            Dim c As vdFigure = CType(MemberwiseClone(), vdFigure)
            c.Handle = 0
            c.PenColor = PenColor.Clone()
            c.XProperties = XProperties.Clone()
            If mIns IsNot Nothing Then c.mIns = New gPoint(mIns)
            If HatchProperties IsNot Nothing Then c.HatchProperties = CType(HatchProperties.Clone(), vdHatchProperties)
            If doc IsNot Nothing Then c.Document = doc
            Return c
        End Function

        ''' <summary>Repaints the view at once.</summary>
        Public Sub Invalidate()
            If Document IsNot Nothing Then Document.ObjectChanged(True)
        End Sub

        Public Sub SetUnRegisterDocument(doc As vdDocument)
            Document = doc
        End Sub

        ''' <summary>The document's defaults: active layer, pen by layer, thin pen, visible.</summary>
        Public Sub setDocumentDefaults()
            If Document Is Nothing Then Return
            mLayer = Document.ActiveLayer
            PenColor = New vdColor()
            PenWidth = 0
            Visibility = VisibilityEnum.Visible
        End Sub

        ''' <summary>Not deleted, visible, and its layer not frozen.</summary>
        Friend Function IsShown() As Boolean
            Return Not Deleted AndAlso Visibility = VisibilityEnum.Visible AndAlso (Layer Is Nothing OrElse Not Layer.Frozen)
        End Function

        ''' <summary>The grip points (a rect's: 0 its insertion corner, 1 the opposite corner).</summary>
        Friend Overridable Function GetGrips() As gPoint()
            Return New gPoint() {}
        End Function

        ''' <summary>Whether p (drawing units) is on the figure, within tol.</summary>
        Friend Overridable Function HitTest(p As gPoint, tol As Double) As Boolean
            ' Picking here tests only the bounding box, not the drawn shape, so every figure that
            ' keeps this test (lines, polylines, text) is hit anywhere inside its box. For
            ' example, a line from (0,0) to (10,10) with tol 0 gives the box Left 0, Right 10,
            ' Bottom 0, Top 10, so the point (10,0) counts as a hit even though it lies far from
            ' the line. VectorDraw picks by the figure's actual geometry.
            Dim b As Box = BoundingBox
            Return Not b.IsEmpty AndAlso InRange(p.x, b.Left, b.Right, tol) AndAlso InRange(p.y, b.Bottom, b.Top, tol)
        End Function

        ''' <summary>Paints the figure; m maps its coordinates to pixels. A figure without geometry draws nothing.</summary>
        Friend Overridable Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
        End Sub

        Friend Overridable Sub WriteXml(el As XElement, doc As vdDocument)
            el.SetAttributeValue("handle", Handle)
            el.SetAttributeValue("layer", If(mLayer IsNot Nothing AndAlso doc.Layers.Items.Contains(mLayer), mLayer.Name, "0"))
            el.SetAttributeValue("label", Label)
            el.SetAttributeValue("url", URL)
            el.SetAttributeValue("visible", If(Visibility = VisibilityEnum.Visible, "1", "0"))
            el.SetAttributeValue("showGrips", If(ShowGrips, "1", "0"))
            el.SetAttributeValue("highLight", If(HighLight, "1", "0"))
            el.SetAttributeValue("penColor", PenColor.ToText())
            el.SetAttributeValue("penWidth", Num(PenWidth))
            If LineType IsNot Nothing Then el.SetAttributeValue("lineType", LineType.Name)
            If mIns IsNot Nothing Then
                WritePoint(el, mIns, "")
                el.SetAttributeValue("rotation", Num(mRotation))
            End If
            If HatchProperties IsNot Nothing Then
                el.SetAttributeValue("fill", If(HatchProperties.FillMode = VdConstFill.VdFillModeSolid, "solid", "none"))
                el.SetAttributeValue("fillColor", HatchProperties.FillColor.ToText())
            End If
            WriteXProps(el, XProperties)
        End Sub

        Friend Overridable Sub ReadXml(el As XElement, doc As vdDocument)
            Handle = CLng(GetD(el, "handle"))
            Dim layerName As String = GetS(el, "layer", "0")
            mLayer = doc.Layers.FindName(layerName)
            If mLayer Is Nothing Then mLayer = doc.Layers.Add(layerName)
            Label = GetS(el, "label")
            URL = GetS(el, "url")
            Visibility = If(GetB(el, "visible", True), VisibilityEnum.Visible, VisibilityEnum.Invisible)
            ShowGrips = GetB(el, "showGrips", True)
            HighLight = GetB(el, "highLight", False)
            PenColor = vdColor.Parse(GetS(el, "penColor", "bylayer"))
            PenWidth = GetD(el, "penWidth")
            If el.Attribute("lineType") IsNot Nothing Then LineType = New vdLineType(GetS(el, "lineType"))
            If mIns IsNot Nothing Then
                mIns = ReadPoint(el, "")
                mRotation = NormalizeAngle(GetD(el, "rotation"))
            End If
            If el.Attribute("fill") IsNot Nothing Then
                HatchProperties = New vdHatchProperties(If(GetS(el, "fill").ToLowerInvariant() = "solid", VdConstFill.VdFillModeSolid, VdConstFill.VdFillModeNone))
                HatchProperties.FillColor = vdColor.Parse(GetS(el, "fillColor", "bylayer"))
            End If
            ReadXProps(el, XProperties)
        End Sub

        ' ---- helpers shared by the figures ----

        Friend Shared Function NormalizeAngle(a As Double) As Double
            Dim t As Double = a Mod (2 * Math.PI)
            If t < 0 Then t += 2 * Math.PI
            If t < 0.000000001 OrElse 2 * Math.PI - t < 0.000000001 Then t = 0.0
            Return t
        End Function

        Friend Shared Function InRange(v As Double, a As Double, b As Double, tol As Double) As Boolean
            Return v >= Math.Min(a, b) - tol AndAlso v <= Math.Max(a, b) + tol
        End Function

        ''' <summary>Corners of a w x h frame at ins turned by rot: 0 ins, 1 along w, 2 opposite, 3 along h.</summary>
        Friend Shared Function FrameCorners(ins As gPoint, rot As Double, w As Double, h As Double) As gPoint()
            Dim cs As Double = Math.Cos(rot), sn As Double = Math.Sin(rot)
            Return New gPoint() {New gPoint(ins),
                                 New gPoint(ins.x + w * cs, ins.y + w * sn, ins.z),
                                 New gPoint(ins.x + w * cs - h * sn, ins.y + w * sn + h * cs, ins.z),
                                 New gPoint(ins.x - h * sn, ins.y + h * cs, ins.z)}
        End Function

        ''' <summary>p in the frame's own axes (origin ins, x along rot).</summary>
        Friend Shared Function ToLocal(p As gPoint, ins As gPoint, rot As Double) As gPoint
            Dim dx As Double = p.x - ins.x, dy As Double = p.y - ins.y
            Dim cs As Double = Math.Cos(rot), sn As Double = Math.Sin(rot)
            Return New gPoint(dx * cs + dy * sn, -dx * sn + dy * cs)
        End Function

        ''' <summary>Moves a frame (insertion point and rotation) by m; sx, sy: how m stretches its axes.</summary>
        Friend Shared Sub TransformFrame(m As Matrix, ByRef ins As gPoint, ByRef rot As Double, ByRef sx As Double, ByRef sy As Double)
            Dim vx As gPoint = m.TransformVector(Math.Cos(rot), Math.Sin(rot))
            Dim vy As gPoint = m.TransformVector(-Math.Sin(rot), Math.Cos(rot))
            ins = m.Transform(ins)
            rot = NormalizeAngle(Math.Atan2(vx.y, vx.x))
            sx = Math.Sqrt(vx.x ^ 2 + vx.y ^ 2)
            sy = Math.Sqrt(vy.x ^ 2 + vy.y ^ 2)
            If Math.Abs(sx - 1) < 0.000000000001 Then sx = 1
            If Math.Abs(sy - 1) < 0.000000000001 Then sy = 1
        End Sub

        Friend Shared Function Px(m As Matrix, p As gPoint) As PointF
            Dim q As gPoint = m.Transform(p)
            Return New PointF(CSng(q.x), CSng(q.y))
        End Function

        ''' <summary>Pixels per drawing unit of m.</summary>
        Friend Shared Function ScaleOf(m As Matrix) As Double
            Dim v As gPoint = m.TransformVector(1, 0)
            Return Math.Sqrt(v.x ^ 2 + v.y ^ 2)
        End Function

        Friend Function MakePen(doc As vdDocument, m As Matrix) As Pen
            ' The pen is always solid. LineType is kept and saved but never read when drawing,
            ' whereas a dashed or other CAD line type changes how VectorDraw draws the figure's
            ' lines.
            Return New Pen(PenColor.Resolve(doc, Layer), CSng(Math.Max(1.0, PenWidth * ScaleOf(m))))
        End Function

        Friend Function SolidFill() As Boolean
            Return HatchProperties IsNot Nothing AndAlso HatchProperties.FillMode = VdConstFill.VdFillModeSolid
        End Function

        Friend Sub DrawOutline(g As Graphics, m As Matrix, doc As vdDocument, pts As gPoint(), closed As Boolean)
            Dim pix() As PointF = pts.Select(Function(p) Px(m, p)).ToArray()
            If pix.Length < 2 Then Return
            If closed AndAlso SolidFill() Then
                Using br As New SolidBrush(HatchProperties.FillColor.Resolve(doc, Layer))
                    g.FillPolygon(br, pix)
                End Using
            End If
            Using pen As Pen = MakePen(doc, m)
                If closed Then g.DrawPolygon(pen, pix) Else g.DrawLines(pen, pix)
            End Using
        End Sub
    End Class

End Namespace

Namespace VectorDraw.Professional.vdFigures

    ''' <summary>A figure placed at InsertionPoint and turned by Rotation (radians) about it: vdInsert and
    ''' the frames.</summary>
    Public MustInherit Class vdPlacedFigure
        Inherits vdFigure

        Friend Sub New()
            mIns = New gPoint()
        End Sub

        Public Property InsertionPoint As gPoint
            Get
                Return mIns
            End Get
            Set(value As gPoint)
                mIns = New gPoint(value)
            End Set
        End Property

        Public Property Rotation As Double
            Get
                Return mRotation
            End Get
            Set(value As Double)
                mRotation = NormalizeAngle(value)
            End Set
        End Property
    End Class

    ''' <summary>A Width x height frame whose lower-left corner before rotation is InsertionPoint: vdRect
    ''' and vdImage.</summary>
    Public MustInherit Class vdFrameFigure
        Inherits vdPlacedFigure

        Public Property Width As Double

        ''' <summary>The frame's height: the rect's own, the image's from its picture.</summary>
        Friend MustOverride Function FrameHeight() As Double

        ''' <summary>Stretches the height by sy after a transform (the image's follows its width).</summary>
        Friend Overridable Sub StretchHeight(sy As Double)
        End Sub

        Friend Function Corners() As gPoint()
            Return FrameCorners(mIns, mRotation, Width, FrameHeight())
        End Function

        Public Overrides ReadOnly Property BoundingBox As Box
            Get
                Return New Box(Corners())
            End Get
        End Property

        Public Overrides Sub Transformby(m As Matrix)
            Dim sx, sy As Double
            TransformFrame(m, mIns, mRotation, sx, sy)
            Width *= sx
            StretchHeight(sy)
        End Sub

        Friend Overrides Function HitTest(p As gPoint, tol As Double) As Boolean
            Dim l As gPoint = ToLocal(p, mIns, mRotation)
            Return InRange(l.x, 0, Width, tol) AndAlso InRange(l.y, 0, FrameHeight(), tol)
        End Function
    End Class

    ''' <summary>A rectangle: InsertionPoint is the lower-left corner before rotation; Rotation (radians)
    ''' turns it about the insertion point.</summary>
    Public Class vdRect
        Inherits vdFrameFigure

        Public Property Height As Double

        Friend Sub New()
        End Sub

        Public Sub New(doc As vdDocument, insertionPoint As gPoint, width As Double, height As Double, rotation As Double)
            Document = doc
            setDocumentDefaults()
            mIns = New gPoint(insertionPoint)
            Me.Width = width
            Me.Height = height
            mRotation = NormalizeAngle(rotation)
        End Sub

        Friend Overrides Function FrameHeight() As Double
            Return Height
        End Function

        Friend Overrides Sub StretchHeight(sy As Double)
            Height *= sy
        End Sub

        Friend Overrides Function GetGrips() As gPoint()
            Dim c() As gPoint = Corners()
            Return New gPoint() {c(0), c(2)}
        End Function

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            DrawOutline(g, m, doc, Corners(), True)
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            el.SetAttributeValue("width", Num(Width))
            el.SetAttributeValue("height", Num(Height))
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            Width = GetD(el, "width")
            Height = GetD(el, "height")
        End Sub
    End Class

    ''' <summary>A block placed at InsertionPoint, scaled by Xscale/Yscale and turned by Rotation about it.</summary>
    Public Class vdInsert
        Inherits vdPlacedFigure

        Public Property Block As vdBlock
        Public Property Xscale As Double = 1.0
        Public Property Yscale As Double = 1.0

        Friend Sub New()
        End Sub

        ''' <summary>zScale is accepted for the signature; the stand-in is 2D.</summary>
        Public Sub New(doc As vdDocument, block As vdBlock, insertionPoint As gPoint, rotation As Double, xScale As Double, yScale As Double, zScale As Double)
            Document = doc
            setDocumentDefaults()
            Me.Block = block
            mIns = New gPoint(insertionPoint)
            mRotation = NormalizeAngle(rotation)
            Me.Xscale = xScale
            Me.Yscale = yScale
        End Sub

        ''' <summary>Block coordinates to drawing units.</summary>
        Friend Function InsertMatrix() As Matrix
            Dim m As New Matrix()
            m.ScaleMatrix(Xscale, Yscale)
            m.RotateZMatrix(mRotation)
            m.TranslateMatrix(mIns)
            Return m
        End Function

        ''' <summary>The block's entities scaled and turned about the insertion point.</summary>
        Public Overrides ReadOnly Property BoundingBox As Box
            Get
                If Block Is Nothing Then Return New Box()
                Dim b As New Box()
                Dim m As Matrix = InsertMatrix()
                For Each f As vdFigure In Block.Entities.Items
                    If f.Deleted Then Continue For
                    Dim fb As New Box(f.BoundingBox)
                    If fb.IsEmpty Then Continue For
                    fb.TransformBy(m)
                    b.AddBox(fb)
                Next
                Return b
            End Get
        End Property

        Public Overrides Sub Transformby(m As Matrix)
            Dim sx, sy As Double
            TransformFrame(m, mIns, mRotation, sx, sy)
            Xscale *= sx
            Yscale *= sy
        End Sub

        Friend Overrides Function HitTest(p As gPoint, tol As Double) As Boolean
            If Block Is Nothing Then Return False
            Dim l As gPoint = ToLocal(p, mIns, mRotation)
            Dim bb As Box = Block.BoundingBox
            Dim t As Double = tol / Math.Min(Math.Abs(Xscale), Math.Abs(Yscale))
            Return Not bb.IsEmpty AndAlso InRange(l.x / Xscale, bb.Left, bb.Right, t) AndAlso InRange(l.y / Yscale, bb.Bottom, bb.Top, t)
        End Function

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            If Block Is Nothing Then Return
            Dim bm As Matrix = InsertMatrix().Compose(m)
            For Each f As vdFigure In Block.Entities.Items
                If f.IsShown() Then f.Draw(g, bm, doc)
            Next
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            el.SetAttributeValue("block", If(Block Is Nothing, 0L, Block.Handle))
            el.SetAttributeValue("xscale", Num(Xscale))
            el.SetAttributeValue("yscale", Num(Yscale))
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            Dim h As Long = CLng(GetD(el, "block"))
            Block = doc.Blocks.Items.Find(Function(b) b.Handle = h)
            Xscale = GetD(el, "xscale", 1.0)
            Yscale = GetD(el, "yscale", 1.0)
        End Sub
    End Class

    ''' <summary>A raster image: its lower-left corner at InsertionPoint, Width in drawing units, Height
    ''' following the picture's aspect, turned by Rotation about the insertion point.</summary>
    Public Class vdImage
        Inherits vdFrameFigure

        Public Property ImageDefinition As vdImageDef
        Public Property Display As VdConstImg

        Public ReadOnly Property Height As Double
            Get
                If ImageDefinition Is Nothing OrElse ImageDefinition.Width = 0 Then Return 0.0
                Return Width * ImageDefinition.Height / ImageDefinition.Width
            End Get
        End Property

        Friend Overrides Function FrameHeight() As Double
            Return Height
        End Function

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            If ImageDefinition Is Nothing OrElse ImageDefinition.Image Is Nothing OrElse Width = 0 Then Return
            Dim c() As gPoint = Corners()
            ' Upper-left, upper-right, lower-left of the picture.
            g.DrawImage(ImageDefinition.Image.Bitmap, New PointF() {Px(m, c(3)), Px(m, c(2)), Px(m, c(0))})
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            el.SetAttributeValue("image", If(ImageDefinition Is Nothing, "", ImageDefinition.Name))
            el.SetAttributeValue("width", Num(Width))
            el.SetAttributeValue("display", CInt(Display))
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            Dim path As String = GetS(el, "image")
            ImageDefinition = If(path = "", New vdImageDef(), doc.Images.Add(path))
            Width = GetD(el, "width")
            Display = CType(CInt(GetD(el, "display")), VdConstImg)
        End Sub
    End Class

    ''' <summary>A line of text: InsertionPoint its lower-left, Height its letter height (drawing units).</summary>
    Public Class vdText
        Inherits vdFigure

        Friend TextString As String = ""
        Friend Height As Double = 1.0

        Public Sub New()
            mIns = New gPoint()
        End Sub

        ''' <summary>Estimated from the letter count (0.6 of the height per letter).</summary>
        Public Overrides ReadOnly Property BoundingBox As Box
            Get
                Return New Box(FrameCorners(mIns, mRotation, TextString.Length * Height * 0.6, Height))
            End Get
        End Property

        Public Overrides Sub Transformby(m As Matrix)
            Dim sx, sy As Double
            TransformFrame(m, mIns, mRotation, sx, sy)
            Height *= sy
        End Sub

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            Dim size As Double = Height * ScaleOf(m)
            If TextString = "" OrElse size < 2 Then Return
            Dim state As Drawing2D.GraphicsState = g.Save()
            Dim top As PointF = Px(m, FrameCorners(mIns, mRotation, 0, Height)(3))
            g.TranslateTransform(top.X, top.Y)
            g.RotateTransform(CSng(-mRotation * 180 / Math.PI))
            Using fnt As New Font(FontFamily.GenericSansSerif, CSng(size), GraphicsUnit.Pixel), br As New SolidBrush(PenColor.Resolve(doc, Layer))
                g.DrawString(TextString, fnt, br, 0, 0)
            End Using
            g.Restore(state)
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            el.SetAttributeValue("text", TextString)
            el.SetAttributeValue("height", Num(Height))
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            TextString = GetS(el, "text")
            Height = GetD(el, "height", 1.0)
        End Sub
    End Class

    Public Class vdLine
        Inherits vdFigure

        Private mStart As New gPoint()
        Private mEnd As New gPoint()

        Public Sub New(doc As vdDocument)
            Document = doc
            setDocumentDefaults()
        End Sub

        Public Property StartPoint As gPoint
            Get
                Return mStart
            End Get
            Set(value As gPoint)
                mStart = New gPoint(value)
            End Set
        End Property

        Public Property EndPoint As gPoint
            Get
                Return mEnd
            End Get
            Set(value As gPoint)
                mEnd = New gPoint(value)
            End Set
        End Property

        ''' <summary>Turns the line by angle (radians) about center.</summary>
        Public Sub Rotate(center As gPoint, angle As Double)
            Using m As New Matrix()
                m.TranslateMatrix(-1 * center)
                m.RotateZMatrix(angle)
                m.TranslateMatrix(center)
                Transformby(m)
            End Using
        End Sub

        ''' <summary>Adds the crossing point with the other line to points; VdIntExtendBoth extends both
        ''' lines, otherwise the point must lie on both segments. False when they do not cross.</summary>
        Public Function IntersectWith(other As vdLine, mode As VdConstInters, points As gPoints) As Boolean
            Dim rx As Double = mEnd.x - mStart.x, ry As Double = mEnd.y - mStart.y
            Dim sx As Double = other.mEnd.x - other.mStart.x, sy As Double = other.mEnd.y - other.mStart.y
            Dim den As Double = rx * sy - ry * sx
            If Math.Abs(den) < 0.000000000001 Then Return False
            Dim qx As Double = other.mStart.x - mStart.x, qy As Double = other.mStart.y - mStart.y
            Dim t As Double = (qx * sy - qy * sx) / den
            Dim u As Double = (qx * ry - qy * rx) / den
            If mode <> VdConstInters.VdIntExtendBoth AndAlso (t < 0 OrElse t > 1 OrElse u < 0 OrElse u > 1) Then Return False
            points.Add(mStart.x + t * rx, mStart.y + t * ry, mStart.z)
            Return True
        End Function

        Public Overrides ReadOnly Property BoundingBox As Box
            Get
                Return New Box(mStart, mEnd)
            End Get
        End Property

        Public Overrides Sub Transformby(m As Matrix)
            mStart = m.Transform(mStart)
            mEnd = m.Transform(mEnd)
        End Sub

        Public Overrides Function Clone(doc As vdDocument) As Object
            Dim c As vdLine = CType(MyBase.Clone(doc), vdLine)
            c.mStart = New gPoint(mStart)
            c.mEnd = New gPoint(mEnd)
            Return c
        End Function

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            DrawOutline(g, m, doc, New gPoint() {mStart, mEnd}, False)
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            WritePoint(el, mStart, "start")
            WritePoint(el, mEnd, "end")
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            mStart = ReadPoint(el, "start")
            mEnd = ReadPoint(el, "end")
        End Sub
    End Class

    ''' <summary>An open polyline (filled as a polygon when its hatch is solid).</summary>
    Public Class vdPolyline
        Inherits vdFigure

        Private mVertexes As New Vertexes()

        Public ReadOnly Property VertexList As Vertexes
            Get
                Return mVertexes
            End Get
        End Property

        Public Sub AppendVertex(v As Vertex)
            mVertexes.Items.Add(New Vertex(v))
        End Sub

        Public Overrides ReadOnly Property BoundingBox As Box
            Get
                Return New Box(mVertexes.Items)
            End Get
        End Property

        Public Overrides Sub Transformby(m As Matrix)
            For i As Integer = 0 To mVertexes.Items.Count - 1
                mVertexes.Items(i) = New Vertex(m.Transform(mVertexes.Items(i)))
            Next
        End Sub

        Public Overrides Function Clone(doc As vdDocument) As Object
            Dim c As vdPolyline = CType(MyBase.Clone(doc), vdPolyline)
            c.mVertexes = New Vertexes()
            For Each v As Vertex In mVertexes.Items
                c.mVertexes.Items.Add(New Vertex(v))
            Next
            Return c
        End Function

        Friend Overrides Sub Draw(g As Graphics, m As Matrix, doc As vdDocument)
            DrawOutline(g, m, doc, mVertexes.Items.ToArray(), SolidFill())
        End Sub

        Friend Overrides Sub WriteXml(el As XElement, doc As vdDocument)
            MyBase.WriteXml(el, doc)
            For Each v As Vertex In mVertexes.Items
                Dim ve As New XElement("vertex")
                WritePoint(ve, v, "")
                el.Add(ve)
            Next
        End Sub

        Friend Overrides Sub ReadXml(el As XElement, doc As vdDocument)
            MyBase.ReadXml(el, doc)
            For Each ve As XElement In el.Elements("vertex")
                mVertexes.Items.Add(New Vertex(ReadPoint(ve, "")))
            Next
        End Sub
    End Class

    ''' <summary>The program only casts to these for their hatch; the stand-in gives them no geometry.</summary>
    Public Class vdCircle
        Inherits vdFigure
    End Class

    Public Class vdEllipse
        Inherits vdFigure
    End Class

    Public Class vdArc
        Inherits vdFigure
    End Class

End Namespace
