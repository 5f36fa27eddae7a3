' Form base class whose custom look is drawn only while PaintCustom is True. OnPaint fills a
' vertical gradient background, then a 22-pixel header with a mirrored horizontal gradient, then a
' white rounded panel below it, and finally writes the form's Text in white on the header. Header
' colors are stored as Color but exposed as HTML color strings through ColorTranslator. The panel
' brush and pen are created only in the Load handler. ShowShadow acts only through CreateParams.
Imports System.Drawing.Drawing2D
''' <summary>
''' DialogBase Form Class
''' </summary>
Public Class DialogBase

#Region "Declarations"
    Protected _HeaderBrush As Brush
    Private _PanelBrush As Brush
    Private _PanelPen As Pen

    Private _HeaderStartColor As Color
    Private _HeaderEndColor As Color
    Private _ShowShadow As Boolean
    Private _PaintCustom As Boolean

    ''' <summary>
    ''' Window class style that is OR-ed into CreateParams when ShowShadow is set.
    ''' </summary>
    Private Const CS_DROPSHADOW As Long = &H20000

#End Region

#Region " Enumerations "
    ''' <summary>
    ''' Message Box Results
    ''' </summary>
    Public Enum MessageResult
        Ok
        Yes
        No
        Cancel
    End Enum

    ''' <summary>
    ''' Message Box Style
    ''' </summary>
    Public Enum MessageStyle
        Ok
        OkCancel
        YesNo
        YesNoCancel
    End Enum
#End Region

