Partial Class ColorBar
  Inherits PictureBox

  ''' <summary>
  ''' Terminate the Class
  ''' </summary>
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
      _BorderPen.Dispose()
      _BorderPen = Nothing

      _Base.Dispose()
      _Base = Nothing
      _Alpha.Dispose()
      _Alpha = Nothing
      If Not _DropperCursor Is Nothing Then _DropperCursor.Dispose()
      If Not Image Is Nothing Then Image.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Component Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Component Designer
  'It can be modified using the Component Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    components = New System.ComponentModel.Container()
  End Sub

End Class
