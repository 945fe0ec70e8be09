' Stand-in for the VectorDraw CAD engine and renderer (a plain stand-in so the project's code can run).
' This file: the drawing control (paints the document with GDI+, raises vdKeyDown, vdMouseDown and
' vdMouseWheel) and the scrollable control that hosts it.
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

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            ActiveDocument.mControl = Me
        End Sub

        Public ReadOnly Property ActiveDocument As New vdDocument()

        Public Property EnableAutoGripOn As Boolean = True

        Public Sub Redraw()
            ActiveDocument.Redraw(True)
        End Sub

        Public Function GetCustomMousePointer() As Cursor
            Return Cursor
        End Function

        Public Sub SetCustomMousePointer(pointer As Cursor)
            Cursor = pointer
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(ActiveDocument.Background)
            ActiveDocument.DrawEntities(e.Graphics, ActiveDocument.World2Pixel())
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
            ActiveDocument.ActiveLayOut.OverAllActiveAction.MouseLocation = ActiveDocument.Pixel2World(e.X, e.Y)
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            ActiveDocument.ActiveLayOut.OverAllActiveAction.MouseLocation = ActiveDocument.Pixel2World(e.X, e.Y)
            Dim cancel As Boolean = False
            RaiseEvent vdMouseDown(e, cancel)
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            Dim cancel As Boolean = False
            RaiseEvent vdMouseWheel(e, cancel)
            If Not cancel AndAlso e.Delta <> 0 Then
                ActiveDocument.ViewSize = If(e.Delta > 0, ActiveDocument.ViewSize / 1.2, ActiveDocument.ViewSize * 1.2)
                ActiveDocument.Redraw(True)
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace

Namespace vdScrollableControl

    ''' <summary>Hosts the drawing control over its whole area.</summary>
    Public Class vdScrollableControl
        Inherits UserControl

        Public Sub New()
            BaseControl.Dock = DockStyle.Fill
            Controls.Add(BaseControl)
        End Sub

        Public ReadOnly Property BaseControl As New VectorDraw.Professional.Control.VectorDrawBaseControl()

        ' Layout tabs and their menu are not drawn by the stand-in: the menu switch is a plain value and
        ' the tab setting changes nothing.
        Public Property ShowLayoutPopupMenu As Boolean = True

        Public Sub SetShowLayoutTab(show As Boolean)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            BaseControl.Focus()
        End Sub
    End Class

End Namespace
