Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

''' <summary>
''' A PictureBox drawn as a 9-pixel-wide arrow thumb whose left edge is _ArrowLeft. Value maps that
''' position onto 0–1.
''' </summary>
Public Class CarbonSlider
  Inherits PictureBox

  Public Sub New(ByVal Container As IContainer)
    MyClass.New()

    'Required for Windows.Forms Class Composition Designer support
    Container.Add(Me)

  End Sub

  ''' <summary>
  ''' Ocurrs when the Slider slides or is clicked.
  ''' </summary>
  ''' <param name="Value">The new value of the slider.</param>
  Public Event ValueChanged(ByVal Value As Single)

#Region "Painting and Drawing"

  Private _DarkPen As System.Drawing.Pen
  Private _LightPen As System.Drawing.Pen
  Private _HiLitePen As System.Drawing.Pen
  ''' <summary>
  ''' Thumb left edge in client pixels. The drawing covers _ArrowLeft through _ArrowLeft + 8.
  ''' </summary>
  Private _ArrowLeft As Int32

  Sub New()
    MyBase.New()
    ' Double buffering with all painting in WM_PAINT avoids flicker while the thumb is redrawn on
    ' every drag step.
    SetStyle(ControlStyles.DoubleBuffer, True)
    SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    SetStyle(ControlStyles.ResizeRedraw, True)
    SetStyle(ControlStyles.UserPaint, True)

    _DarkPen = New System.Drawing.Pen(SystemColors.ControlDarkDark)
    _LightPen = New System.Drawing.Pen(SystemColors.ControlDark)
    _HiLitePen = New System.Drawing.Pen(SystemColors.InactiveCaption)

    InitializeComponent()
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    MyBase.OnPaint(e)

    With e.Graphics
      .InterpolationMode = InterpolationMode.HighQualityBicubic
      .CompositingQuality = CompositingQuality.HighQuality
      .CompositingMode = CompositingMode.SourceOver
      .SmoothingMode = SmoothingMode.AntiAlias
      .TextRenderingHint = TextRenderingHint.AntiAlias
      .TextContrast = 0

      .DrawLine(_DarkPen, 4 + _ArrowLeft, 0, 8 + _ArrowLeft, 4) 'Median Spike
      .DrawLine(_DarkPen, 8 + _ArrowLeft, 4, 8 + _ArrowLeft, 6) 'Dark Right Bar
      .DrawLine(_DarkPen, (0 + _ArrowLeft), 7, 8 + _ArrowLeft, 7)

      .DrawLine(_LightPen, 3 + _ArrowLeft, 1, 0 + _ArrowLeft, 4) 'Light Right Corner
      .DrawLine(_LightPen, 0 + _ArrowLeft, 4, 0 + _ArrowLeft, 6) 'Light Left Bar

      .DrawLine(_HiLitePen, 4 + _ArrowLeft, 1, 7 + _ArrowLeft, 4) 'Hilite Right Arrow
      .DrawLine(_HiLitePen, 1 + _ArrowLeft, 6, 7 + _ArrowLeft, 6)
    End With
  End Sub

#Region "Mouse"

  ''' <summary>
  ''' Ocurrs when you click and drag the thumb
  ''' </summary>
  Private Sub SliderArrow_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    If e.Button = Windows.Forms.MouseButtons.Left Then
      ' Centres the thumb on the cursor and clamps it to 0..Width-9. With Width 100, e.X 50 gives
      ' 46 and e.X 200 gives 91.
      _ArrowLeft = e.X
      _ArrowLeft -= 4
      If e.X < 4 Then _ArrowLeft = 0
      If _ArrowLeft > Width - 9 Then _ArrowLeft = Width - 9
      Invalidate()
      RaiseEvent ValueChanged(Value)
    End If
  End Sub

  ''' <summary>
  ''' Ocurrs when you click the thumb
  ''' </summary>
  Private Sub SliderArrow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
    _ArrowLeft = PointToClient(MousePosition).X
    _ArrowLeft -= 4
    If PointToClient(MousePosition).X < 4 Then _ArrowLeft = 0
    If _ArrowLeft > Width - 9 Then _ArrowLeft = Width - 9
    Invalidate()
    RaiseEvent ValueChanged(Value)
  End Sub

#End Region

#End Region

#Region "Properties"

  ''' <summary>
  ''' Get or Set The Value of the Slider
  ''' </summary>
  ''' <value>0 to 1 as Float</value>
  Property Value() As Single
    Get
      Dim Left As Int32 = _ArrowLeft
      ' Right is the largest thumb position, Width - 9. With Width 109 and _ArrowLeft 50 the value
      ' is 0.5. With Width 9, Right is 0 and the floating-point division gives NaN rather than
      ' throwing.
      Dim Right As Int32 = Width - 5 - 4

      If Left < 0 Then Return 0
      _Value = CType(Left / Right, Single)
      Return _Value
    End Get
    Set(ByVal Value As Single)
      If Value = 0 Then
        _ArrowLeft = 0
      Else
        Dim Right As Int32 = Width - 5 - 4
        ' The conversion rounds to the nearest pixel: 0.5 with Width 109 gives 50.
        _ArrowLeft = CType((Value * Right), Int32)
      End If
      Invalidate()
      ' Raises the assigned value, not one recomputed from the rounded pixel position.
      RaiseEvent ValueChanged(Value)
    End Set
  End Property
  Private _Value As Single

  ''' <summary>
  ''' Get or Set the X Location of the Thumb
  ''' </summary>
  ''' <value>Pixels from Left as Int32</value>
  Property X() As Int32
    Get
      ' X is the thumb centre, 4 pixels right of its left edge.
      Return _ArrowLeft + 4
    End Get
    Set(ByVal Value As Int32)
      _ArrowLeft = CInt(Value - 4)
      Invalidate()
      RaiseEvent ValueChanged(Me.Value)
    End Set
  End Property

#End Region

End Class