#Region "Methods"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' These go through the string properties, so the text is parsed by
        ' ColorTranslator.FromHtml. _ShowShadow and _PaintCustom stay False, so custom painting is
        ' off by default.
        Me.HeaderStartColor = "#FD8812"
        Me.HeaderEndColor = "#FABC28"

        'Windows Style Double Buffer
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' WinForms reads this when it creates the window handle, so ShowShadow must be set
            ' before the handle exists, or the handle must be recreated, for the shadow to appear.
            Dim CP As CreateParams = MyBase.CreateParams
            If (_ShowShadow) Then CP.ClassStyle = CP.ClassStyle Or CS_DROPSHADOW
            Return CP
        End Get
    End Property


    ''' <summary>
    ''' OnPaint Event
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Neither path calls MyBase.OnPaint, so Paint event handlers are not raised from here.
        If (Not _PaintCustom) Then Exit Sub

        PaintBackground(e.Graphics)
        PaintHeader(e.Graphics)
        ' The panel sits 10 px in from each side and 32 px down, and 67 px of height go to the top
        ' offset and the bottom margin. Example: a 300×200 client area gives a 280×133 panel at
        ' (10, 32).
        PaintPanel(e.Graphics, 10, 32, Me.ClientSize.Width - 20, Me.ClientSize.Height - 22 - 20 - 25)

        ' The brush and font are created and disposed on every paint instead of being kept as
        ' fields.
        Dim FontBrush As SolidBrush = New SolidBrush(Color.White)
        Dim HeaderFont As Font = New Font("Tahoma", 8, FontStyle.Bold)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        e.Graphics.TextContrast = 0

        e.Graphics.DrawString(Me.Text, HeaderFont, FontBrush, 8, 4)
        FontBrush.Dispose()
        FontBrush = Nothing
        HeaderFont.Dispose()
        HeaderFont = Nothing
    End Sub

    Private Sub DialogBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is the only place these are created, and PaintPanel draws with them, so any custom
        ' paint that runs before Load has neither brush nor pen.
        _PanelBrush = New SolidBrush(Color.White)
        _PanelPen = New Pen(ColorTranslator.FromHtml("#999999"))
    End Sub

    ''' <summary>
    ''' PaintBackground Method
    ''' </summary>
    Protected Sub PaintBackground(ByRef g As Graphics, _
        Optional ByVal StartColor As Object = Nothing, Optional ByVal r As Object = Nothing)
        Dim Brush As LinearGradientBrush
        Dim v As ColorBlend

        ' Without arguments, the top color is ControlLight and the whole client area is filled.
        ' StartColor is an Object that is converted to Color implicitly in the array below, so a
        ' non-Color argument throws there.
        If StartColor Is Nothing Then StartColor = SystemColors.ControlLight
        If r Is Nothing Then
            r = New Rectangle(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        End If
        ' Angle 90 runs the gradient from top to bottom. The blend overrides both constructor
        ' colors: it fades from StartColor to Control over the top 80%, then darkens to
        ' ControlDark.
        Brush = New LinearGradientBrush(CType(r, Rectangle), _
            SystemColors.ControlLight, SystemColors.ControlDark, 90, False)
        Dim c() As Color = New Color() {StartColor, SystemColors.Control, SystemColors.ControlDark}
        Dim p() As Single = New Single() {0.0F, 0.8F, 1.0F}
        v = New ColorBlend()
        v.Colors = c
        v.Positions = p
        Brush.InterpolationColors = v
        g.FillRectangle(Brush, r)
        Brush.Dispose()
        Brush = Nothing
        v = Nothing
    End Sub

    ''' <summary>
    ''' PaintHeader Method
    ''' </summary>
    Protected Sub PaintHeader(ByRef g As Graphics)
        Dim r As Rectangle = New Rectangle(0, 0, Me.ClientSize.Width, 22)
        ' The blend goes start, end, start with the end color at the center, so the header is
        ' symmetric from left to right.
        Dim Brush As LinearGradientBrush = New LinearGradientBrush(r, _
            _HeaderStartColor, _HeaderEndColor, 0, False)
        Dim c() As Color = New Color() {_HeaderStartColor, _HeaderEndColor, _HeaderStartColor}
        Dim p() As Single = New Single() {0, 0.502, 1}
        Dim v As ColorBlend = New ColorBlend
        v.Colors = c : v.Positions = p
        Brush.InterpolationColors = v
        g.FillRectangle(Brush, r)
        Brush.Dispose()
        Brush = Nothing
        v = Nothing
    End Sub

    Protected Sub PaintPanel(ByRef g As Graphics, ByVal x As Integer, ByVal y As Integer, _
        ByVal width As Integer, ByVal height As Integer)
        ' One pixel is trimmed from the width and height so the pen's stroke on the right and
        ' bottom edges stays inside the requested area.
        Dim bounds As RectangleF = New RectangleF(x, y, width - 1, height - 1)
        Dim path As GraphicsPath = GetRoundedRect(bounds, 6)
        ' Anti-aliasing smooths the rounded corners. These settings remain on the Graphics for the
        ' rest of the paint, including the header text drawn afterwards.
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        g.CompositingMode = Drawing2D.CompositingMode.SourceOver
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.FillPath(_PanelBrush, path)
        g.DrawPath(_PanelPen, path)
        path.Dispose()
        path = Nothing
    End Sub

    ''' <summary>
    ''' Get Rounded Rectangle Path
    ''' </summary>
    Protected Function GetRoundedRect( _
        ByVal BaseRect As RectangleF, _
        ByVal Radius As Single) As GraphicsPath

        Dim Diameter As Single
        Dim ArcRect As RectangleF

        GetRoundedRect = New GraphicsPath

        ' If corner radius is less than or equal to zero, 
        ' return the original rectangle.

        With GetRoundedRect
            If Radius <= 0.0F Then
                .AddRectangle(BaseRect)
                .CloseFigure()
                Return GetRoundedRect
            End If
            ' If the corner radius is greater than or equal to 
            ' half the width, or height (whichever is shorter) 
            ' then return a capsule instead of a lozenge.
            If Radius >= (Math.Min(BaseRect.Width, BaseRect.Height)) / 2.0 Then
                ' Example: with PaintPanel's radius of 6, any panel whose shorter side is 12 or
                ' less becomes a capsule.
                Return GetCapsule(BaseRect)
            End If

            ' Create the arc for the rectangle sides and declare
            ' a graphics path object for the drawing.
            Diameter = Radius * 2.0F
            ' A single square with side 2×Radius moves from corner to corner. AddArc joins each
            ' arc to the previous one with a straight line, which forms the top, right and bottom
            ' sides, and CloseFigure adds the left side. Example: radius 6 on a panel 279 wide at
            ' x 10 puts the right-hand arcs at x 277.
            With ArcRect
                .Location = BaseRect.Location
                .Size = New SizeF(Diameter, Diameter)
            End With

            ' Top Left Corner
            With GetRoundedRect
                .AddArc(ArcRect, 180, 90)

                ' Top right corner
                ArcRect.X = BaseRect.Right - Diameter
                .AddArc(ArcRect, 270, 90)

                ' Bottom right corner
                ArcRect.Y = BaseRect.Bottom - Diameter
                .AddArc(ArcRect, 0, 90)

                ' Bottom left corner
                ArcRect.X = BaseRect.Left
                .AddArc(ArcRect, 90, 90)
                .CloseFigure()
            End With

        End With
    End Function

    ''' <summary>
    ''' Get Capsule Path
    ''' </summary>
    Protected Function GetCapsule(ByVal BaseRect As RectangleF) As GraphicsPath
        Dim Diameter As Single
        Dim ArcRect As RectangleF

        GetCapsule = New GraphicsPath
        With GetCapsule
            Try
                ' Angles are in degrees, clockwise from the positive x-axis. A horizontal capsule
                ' is a left half-circle starting at 90° and a right one starting at 270°, each
                ' sweeping 180°, joined by straight top and bottom edges.
                If BaseRect.Width > BaseRect.Height Then
                    ' Return horizontal capsule
                    Diameter = BaseRect.Height
                    With ArcRect
                        .Location = BaseRect.Location
                        .Size = New SizeF(Diameter, Diameter)
                    End With
                    .AddArc(ArcRect, 90, 180)

                    ArcRect.X = BaseRect.Right - Diameter
                    .AddArc(ArcRect, 270, 180)
                ElseIf BaseRect.Height > BaseRect.Width Then
                    ' Return vertical capsule
                    Diameter = BaseRect.Width
                    With ArcRect
                        .Location = BaseRect.Location
                        .Size = New SizeF(Diameter, Diameter)
                    End With
                    ' In the vertical case, the top half-circle starts at 180° and the bottom one
                    ' at 0°, each sweeping 180°.
                    .AddArc(ArcRect, 180, 180)

                    ArcRect.Y = BaseRect.Bottom - Diameter
                    .AddArc(ArcRect, 0, 180)
                Else
                    ' Return circle
                    .AddEllipse(BaseRect)
                End If
            Catch ex As Exception
                ' Any exception while the arcs are added falls back to an ellipse over the same
                ' bounds, and Finally closes whichever figure was built.
                .AddEllipse(BaseRect)
            Finally
                .CloseFigure()
            End Try
        End With

    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Get or Set Header Start Color
    ''' </summary>
    Public Property HeaderStartColor() As String
        Get
            ' The returned string is ColorTranslator.ToHtml's rendering of the stored Color, which
            ' need not match the text that was set.
            Return ColorTranslator.ToHtml(_HeaderStartColor)
        End Get
        Set(ByVal Value As String)
            ' FromHtml throws on text it cannot parse. The setter does not invalidate, so the new
            ' color shows at the next repaint.
            _HeaderStartColor = ColorTranslator.FromHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' Get or Set Header End Color
    ''' </summary>
    Public Property HeaderEndColor() As String
        Get
            Return ColorTranslator.ToHtml(_HeaderEndColor)
        End Get
        Set(ByVal Value As String)
            _HeaderEndColor = ColorTranslator.FromHtml(Value)
        End Set
    End Property

    ''' <summary>
    ''' Show Shadow Property
    ''' </summary>
    Public WriteOnly Property ShowShadow() As Boolean
        Set(ByVal Value As Boolean)
            ' Read only by CreateParams.
            _ShowShadow = Value
        End Set
    End Property

    ''' <summary>
    ''' Custom Paint Property
    ''' </summary>
    Public Property PaintCustom() As Boolean
        Get
            Return _PaintCustom
        End Get
        Set(ByVal Value As Boolean)
            _PaintCustom = Value
        End Set
    End Property
#End Region

#Region "Members"
    Protected _MessageStyle As MessageStyle = MessageStyle.OkCancel
#End Region

End Class
