Public Class FontButton

    Private _DialogFont As Font

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.FlatStyle = FlatStyle.System
    End Sub

    Public Property DialogFont() As Font
        Get
            Return _DialogFont
        End Get
        Set(ByVal Value As Font)
            ' The previous DialogFont is disposed when replaced by another, so the setter takes
            ' ownership. Value must not be Nothing.
            If (Not _DialogFont Is Nothing) AndAlso (Not _DialogFont Is Value) Then _DialogFont.Dispose()
            _DialogFont = Value
            ' Only the family and style come from Value. The size stays the button's current size,
            ' rounded to whole points.
            Dim fs As Integer = CType(Me.Font.Size, Integer)
            Me.Font = New Font(Value.Name, fs, Value.Style)
        End Set
    End Property

End Class
