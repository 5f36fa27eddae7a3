' Builds a color picker strip from a 199x16 rainbow bitmap, shown with a vertical white-to-dark
' shading over it and paired with a grayscale copy of that shading. The constructor builds all
' three bitmaps, and OnPaint draws only the sunken border around them. The mouse handlers sample
' the same point in each bitmap and raise ColorSelected with the shown color, the unshaded hue and
' the lightness value. While the pointer is inside the 203x20 border area, an eyedropper cursor
' loaded once from an embedded resource replaces the pointer; leaving the control restores the
' default. GetBrightColor maps a shown color back to its lightness value by searching the
' displayed image.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Reflection

Public Class ColorBar
  Inherits PictureBox

  Public Sub New(ByVal Container As IContainer)
    MyClass.New()

    'Required for Windows.Forms Class Composition Designer support
    Container.Add(Me)

  End Sub

#Region "Drawing, Painting, Initializing"

  ''' <summary>
  ''' _Base holds the unshaded rainbow and _Alpha the shading drawn over white; handlers read them
  ''' at the same point as the displayed Image, with _Base offset by two pixels.
  ''' </summary>
  Private _BorderPen As System.Drawing.Pen
  Private _Base As Bitmap
  Private _Alpha As Bitmap
  ''' <summary>
  ''' SetDropperCursor leaves the cursor unchanged while _Dropper is True; leaving the bounds in
  ''' MouseMove clears it.
  ''' </summary>
  Private _Dropper As Boolean
  Private _DropperCursor As Cursor

  ''' <summary>
  ''' Creates a Multicolor Colorbar
  ''' </summary>
  Sub New()
    MyBase.New()
    SetStyle(ControlStyles.DoubleBuffer, True)
    SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    SetStyle(ControlStyles.ResizeRedraw, True)
    SetStyle(ControlStyles.UserPaint, True)

    _BorderPen = New System.Drawing.Pen(System.Drawing.Color.Black)

    InitializeComponent()

    ' Any image set by InitializeComponent is disposed before the generated bitmap replaces it.
    If Not Image Is Nothing Then Image.Dispose()
    _Base = DrawMultiGradientBitmap()

    Dim g As Graphics
    Dim GradientBrush As LinearGradientBrush
    Dim InterpolateRectangle As Rectangle
    Dim AlphaBrush As SolidBrush
    Dim AlphaRectangle As Rectangle

    InterpolateRectangle = New Rectangle(2, 2, _Base.Width, _Base.Height)

    Dim ColorBands() As Color = {Color.White, _
                                 Color.Transparent, _
                                 Color.FromArgb(200, 0, 0, 0)}

    ' With stops at 0, 0.502 and 1, the top rows fade toward white, the middle shows the rainbow
    ' unchanged, and the bottom darkens under black at alpha 200.
    Dim Interpolation() As Single = {0.0F, 0.502F, 1.0F}
    Dim Colors As New ColorBlend()
    ' An angle of 90 runs the gradient top to bottom; the White and Black end colors are replaced
    ' by the InterpolationColors blend.
    GradientBrush = New LinearGradientBrush(InterpolateRectangle, Color.White, Color.Black, 90.0F, False)
    Colors.Colors = ColorBands
    Colors.Positions = Interpolation
    GradientBrush.InterpolationColors = Colors

    Dim Bitmap As New Bitmap(_Base.Width, _Base.Height, Imaging.PixelFormat.Format32bppArgb)
    g = Graphics.FromImage(Bitmap)
    ' _Base is drawn at (2,2), so point (x,y) of Image matches (x-2,y-2) in _Base, the offset the
    ' mouse handlers subtract.
    g.DrawImage(_Base, 2, 2, _Base.Width, _Base.Height)
    InterpolateRectangle = New Rectangle(2, 2, _Base.Width, _Base.Height)
    g.FillRectangle(GradientBrush, InterpolateRectangle)
    g.Dispose()
    g = Nothing
    Me.Image = Bitmap

    AlphaRectangle = New Rectangle(2, 2, _Base.Width, _Base.Height)
    AlphaBrush = New SolidBrush(Color.White)

    ' The same gradient over solid white keeps lightness without hue; at the bottom stop, black at
    ' alpha 200 over white gives roughly gray 55.
    _Alpha = New Bitmap(_Base.Width, _Base.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
    g = Graphics.FromImage(_Alpha)
    g.FillRectangle(AlphaBrush, AlphaRectangle)
    g.FillRectangle(GradientBrush, AlphaRectangle)
    AlphaBrush.Dispose()
    AlphaBrush = Nothing
    GradientBrush.Dispose()
    GradientBrush = Nothing
    g.Dispose()
    g = Nothing
  End Sub

  ''' <summary>
  ''' Paint the ColorBar
  ''' </summary>
  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    MyBase.OnPaint(e)

    ' The border sizes are fixed numbers and do not follow Width or Height.
    ControlPaint.DrawBorder3D(e.Graphics, New Rectangle(0, 0, 203, 20))
    e.Graphics.DrawRectangle(_BorderPen, 1, 1, 200, 17)
  End Sub

  ''' <summary>
  ''' Draw the multigradient bitmap
  ''' </summary>
  Private Shared Function DrawMultiGradientBitmap() As Bitmap
    Dim BitmapBuffer As Bitmap
    Dim RectangleBuffer As Rectangle
    Dim y As Integer
    Dim Shade As Integer = 255

    ' Row y blends seven stops (red, yellow, green, cyan, blue, magenta, red), and y lifts the
    ' zero channels: row 0 starts at (255,0,0), row 10 at (255,10,10).
    BitmapBuffer = New Bitmap(199, 16)
    Dim g As Graphics = Graphics.FromImage(BitmapBuffer)

    Try
      While y < 199

        RectangleBuffer = New Rectangle(0, y, 199, 1)
        Using GradientBrush As New LinearGradientBrush(RectangleBuffer, Color.Blue, Color.Red, 0.0F, False)

          Dim ColorBands() As Color = {Color.FromArgb(Shade, y, y), _
                                       Color.FromArgb(Shade, Shade, y), _
                                       Color.FromArgb(y, Shade, y), _
                                       Color.FromArgb(y, Shade, Shade), _
                                       Color.FromArgb(y, y, Shade), _
                                       Color.FromArgb(Shade, y, Shade), _
                                       Color.FromArgb(Shade, y, y)}

          ' These positions split the width into six nearly equal hue segments.
          Dim Interpolation() As Single = {0.0F, 0.1667F, 0.3372F, 0.502F, 0.6686F, 0.8313F, 1.0F}
          Dim Colors As New ColorBlend()
          Colors.Colors = ColorBands
          Colors.Positions = Interpolation
          GradientBrush.InterpolationColors = Colors
          g.FillRectangle(GradientBrush, RectangleBuffer)
        End Using
        y += 1
      End While
    Finally
      ' Make sure Dispose is always called on the Graphics.
      g.Dispose()
    End Try
    Return BitmapBuffer
  End Function

#End Region

#Region "Mouse"

  ''' <summary>
  ''' Occurs when you click and drag the dropper
  ''' </summary>
  Private Sub ColorBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ' These are the same bounds as the drawn border; outside them the dropper state and cursor are
    ' reset.
    If e.X > 0 And e.X < 203 And e.Y > 0 And e.Y < 20 Then
      SetDropperCursor()
      If e.Button = Windows.Forms.MouseButtons.Left Then
        ' GetPixel reads a copy of Image, which is disposed after sampling.
        Dim DrawingBitmap As Bitmap = New Bitmap(Image)
        Try
          ' The bounds allow X up to 202 and Y up to 19, but the bitmaps are 199x16, and _Base
          ' lies two pixels up and left of where Image shows it. Points outside them throw, the
          ' Catch discards the exception, and no event is raised.
          Dim ColorAtPoint As Color = DrawingBitmap.GetPixel(e.X, e.Y)
          Dim BaseColor As Color = _Base.GetPixel(e.X - 2, e.Y - 2)
          Dim AlphaColor As Color = _Alpha.GetPixel(e.X, e.Y)

          If Not ColorAtPoint.Equals(Color.Transparent) And Not BaseColor.Equals(Color.Transparent) Then
            RaiseEvent ColorSelected(ColorAtPoint, BaseColor, AlphaColor)
          End If
        Catch ex As Exception
        End Try
        DrawingBitmap.Dispose()
        DrawingBitmap = Nothing
      End If
    Else
      _Dropper = False
      Cursor = Cursors.Default
    End If
  End Sub

  ''' <summary>
  ''' Occurs when you click the dropper
  ''' </summary>
  Private Sub ColorBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
    ' Click carries no coordinates, so the screen pointer position is converted to client
    ' coordinates.
    Dim Local As Point = PointToClient(MousePosition)
    If Local.X > 0 And Local.X < 203 And Local.Y > 0 And Local.Y < 20 Then
      SetDropperCursor()
      Dim DrawingBitmap As Bitmap = New Bitmap(Image)
      Try
        Dim ColorAtPoint As Color = DrawingBitmap.GetPixel(Local.X, Local.Y)
        Dim BaseColor As Color = _Base.GetPixel(Local.X - 2, Local.Y - 2)
        Dim AlphaColor As Color = _Alpha.GetPixel(Local.X, Local.Y)

        If Not ColorAtPoint.Equals(Color.Transparent) And Not BaseColor.Equals(Color.Transparent) Then
          RaiseEvent ColorSelected(ColorAtPoint, BaseColor, AlphaColor)
        End If
      Catch ex As Exception
      End Try
      DrawingBitmap.Dispose()
      DrawingBitmap = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Sets the Dropper Cursor as Default System Cursor
  ''' </summary>
  Private Sub SetDropperCursor()
    ' The cursor is loaded from the resource stream on first use and cached in _DropperCursor
    ' afterwards.
    If Not _Dropper Then
      If _DropperCursor Is Nothing Then
        Dim Stream As System.IO.Stream = GetResource("dropper.cur")
        _DropperCursor = New Cursor(Stream)
        Stream.Close()
        Stream = Nothing
      End If
      Cursor = _DropperCursor
    End If
  End Sub

