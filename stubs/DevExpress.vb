' Stand-in for the DevExpress WinForms controls the forms use (TextEdit, ProgressBarControl,
' XtraTabControl, XtraTabPage): thin subclasses of the Windows Forms TextBox, ProgressBar, TabControl
' and TabPage, with the Properties members the designer files and the code set passed on to the control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils

    ' The font of an editor; setting it shows it on the control.
    Public Class AppearanceObject
        Private ReadOnly Owner As Control
        Private FontValue As Font

        Public ReadOnly Property Options As New AppearanceOptions(Me)

        Friend Sub New(ByVal owner_control As Control)
            Owner = owner_control
        End Sub

        Public Property Font As Font
            Get
                Return FontValue
            End Get
            Set(ByVal value As Font)
                FontValue = value
                Options.UseFont = value IsNot Nothing
            End Set
        End Property

        Friend Sub Apply()
            If Options.UseFont AndAlso FontValue IsNot Nothing Then Owner.Font = FontValue Else Owner.ResetFont()
        End Sub
    End Class

    Public Class AppearanceOptions
        Private ReadOnly Appearance As AppearanceObject
        Private UseFontValue As Boolean

        Friend Sub New(ByVal owner_appearance As AppearanceObject)
            Appearance = owner_appearance
        End Sub

        Public Property UseFont As Boolean
            Get
                Return UseFontValue
            End Get
            Set(ByVal value As Boolean)
                UseFontValue = value
                Appearance.Apply()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask

    Public Enum AutoCompleteType
        None
    End Enum

    Public Enum MaskType
        None
        Numeric
    End Enum

    ' A Numeric mask lets only digits (and the control keys) be typed.
    Public Class MaskProperties
        Public Property AutoComplete As AutoCompleteType = AutoCompleteType.None
        Public Property EditMask As String = ""
        Public Property MaskType As MaskType = MaskType.None
        Public Property UseMaskAsDisplayFormat As Boolean
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ProgressKind
        Horizontal
    End Enum

    Public Enum ProgressViewStyle
        Broken
    End Enum

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ' What the editors' Properties share: the appearance, and BeginInit/EndInit holding the control's layout.
    Public MustInherit Class RepositoryItem(Of T As Control)
        Implements ISupportInitialize
        Protected ReadOnly Owner As T

        Public ReadOnly Property Appearance As DevExpress.Utils.AppearanceObject

        Friend Sub New(ByVal owner_control As T)
            Owner = owner_control
            Appearance = New DevExpress.Utils.AppearanceObject(owner_control)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            Owner.SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Owner.ResumeLayout()
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem(Of TextBox)

        Public ReadOnly Property Mask As New DevExpress.XtraEditors.Mask.MaskProperties()

        Friend Sub New(ByVal owner_control As TextBox)
            MyBase.New(owner_control)
        End Sub

        Public Property MaxLength As Integer
            Get
                Return Owner.MaxLength
            End Get
            Set(ByVal value As Integer)
                ' Zero or less becomes 32767, the TextBox default, so reading it back gives 32767,
                ' unlike DevExpress, where 0 means no limit and reads back as 0.
                Owner.MaxLength = If(value > 0, value, 32767)
            End Set
        End Property
    End Class

    ' Minimum, Maximum and Step are the bar's own; Broken shows it in blocks.
    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem(Of ProgressBar)

        ''' <summary>
        ''' These four are only stored and change nothing on the bar, unlike DevExpress, where
        ''' ShowTitle draws the position as text on it.
        ''' </summary>
        Public Property ProgressKind As DevExpress.XtraEditors.Controls.ProgressKind
        Public Property FlowAnimationEnabled As Boolean
        Public Property ShowTitle As Boolean
        Public Property PercentView As Boolean

        Friend Sub New(ByVal owner_control As ProgressBar)
            MyBase.New(owner_control)
        End Sub

        Public Property Minimum As Integer
            Get
                Return Owner.Minimum
            End Get
            Set(ByVal value As Integer)
                Owner.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return Owner.Maximum
            End Get
            Set(ByVal value As Integer)
                Owner.Maximum = value
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return Owner.Step
            End Get
            Set(ByVal value As Integer)
                Owner.Step = value
            End Set
        End Property

        ''' <summary>
        ''' The value is ignored and cannot be read back: any style gives blocks, unlike DevExpress,
        ''' whose Solid style draws a continuous bar.
        ''' </summary>
        Public WriteOnly Property ProgressViewStyle As DevExpress.XtraEditors.Controls.ProgressViewStyle
            Set(ByVal value As DevExpress.XtraEditors.Controls.ProgressViewStyle)
                Owner.Style = ProgressBarStyle.Blocks
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Class TextEdit
        Inherits TextBox

        Public ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit

        Public Sub New()
            Properties = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit(Me)
        End Sub

        ''' <summary>
        ''' Reading gives the Text as a String, never the object that was set or Nothing, unlike
        ''' DevExpress, which keeps the value as set.
        ''' </summary>
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(ByVal value As Object)
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' EditMask is ignored: only digits pass, so no sign or decimal separator can be typed,
            ' unlike DevExpress numeric masks, which follow EditMask.
            If Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric AndAlso Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    Public Class ProgressBarControl
        Inherits ProgressBar

        Public ReadOnly Property Properties As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar

        Public Sub New()
            Properties = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar(Me)
        End Sub

        ' The bar's position, kept within Minimum and Maximum.
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(ByVal new_value As Object)
                Value = Math.Max(Minimum, Math.Min(Maximum, CInt(new_value)))
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraTab

    Public Class XtraTabPage
        Inherits TabPage
    End Class

    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize
        Private PendingPage As XtraTabPage

        ' A page chosen before it is added (as the designer does) is selected when it is added.
        Public Property SelectedTabPage As XtraTabPage
            Get
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(ByVal value As XtraTabPage)
                If TabPages.Contains(value) Then SelectedTab = value Else PendingPage = value
            End Set
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control Is PendingPage Then
                PendingPage = Nothing
                SelectedTab = CType(e.Control, TabPage)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

End Namespace
