''' <summary>
''' A PictureBox control allowing keyboard invokation.
''' </summary>
''' <remarks>
''' The sub-class differs only in that it allows keyboard initiation via the Space or Enter keys.
''' </remarks>
<ComponentModel.DefaultEvent("Click"), ComponentModel.ToolboxItem(False)> _
Public Class uPicBox

    Private _hasFocus As Boolean                       ' do we have Focus?
    ''' <summary>
    ''' This starts from the control's current cue state. ChangeUICues then keeps it in step, for
    ''' example hiding the rectangle after mouse clicks.
    ''' </summary>
    Private _showFocusRect As Boolean = MyBase.ShowFocusCues
    Private _MaxSize As Size

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        MyBase.SetStyle(ControlStyles.Opaque, False)
        MyBase.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' The SupportsTransparentBackColor style must be set before this line, because Windows
        ' Forms rejects a transparent BackColor without it.
        MyBase.BackColor = Color.FromArgb(0, 0, 0, 0)

    End Sub

    <ComponentModel.Category("Layout"), ComponentModel.Description("The maximum size for the picture box")> _
    Public Property MaxSize() As Size
        Get
            Return _MaxSize
        End Get
        Set(ByVal Value As Size)
            _MaxSize = Value
        End Set
    End Property

    '
    ' Can be set and is inherited.
    '
    ' Focus Rect - controls whether control should paint a focus rectangle;
    ' this can blow your image away, so in general to keep the appearance 3D,
    ' when setting this to true set the BackColor() property to the same as
    ' used in the Image.
    '
    ' Note: need to handle UICues to properly detect if focus rect should be
    ' drawn especially after clicks which hide accelerator indicators.
    '

    Private Sub uPicBox_ChangeUICues(ByVal sender As Object, ByVal e As System.Windows.Forms.UICuesEventArgs) Handles Me.ChangeUICues
        _showFocusRect = e.ShowFocus
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' base control will draw our image...
        Dim r As Rectangle = MyBase.ClientRectangle
        ' The focus rectangle is inset 2 pixels, so on a 14x14 control it covers 10x10.
        r.Inflate(-2, -2)                                ' inflate rect so image hooked by 2 pixels
        If (_hasFocus And _showFocusRect) Then              ' if we've got the focus
            ' The rectangle is drawn before the base paint, so the image is painted on top of it.
            ControlPaint.DrawFocusRectangle(e.Graphics, r, MyBase.ForeColor, MyBase.BackColor)                                   ' draw focus rectangle
        Else

        End If
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        _hasFocus = True
        MyBase.Invalidate()
        MyBase.OnEnter(e)
    End Sub

    Protected Overloads Overrides Sub OnLeave(ByVal e As EventArgs)
        _hasFocus = False
        MyBase.Invalidate()
        MyBase.OnLeave(e)
    End Sub
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Chr(32) OrElse e.KeyChar = Chr(13) Then
            ' The Click event is raised with Nothing as its EventArgs, so Click handlers must not
            ' read their e argument.
            MyBase.OnClick(Nothing)
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnBackgroundImageChanged(ByVal e As EventArgs)
        If MyBase.BackgroundImage IsNot Nothing Then
            ' The control is resized to the image. The new size still passes through SetBoundsCore
            ' and is capped by MaxSize.
            MyBase.Size = MyBase.BackgroundImage.Size
        End If
        MyBase.OnBackgroundImageChanged(e)
    End Sub

    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' An empty MaxSize (0,0) means no cap. If only one dimension is zero, that dimension is
        ' capped to 0. For example, with MaxSize 32x32, a request for 48x20 becomes 32x20.
        If Not _MaxSize.IsEmpty Then
            If width > _MaxSize.Width Then
                width = _MaxSize.Width
            End If
            If height > _MaxSize.Height Then
                height = _MaxSize.Height
            End If
        End If
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

End Class
