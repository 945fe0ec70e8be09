' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the geometry the program computes with (points, boxes, matrices, angles), the constant
' enums it names, and the render-side types (render, selecting modes, raster images, the mouse action).
' The document model is in VectorDrawObjects.vb, VectorDrawFigures.vb and VectorDrawDocument.vb; the
' controls are in VectorDrawControl.vb.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Linq
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdObjects

Namespace VectorDraw.Geometry

    ''' <summary>A point in drawing units. (0)/(1)/(2) read x, y and z.</summary>
    Public Class gPoint
        Public Property x As Double
        Public Property y As Double
        Public Property z As Double

        Public Sub New()
        End Sub

        Public Sub New(x As Double, y As Double, Optional z As Double = 0.0)
            Me.x = x
            Me.y = y
            Me.z = z
        End Sub

        Friend Sub New(p As gPoint)
            Me.New(p.x, p.y, p.z)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Select Case index
                    Case 0 : Return x
                    Case 1 : Return y
                    Case Else : Return z
                End Select
            End Get
        End Property

        Public Function Clone() As Object
            Return New gPoint(Me)
        End Function

        Public Function Distance2D(p As gPoint) As Double
            Return Math.Sqrt((p.x - x) ^ 2 + (p.y - y) ^ 2)
        End Function

        Public Shared Operator *(k As Double, p As gPoint) As gPoint
            Return New gPoint(k * p.x, k * p.y, k * p.z)
        End Operator
    End Class

    ''' <summary>A list of points.</summary>
    Public Class gPoints
        Inherits vdCollectionBase(Of gPoint)

        Public Sub Add(x As Double, y As Double, z As Double)
            Items.Add(New gPoint(x, y, z))
        End Sub
    End Class

    ''' <summary>A polyline vertex.</summary>
    Public Class Vertex
        Inherits gPoint

        Public Sub New(p As gPoint)
            MyBase.New(p)
        End Sub
    End Class

    ''' <summary>The vertex list of a polyline.</summary>
    Public Class Vertexes
        Inherits vdCollectionBase(Of Vertex)
    End Class

    ''' <summary>An axis-aligned box. A new Box() is empty until points are added.</summary>
    Public Class Box
        Private mMin As New gPoint(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        Private mMax As New gPoint(Double.MinValue, Double.MinValue, Double.MinValue)

        Public Sub New()
        End Sub

        ''' <summary>The box spanned by two corners (copied), in any order.</summary>
        Public Sub New(p1 As gPoint, p2 As gPoint)
            Me.New(New gPoint() {p1, p2})
        End Sub

        ''' <summary>The box around the points.</summary>
        Friend Sub New(points As IEnumerable(Of gPoint))
            For Each p As gPoint In points
                AddPoint(p)
            Next
        End Sub

        Public Sub New(b As Box)
            mMin = New gPoint(b.mMin)
            mMax = New gPoint(b.mMax)
        End Sub

        Friend ReadOnly Property IsEmpty As Boolean
            Get
                Return mMin.x > mMax.x
            End Get
        End Property

        Friend Sub AddPoint(p As gPoint)
            mMin = New gPoint(Math.Min(mMin.x, p.x), Math.Min(mMin.y, p.y), Math.Min(mMin.z, p.z))
            mMax = New gPoint(Math.Max(mMax.x, p.x), Math.Max(mMax.y, p.y), Math.Max(mMax.z, p.z))
        End Sub

        Friend Sub AddBox(b As Box)
            If Not b.IsEmpty Then
                AddPoint(b.mMin)
                AddPoint(b.mMax)
            End If
        End Sub

        Public ReadOnly Property Min As gPoint
            Get
                Return mMin
            End Get
        End Property

        Public ReadOnly Property Max As gPoint
            Get
                Return mMax
            End Get
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return mMin.x
            End Get
        End Property

        Public ReadOnly Property Right As Double
            Get
                Return mMax.x
            End Get
        End Property

        Public ReadOnly Property Bottom As Double
            Get
                Return mMin.y
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return mMax.y
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return If(IsEmpty, 0.0, mMax.x - mMin.x)
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return If(IsEmpty, 0.0, mMax.y - mMin.y)
            End Get
        End Property

        Public ReadOnly Property MidPoint As gPoint
            Get
                Return New gPoint((mMin.x + mMax.x) / 2, (mMin.y + mMax.y) / 2, If(IsEmpty, 0.0, (mMin.z + mMax.z) / 2))
            End Get
        End Property

        ''' <summary>Replaces the box by the box around its four transformed corners.</summary>
        Public Sub TransformBy(m As Matrix)
            If IsEmpty Then Return
            Dim corners() As gPoint = {mMin, New gPoint(mMax.x, mMin.y, mMin.z), mMax, New gPoint(mMin.x, mMax.y, mMax.z)}
            Dim b As New Box(corners.Select(Function(p) m.Transform(p)))
            mMin = b.mMin
            mMax = b.mMax
        End Sub
    End Class

    ''' <summary>A 2D affine transform (z is only shifted). Each call applies its operation after the
    ''' ones already in the matrix.</summary>
    Public Class Matrix
        Implements IDisposable

        ' x' = a*x + b*y + e ; y' = c*x + d*y + f ; z' = z + tz
        Private a As Double = 1.0, b As Double, c As Double, d As Double = 1.0, e As Double, f As Double, tz As Double

        Public Sub New()
        End Sub

        Friend Sub New(a As Double, b As Double, c As Double, d As Double, e As Double, f As Double)
            Me.a = a : Me.b = b : Me.c = c : Me.d = d : Me.e = e : Me.f = f
        End Sub

        ' Me = O applied after Me.
        Private Sub Apply(oa As Double, ob As Double, oc As Double, od As Double, oe As Double, ofs As Double)
            Dim na As Double = oa * a + ob * c, nb As Double = oa * b + ob * d, ne As Double = oa * e + ob * f + oe
            Dim nc As Double = oc * a + od * c, nd As Double = oc * b + od * d, nf As Double = oc * e + od * f + ofs
            a = na : b = nb : c = nc : d = nd : e = ne : f = nf
        End Sub

        Public Sub TranslateMatrix(x As Double, y As Double, z As Double)
            Apply(1, 0, 0, 1, x, y)
            tz += z
        End Sub

        Public Sub TranslateMatrix(p As gPoint)
            TranslateMatrix(p.x, p.y, p.z)
        End Sub

        ''' <summary>Rotation about the z axis through the origin, counter-clockwise, in radians.</summary>
        Public Sub RotateZMatrix(angle As Double)
            Dim cs As Double = Math.Cos(angle), sn As Double = Math.Sin(angle)
            Apply(cs, -sn, sn, cs, 0, 0)
        End Sub

        Friend Sub ScaleMatrix(sx As Double, sy As Double)
            Apply(sx, 0, 0, sy, 0, 0)
        End Sub

        Public Function Transform(p As gPoint) As gPoint
            Return New gPoint(a * p.x + b * p.y + e, c * p.x + d * p.y + f, p.z + tz)
        End Function

        Friend Function TransformVector(dx As Double, dy As Double) As gPoint
            Return New gPoint(a * dx + b * dy, c * dx + d * dy)
        End Function

        ''' <summary>A new matrix: this one followed by outer.</summary>
        Friend Function Compose(outer As Matrix) As Matrix
            Dim r As New Matrix(a, b, c, d, e, f)
            r.tz = tz + outer.tz
            r.Apply(outer.a, outer.b, outer.c, outer.d, outer.e, outer.f)
            Return r
        End Function

        ' A matrix holds no resources.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Angle helpers.</summary>
    Public NotInheritable Class Globals
        Private Sub New()
        End Sub

        ''' <summary>The angle of the direction from p1 to p2, in radians from 0 to 2π.</summary>
        Public Shared Function GetAngle(p1 As gPoint, p2 As gPoint) As Double
            Dim a As Double = Math.Atan2(p2.y - p1.y, p2.x - p1.x)
            If a < 0 Then a += 2 * Math.PI
            Return a
        End Function

        Public Shared Function DegreesToRadians(degrees As Double) As Double
            Return degrees * Math.PI / 180.0
        End Function

        Public Shared Function RadiansToDegrees(radians As Double) As Double
            Return radians * 180.0 / Math.PI
        End Function
    End Class

    ''' <summary>A screen point in pixels.</summary>
    Public Structure POINT
        Public x As Integer
        Public y As Integer

        Public Sub New(x As Integer, y As Integer)
            Me.x = x
            Me.y = y
        End Sub

        Public Shared Widening Operator CType(p As POINT) As System.Drawing.Point
            Return New System.Drawing.Point(p.x, p.y)
        End Operator
    End Structure

