' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the drawing control (paints the document with GDI+, raises vdKeyDown, vdMouseDown and
' vdMouseWheel) and the scrollable control that hosts it.
Imports System.Drawing
Imports System.Windows.Forms
Imports VectorDraw.Professional.vdObjects

Namespace VectorDraw.Professional.Control

    Public Class VectorDrawBaseControl
        Inherits System.Windows.Forms.Control

        ''' <summary>Raised on a key press; cancel marks the key handled.</summary>
        Public Event vdKeyDown(e As KeyEventArgs, ByRef cancel As Boolean)
        ''' <summary>Raised on a mouse press, after OverAllActiveAction.MouseLocation is set.</summary>
        Public Event vdMouseDown(e As MouseEventArgs, ByRef cancel As Boolean)
        ''' <summary>Raised on the wheel; unless cancelled the view zooms (1.2 per notch).</summary>
        Public Event vdMouseWheel(e As MouseEventArgs, ByRef cancel As Boolean)

        Private ReadOnly mDocument As New vdDocument()

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            mDocument.mControl = Me
        End Sub

        Public ReadOnly Property ActiveDocument As vdDocument
            Get
                Return mDocument
            End Get
        End Property

        Public Property EnableAutoGripOn As Boolean = True

        Public Sub Redraw()
            mDocument.Redraw(True)
        End Sub

        Public Function GetCustomMousePointer() As Cursor
            Return Cursor
        End Function

        Public Sub SetCustomMousePointer(pointer As Cursor)
            Cursor = pointer
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(mDocument.Background)
            mDocument.DrawEntities(e.Graphics, mDocument.World2Pixel())
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            Dim cancel As Boolean = False
            RaiseEvent vdKeyDown(e, cancel)
            If cancel Then e.Handled = True
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            mDocument.ActiveLayOut.OverAllActiveAction.MouseLocation = mDocument.Pixel2World(e.X, e.Y)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            mDocument.ActiveLayOut.OverAllActiveAction.MouseLocation = mDocument.Pixel2World(e.X, e.Y)
            Dim cancel As Boolean = False
            RaiseEvent vdMouseDown(e, cancel)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            Dim cancel As Boolean = False
            RaiseEvent vdMouseWheel(e, cancel)
            If Not cancel AndAlso e.Delta <> 0 Then
                mDocument.ViewSize = If(e.Delta > 0, mDocument.ViewSize / 1.2, mDocument.ViewSize * 1.2)
                mDocument.Redraw(True)
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace

Namespace vdScrollableControl

    ''' <summary>Hosts the drawing control over its whole area.</summary>
    Public Class vdScrollableControl
        Inherits UserControl

        Private ReadOnly mBase As New VectorDraw.Professional.Control.VectorDrawBaseControl()
        Private mShowLayoutTab As Boolean = True

        Public Sub New()
            mBase.Dock = DockStyle.Fill
            Controls.Add(mBase)
        End Sub

        Public ReadOnly Property BaseControl As VectorDraw.Professional.Control.VectorDrawBaseControl
            Get
                Return mBase
            End Get
        End Property

        ' Layout tabs and their menu are not drawn by the stand-in; the settings are kept as plain values.
        Public Property ShowLayoutPopupMenu As Boolean = True

        Public Sub SetShowLayoutTab(show As Boolean)
            mShowLayoutTab = show
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            mBase.Focus()
        End Sub
    End Class

End Namespace