#End Region

  Public Event ColorSelected(ByVal ActualColor As Color, ByVal BaseColor As Color, ByVal BrightColor As Color)

  Private Declare Function SetCursor Lib "user32.dll" (ByVal hCursor As Int32) As Int32

  Public Function GetResource(ByVal FileName As String) As System.IO.Stream
    Try
      ' GetCallingAssembly gives the assembly that called GetResource, which is this one when
      ' SetDropperCursor calls it. Resource names carry the "Carbon." prefix, and any exception
      ' yields Nothing.
      Dim ExecutingAssembly As [Assembly] = Assembly.GetCallingAssembly
      Return ExecutingAssembly.GetManifestResourceStream("Carbon." & FileName)
    Catch ex As Exception
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Pressing inside the bounds shows the dropper before a drag or click samples a color.
  ''' </summary>
  Private Sub ColorBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
    If e.X > 0 And e.X < 203 And e.Y > 0 And e.Y < 20 Then
      SetDropperCursor()
    End If
  End Sub

  Private Sub ColorBar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    Me.Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Columns are scanned left to right, each top to bottom, and the first exact match returns the
  ''' _Alpha pixel at that point. With no match the loop ends without a Return, so the default Color
  ''' value is returned.
  ''' </summary>
  Function GetBrightColor(ByVal ActualColor As Color) As Color
    Dim Box As Bitmap = CType(Image, Bitmap)
    Dim ar As Int32 = 0
    Dim ac As Int32 = 0
    For ar = 0 To Box.Width - 1
      For ac = 0 To Box.Height - 1
        If Box.GetPixel(ar, ac).Equals(ActualColor) Then
          Return _Alpha.GetPixel(ar, ac)
        End If
      Next
    Next
  End Function


End Class
