' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the base objects, colours, hatch, XProperties, filters, layers, blocks, image definitions,
' line types and the collections (entities, layers, blocks, images, selections).
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports VectorDraw.Geometry
Imports VectorDraw.Professional.Constants
Imports VectorDraw.Professional.vdCollections
Imports VectorDraw.Professional.vdObjects
Imports VectorDraw.Professional.vdPrimaries
Imports VectorDraw.Professional.vdFigures
Imports VectorDraw.Render

Namespace VectorDraw.Professional.vdObjects

    Public Class vdBaseObject
        Implements IDisposable

        ''' <summary>The type name, e.g. "vdRect".</summary>
        Public ReadOnly Property _TypeName As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        ' The stand-in holds no unmanaged resources; an object stays owned by its document after Dispose.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An object of a document: label, XProperties, handle, deleted flag.</summary>
    Public Class vdPrimary
        Inherits vdBaseObject

        Private mHandle As Long
        Private mDocument As vdDocument
        Private mXProperties As New vdXProperties()

        Public Property Label As String = ""
        Public Property Deleted As Boolean

        ''' <summary>Unique in its document (given when the object joins the document), kept in the file.</summary>
        Public Property Handle As Long
            Get
                Return mHandle
            End Get
            Friend Set(value As Long)
                mHandle = value
            End Set
        End Property

        Public Property Document As vdDocument
            Get
                Return mDocument
            End Get
            Friend Set(value As vdDocument)
                mDocument = value
            End Set
        End Property

        Public Property XProperties As vdXProperties
            Get
                Return mXProperties
            End Get
            Friend Set(value As vdXProperties)
                mXProperties = value
            End Set
        End Property

        ''' <summary>Tells the document the object changed (its view repaints).</summary>
        Public Sub Update()
            If mDocument IsNot Nothing Then mDocument.ObjectChanged(False)
        End Sub
    End Class

    ''' <summary>A colour: by layer (a new vdColor()), a palette index, or a true colour.</summary>
    Public Class vdColor
        Private mColor As Color = Color.Black
        Private mIndex As Integer = -1
        Private mByLayer As Boolean

        Public Sub New()
            mByLayer = True
        End Sub

        Public Sub New(c As Color)
            mColor = c
        End Sub

        Public Property ColorIndex As Integer
            Get
                Return mIndex
            End Get
            Set(value As Integer)
                mIndex = value
                mByLayer = False
                mColor = vdPalette.DefaultColor(value)
            End Set
        End Property

        Public Sub FromRGB(r As Integer, g As Integer, b As Integer)
            FromSystemColor(Color.FromArgb(r, g, b))
        End Sub

        Public Sub FromSystemColor(c As Color)
            mColor = c
            mIndex = -1
            mByLayer = False
        End Sub

        Public Function ToInt32() As Integer
            Return mColor.ToArgb()
        End Function

        Public Sub FromInt32(value As Integer)
            FromSystemColor(Color.FromArgb(value))
        End Sub

        Friend Function Clone() As vdColor
            Return CType(MemberwiseClone(), vdColor)
        End Function

        ''' <summary>The colour to paint with: the layer's for by-layer, the document palette's for an index.</summary>
        Friend Function Resolve(doc As vdDocument, layer As vdLayer) As Color
            If mByLayer Then Return If(layer Is Nothing, Color.Black, layer.PenColor.Resolve(doc, Nothing))
            If mIndex >= 0 AndAlso doc IsNot Nothing Then Return doc.Palette(mIndex).mColor
            Return mColor
        End Function

        Friend Function ToText() As String
            If mByLayer Then Return "bylayer"
            If mIndex >= 0 Then Return "index:" & mIndex
            Return "#" & mColor.ToArgb().ToString("X8")
        End Function

        ''' <summary>Reads "bylayer", "index:N", "#AARRGGBB" or "#RRGGBB".</summary>
        Friend Shared Function Parse(text As String) As vdColor
            Dim c As New vdColor()
            text = If(text, "").Trim()
            If text = "" OrElse text.ToLowerInvariant() = "bylayer" Then Return c
            If text.ToLowerInvariant().StartsWith("index:") Then
                c.ColorIndex = CInt(text.Substring(6))
            Else
                Dim hex As String = text.TrimStart("#"c)
                Dim v As Integer = Convert.ToInt32(hex, 16)
                If hex.Length <= 6 Then v = v Or &HFF000000
                c.FromInt32(v)
            End If
            Return c
        End Function
    End Class

    ''' <summary>The document's 256 indexed colours.</summary>
    Public Class vdPalette
        Private ReadOnly mColors(255) As vdColor

        Friend Sub New()
            For i As Integer = 0 To 255
                mColors(i) = New vdColor(DefaultColor(i))
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As vdColor
            Get
                Return mColors(((index Mod 256) + 256) Mod 256)
            End Get
        End Property

        ''' <summary>1-6 the primaries, 7 and 0 black, 8/9 greys, 250-255 greys, 10-249 a hue wheel in shades.</summary>
        Friend Shared Function DefaultColor(index As Integer) As Color
            Select Case index
                Case 1 : Return Color.Red
                Case 2 : Return Color.Yellow
                Case 3 : Return Color.Lime
                Case 4 : Return Color.Cyan
                Case 5 : Return Color.Blue
                Case 6 : Return Color.Magenta
                Case 8 : Return Color.FromArgb(128, 128, 128)
                Case 9 : Return Color.FromArgb(192, 192, 192)
                Case 250 To 255
                    Dim v As Integer = CInt(51 + (index - 250) * 40.8)
                    Return Color.FromArgb(v, v, v)
                Case 10 To 249
                    Dim hp As Double = ((index - 10) \ 10) * 15.0 / 60.0
                    Dim v As Double = 1.0 - ((index - 10) Mod 10) * 0.08
                    Dim x As Double = v * (1 - Math.Abs(hp Mod 2 - 1))
                    Dim r, g, b As Double
                    Select Case CInt(Math.Floor(hp))
                        Case 0 : r = v : g = x
                        Case 1 : r = x : g = v
                        Case 2 : g = v : b = x
                        Case 3 : g = x : b = v
                        Case 4 : r = x : b = v
                        Case Else : r = v : b = x
                    End Select
                    Return Color.FromArgb(CInt(r * 255), CInt(g * 255), CInt(b * 255))
                Case Else
                    Return Color.Black
            End Select
        End Function
    End Class

    Public Class vdHatchProperties
        Friend FillMode As VdConstFill

        Public Sub New(fillMode As VdConstFill)
            Me.FillMode = fillMode
        End Sub

        Public Property FillColor As vdColor = New vdColor()

        Public Function Clone() As Object
            Dim h As New vdHatchProperties(FillMode)
            h.FillColor = FillColor.Clone()
            Return h
        End Function
    End Class

    ''' <summary>A named value kept with an object: a string, a number or a point.</summary>
    Public Class vdXProperty
        Inherits vdBaseObject

        Friend Name As String

        Friend Sub New(name As String, value As Object)
            Me.Name = name
            PropValue = value
        End Sub

        Public Property PropValue As Object
    End Class

    Public Class vdXProperties
        Inherits vdCollectionBase(Of vdXProperty)

        Public Function FindName(name As String) As vdXProperty
            Return Items.Find(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Adds the property (or sets it when the name is already there).</summary>
        Public Function Add(name As String, Optional value As Object = Nothing) As vdXProperty
            Dim p As vdXProperty = FindName(name)
            If p Is Nothing Then
                p = New vdXProperty(name, value)
                Items.Add(p)
            Else
                p.PropValue = value
            End If
            Return p
        End Function

        Public Function AddItem(name As String, value As Object) As vdXProperty
            Return Add(name, value)
        End Function

        Friend Function Clone() As vdXProperties
            Dim c As New vdXProperties()
            For Each p As vdXProperty In Items
                c.Items.Add(New vdXProperty(p.Name, If(TypeOf p.PropValue Is gPoint, CType(p.PropValue, gPoint).Clone(), p.PropValue)))
            Next
            Return c
        End Function
    End Class

    ''' <summary>Which entities FilterSelect takes: by layer names and by type names ("VDTEXT"); an empty
    ''' list takes all.</summary>
    Public Class vdFilterObject
        Inherits vdBaseObject

        Public ReadOnly Property Layers As New vdFilterList()
        Public ReadOnly Property Types As New vdFilterList()
    End Class

    Public Class vdFilterList
        Private ReadOnly mNames As New List(Of String)

        Public Sub AddItem(name As String)
            mNames.Add(name)
        End Sub

        Public Sub RemoveAll()
            mNames.Clear()
        End Sub

        Friend Function Matches(name As String) As Boolean
            Return mNames.Count = 0 OrElse mNames.Any(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

End Namespace

Namespace VectorDraw.Professional.vdPrimaries

    Public Class vdLayer
        Inherits vdPrimary

        Private mFrozen As Boolean

        Public Sub New(doc As vdDocument, name As String)
            Document = doc
            Me.Name = name
        End Sub

        Public Property Name As String
        Public Property Lock As Boolean
        Public Property PenColor As vdColor = New vdColor(Color.Black)

        ''' <summary>A frozen layer's entities are not drawn, picked or window-selected. The active layer
        ''' only freezes when the document's EnableActiveLayerFrozen is on.</summary>
        Public Property Frozen As Boolean
            Get
                Return mFrozen
            End Get
            Set(value As Boolean)
                If value AndAlso Document IsNot Nothing AndAlso Document.ActiveLayer Is Me AndAlso Not Document.EnableActiveLayerFrozen Then Return
                mFrozen = value
            End Set
        End Property
    End Class

    Public Class vdBlock
        Inherits vdPrimary

        Public Property Name As String = ""
        Public ReadOnly Property Entities As New vdEntities()

        ''' <summary>The box of the block's entities in block coordinates.</summary>
        Public ReadOnly Property BoundingBox As Box
            Get
                Return Entities.GetBoundingBox(False, False)
            End Get
        End Property
    End Class

    ''' <summary>A raster image file held in memory (the file is not kept open).</summary>
    Public Class vdImageDef
        Inherits vdPrimary

        Public Sub New()
        End Sub

        Friend Sub New(fileName As String)
            Name = fileName
            If File.Exists(fileName) Then
                Try
                    Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read), pic As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                        Image = New RasterImage(New Bitmap(pic))
                    End Using
                Catch ex As Exception
                    ' Not a picture: the definition stays empty, as for a missing file.
                End Try
            End If
        End Sub

        ''' <summary>The file path.</summary>
        Public Property Name As String = ""

        Public ReadOnly Property Image As RasterImage

        ''' <summary>Pixels across (0 without a picture).</summary>
        Public ReadOnly Property Width As Integer
            Get
                Return If(Image Is Nothing, 0, Image.Bitmap.Width)
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return If(Image Is Nothing, 0, Image.Bitmap.Height)
            End Get
        End Property
    End Class

    Public Class vdLineType
        Friend ReadOnly Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace

Namespace VectorDraw.Professional.vdCollections

    ''' <summary>The list behind the stand-in's collections.</summary>
    Public MustInherit Class vdCollectionBase(Of T As Class)
        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property Last As T
            Get
                Return If(Items.Count = 0, Nothing, Items(Items.Count - 1))
            End Get
        End Property

        Public Function RemoveItem(item As T) As Boolean
            Return Items.Remove(item)
        End Function

        Public Sub RemoveAll()
            Items.Clear()
        End Sub

        ''' <summary>Removes the items that are not in used (the purges).</summary>
        Friend Sub RemoveUnused(used As IEnumerable(Of T))
            Dim inUse As New HashSet(Of T)(used)
            Items.RemoveAll(Function(x) Not inUse.Contains(x))
        End Sub
    End Class

    ''' <summary>The entities of a layout or of a block, in drawing order (first drawn first).</summary>
    Public Class vdEntities
        Inherits vdCollectionBase(Of vdFigure)

        Friend Document As vdDocument

        Public Function AddItem(figure As vdFigure) As Boolean
            If figure Is Nothing OrElse Items.Contains(figure) Then Return False
            Items.Add(figure)
            If Document IsNot Nothing Then
                If figure.Document Is Nothing Then figure.Document = Document
                Document.AssignHandle(figure)
            End If
            Return True
        End Function

        Public Sub Add(figure As vdFigure)
            AddItem(figure)
        End Sub

        ''' <summary>Moves the entity to the back (drawn first) or to the front (drawn last).</summary>
        Public Sub ChangeOrder(figure As vdFigure, toBack As Boolean)
            If Not Items.Remove(figure) Then Return
            If toBack Then Items.Insert(0, figure) Else Items.Add(figure)
        End Sub

        ''' <summary>The box around the entities that are not deleted, optionally only the visible ones and
        ''' only those on layers that are not frozen.</summary>
        Public Function GetBoundingBox(onlyVisible As Boolean, skipFrozenLayers As Boolean) As Box
            Dim b As New Box()
            For Each f As vdFigure In Items
                If f.Deleted Then Continue For
                If onlyVisible AndAlso f.Visibility <> vdFigure.VisibilityEnum.Visible Then Continue For
                If skipFrozenLayers AndAlso f.Layer IsNot Nothing AndAlso f.Layer.Frozen Then Continue For
                b.AddBox(f.BoundingBox)
            Next
            Return b
        End Function
    End Class

    Public Class vdLayers
        Inherits vdCollectionBase(Of vdLayer)

        Private ReadOnly mDocument As vdDocument

        Friend Sub New(doc As vdDocument)
            mDocument = doc
        End Sub

        Public Function FindName(name As String) As vdLayer
            Return Items.Find(Function(l) String.Equals(l.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The layer of that name, made and added when there is none.</summary>
        Public Function Add(name As String) As vdLayer
            Dim layer As vdLayer = FindName(name)
            If layer Is Nothing Then
                layer = New vdLayer(mDocument, name)
                AddItem(layer)
            End If
            Return layer
        End Function

        Public Function AddItem(layer As vdLayer) As Boolean
            If layer Is Nothing OrElse Items.Contains(layer) Then Return False
            Items.Add(layer)
            layer.Document = mDocument
            mDocument.AssignHandle(layer)
            Return True
        End Function

        ''' <summary>Removes the layers no entity uses, except "0" and the active layer.</summary>
        Public Sub Purge()
            RemoveUnused(mDocument.AllFigures().Select(Function(f) f.mLayer).Concat(Items.Where(Function(l) l.Name = "0" OrElse l Is mDocument.ActiveLayer)))
        End Sub
    End Class

    Public Class vdBlocks
        Inherits vdCollectionBase(Of vdBlock)

        Private ReadOnly mDocument As vdDocument

        Friend Sub New(doc As vdDocument)
            mDocument = doc
        End Sub

        ''' <summary>Adds the block; it and its entities join the document.</summary>
        Public Function Add(block As vdBlock) As Boolean
            If block Is Nothing OrElse Items.Contains(block) Then Return False
            Items.Add(block)
            block.Document = mDocument
            block.Entities.Document = mDocument
            mDocument.AssignHandle(block)
            For Each f As vdFigure In block.Entities.Items
                If f.Document Is Nothing Then f.Document = mDocument
                mDocument.AssignHandle(f)
            Next
            Return True
        End Function

        ''' <summary>Removes the blocks no insert uses.</summary>
        Public Sub Purge()
            RemoveUnused(mDocument.AllFigures().OfType(Of vdInsert)().Select(Function(i) i.Block))
        End Sub
    End Class

    Public Class vdImages
        Inherits vdCollectionBase(Of vdImageDef)

        Private ReadOnly mDocument As vdDocument

        Friend Sub New(doc As vdDocument)
            mDocument = doc
        End Sub

        ''' <summary>The definition of that image file (one per path), its picture read from the file.</summary>
        Public Function Add(fileName As String) As vdImageDef
            Dim def As vdImageDef = Items.Find(Function(d) String.Equals(d.Name, fileName, StringComparison.OrdinalIgnoreCase))
            If def Is Nothing Then
                def = New vdImageDef(fileName)
                Items.Add(def)
                def.Document = mDocument
                mDocument.AssignHandle(def)
            End If
            Return def
        End Function

        ''' <summary>Removes the definitions no image entity uses.</summary>
        Public Sub Purge()
            RemoveUnused(mDocument.AllFigures().OfType(Of vdImage)().Select(Function(i) i.ImageDefinition))
        End Sub
    End Class

    ''' <summary>A set of entities to work on together.</summary>
    Public Class vdSelection
        Inherits vdCollectionBase(Of vdFigure)
        Implements IDisposable

        Public Enum AddItemCheck
            Nochecking = 0
        End Enum

        Private mDocument As vdDocument

        Public Sub New(Optional name As String = "")
            Me.Name = name
        End Sub

        Public Property Name As String

        ''' <summary>The document set by SetUnRegisterDocument, else the first entity's.</summary>
        Public ReadOnly Property Document As vdDocument
            Get
                If mDocument IsNot Nothing Then Return mDocument
                Return If(Items.Count = 0, Nothing, Items(0).Document)
            End Get
        End Property

        ''' <summary>Works on the document's entities without joining its Selections.</summary>
        Public Sub SetUnRegisterDocument(doc As vdDocument)
            mDocument = doc
        End Sub

        Public Sub Add(figure As vdFigure)
            AddItem(figure, True)
        End Sub

        ''' <summary>Adds the entity; with checkExisting (or a check other than Nochecking) an entity
        ''' already in the set is not added again.</summary>
        Public Function AddItem(figure As vdFigure, checkExisting As Boolean, Optional check As AddItemCheck = AddItemCheck.Nochecking) As Boolean
            If figure Is Nothing Then Return False
            If (checkExisting OrElse check <> AddItemCheck.Nochecking) AndAlso Items.Contains(figure) Then Return False
            Items.Add(figure)
            Return True
        End Function

        ''' <summary>Adds the layout's entities (not deleted) that the filter takes.</summary>
        Public Sub FilterSelect(filter As vdFilterObject)
            For Each f As vdFigure In Document.ActiveLayOut.Entities.Items
                If f.Deleted OrElse Items.Contains(f) Then Continue For
                If Not filter.Types.Matches(f._TypeName) Then Continue For
                If Not filter.Layers.Matches(If(f.Layer Is Nothing, "", f.Layer.Name)) Then Continue For
                Items.Add(f)
            Next
        End Sub

        ''' <summary>Adds the shown layout entities (visible, layer not frozen) on unlocked layers whose box
        ''' meets (crossing) or lies inside (window) the box around the points.</summary>
        Public Sub [Select](mode As RenderSelect.SelectingMode, points As gPoints)
            Dim area As New Box(points.Items)
            For Each f As vdFigure In Document.ActiveLayOut.Entities.Items
                If Not f.IsShown() OrElse Items.Contains(f) OrElse (f.Layer IsNot Nothing AndAlso f.Layer.Lock) Then Continue For
                Dim b As Box = f.BoundingBox
                If b.IsEmpty Then Continue For
                Dim take As Boolean
                If mode = RenderSelect.SelectingMode.WindowRectangle Then
                    take = b.Left >= area.Left AndAlso b.Right <= area.Right AndAlso b.Bottom >= area.Bottom AndAlso b.Top <= area.Top
                Else
                    take = b.Left <= area.Right AndAlso b.Right >= area.Left AndAlso b.Bottom <= area.Top AndAlso b.Top >= area.Bottom
                End If
                If take Then Items.Add(f)
            Next
        End Sub

        Public Sub Transformby(m As Matrix)
            For Each f As vdFigure In Items
                f.Transformby(m)
            Next
        End Sub

        ' Disposing leaves the entities where they are; the set holds nothing else.
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The document's named selection sets.</summary>
    Public Class vdSelections
        Inherits vdCollectionBase(Of vdSelection)

        Public Function FindName(name As String) As vdSelection
            Return Items.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class vdLineTypes
        Public ReadOnly Property Solid As New vdLineType("Solid")
    End Class

End Namespace