End Namespace

Namespace VectorDraw.Professional.Constants

    Public Enum VdConstFill
        VdFillModeNone = 0
        VdFillModeSolid = 1
    End Enum

    Public Enum VdConstImg
        ImageAndFrame = 1
    End Enum

    ''' <summary>VdIntExtendBoth intersects the lines extended both ways; any other value only the segments.</summary>
    Public Enum VdConstInters
        VdIntExtendBoth = 1
    End Enum

End Namespace

Namespace VectorDraw.Render

    ''' <summary>The renderer of a layout: its world-to-pixel matrix and the render properties.</summary>
    Public Class vdRender
        Public Enum RenderingQualityMode
            HighQuality = 2
        End Enum

        Public Enum Mode
            Render = 3
        End Enum

        Private ReadOnly mDoc As vdDocument

        Friend Sub New(doc As vdDocument)
            mDoc = doc
        End Sub

        Public ReadOnly Property World2Pixelmatrix As Matrix
            Get
                Return mDoc.World2Pixel()
            End Get
        End Property

        Public ReadOnly Property GlobalProperties As vdRenderGlobalProperties
            Get
                Return mDoc.GlobalRenderProperties
            End Get
        End Property
    End Class

    ''' <summary>Cursor and picking settings (PickSize in pixels).</summary>
    Public Class vdRenderGlobalProperties
        Public Property ShowCursor As Boolean = True
        Public Property CrossSize As Integer = 10
        Public Property PickSize As Integer = 10
    End Class

    Public NotInheritable Class RenderSelect
        Private Sub New()
        End Sub

        ''' <summary>1 crossing (an entity's box meets the area), 2 window (an entity's box is inside it).</summary>
        Public Enum SelectingMode
            CrossingWindowRectangle = 1
            WindowRectangle = 2
        End Enum
    End Class

    Public Enum RasterImageType
        Jpeg = 1
    End Enum

    ''' <summary>The picture of an image definition.</summary>
    Public Class RasterImage
        Friend ReadOnly Bitmap As Bitmap

        Friend Sub New(bmp As Bitmap)
            Bitmap = bmp
        End Sub

        ''' <summary>Saves the picture as a JPEG (the one type the program asks for), otherwise as a BMP.</summary>
        Public Sub Save(fileName As String, imageType As RasterImageType)
            Bitmap.Save(fileName, If(imageType = RasterImageType.Jpeg, ImageFormat.Jpeg, ImageFormat.Bmp))
        End Sub
    End Class

End Namespace

Namespace VectorDraw.Actions

    ''' <summary>The layout's running mouse action: where the mouse last was, in drawing units.</summary>
    Public Class BaseAction
        Public Property MouseLocation As gPoint = New gPoint()
    End Class

End Namespace
