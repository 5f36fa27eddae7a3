Option Explicit On
Option Strict On

Public Class ColorButton
  Inherits System.Windows.Forms.Button

  Private _DialogColor As Color = Color.Black
  Private _ColorPanel As ColorPanel

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    FlatStyle = FlatStyle.System
    ' Right-aligned text stays clear of the swatch on the left.
    TextAlign = ContentAlignment.MiddleRight

    ' A square swatch inset 4 pixels top and bottom, sized from the height at construction. Height
    ' 23 gives 15x15 at (5,4).
    _ColorPanel = New ColorPanel
    _ColorPanel.Height = Height - 8
    _ColorPanel.Width = _ColorPanel.Height
    _ColorPanel.Location = New Point(5, 4)
    _ColorPanel.BackColor = _DialogColor
    Controls.Add(_ColorPanel)
  End Sub

  ''' <summary>
  ''' Get or Set the color shown in the colorpanel.
  ''' </summary>
  Property DialogColor() As Color
    Get
      Return _DialogColor
    End Get
    Set(ByVal Value As Color)
      _DialogColor = Value
      ' The swatch shows the color through its BackColor.
      _ColorPanel.BackColor = Value
    End Set
  End Property

End Class
