' Replacement for the Shellscape.Builder library (an options-dialog base and two command links),
' which no package registry serves: written here from what the Options dialog (_Config) calls, and
' compiled into the Nubs program.

Namespace Global.Shellscape.Builder

    ''' <summary>
    ''' An options dialog: its pages listed on the left with their picture and title, the chosen page
    ''' filling _PagePanel, clickable tray labels and OK / Cancel along the bottom.
    ''' </summary>
    Public Class ConfigDialog : Inherits Form

        ''' <summary>
        ''' A page of the dialog: its title and picture in the list, and the control it shows.
        ''' </summary>
        Public Class ConfigPage
            Public ReadOnly Title As String
            Public ReadOnly Image As Bitmap
            Public ReadOnly Page As Control

            Public Sub New(ByVal Title As String, ByVal Image As Bitmap, ByVal Page As Control)
                Me.Title = Title
                Me.Image = Image
                Me.Page = Page
            End Sub
        End Class

        Public Event TrayLabelClick(ByVal ID As String)

        Protected _PagePanel As New Panel
        Private _PageList As New Panel
        Private _Tray As New FlowLayoutPanel
        Private _Pages As New List(Of ConfigPage)

        Public Sub New()
            Dim OkButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim Cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
            Dim ButtonBar As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
            OkButton.SetBounds(ButtonBar.Width - 170, 8, 75, 24)
            Cancel.SetBounds(ButtonBar.Width - 85, 8, 75, 24)
            OkButton.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            Cancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            _Tray.SetBounds(10, 12, ButtonBar.Width - 190, 20)
            _Tray.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            ButtonBar.Controls.AddRange(New Control() {_Tray, OkButton, Cancel})

            _PageList.Dock = DockStyle.Left
            _PageList.Width = 200
            _PagePanel.Dock = DockStyle.Fill
            Controls.AddRange(New Control() {_PagePanel, _PageList, ButtonBar})
            AcceptButton = OkButton
            CancelButton = Cancel
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        Public Sub AddPage(ByVal Page As ConfigPage)
            Dim Item As New Button With {.Text = Page.Title, .Image = Page.Image, .Height = 64, .Dock = DockStyle.Top, _
                .TextImageRelation = TextImageRelation.ImageAboveText, .FlatStyle = FlatStyle.Flat}
            Item.FlatAppearance.BorderSize = 0
            AddHandler Item.Click, Sub() ShowPage(Page)
            _PageList.Controls.Add(Item)
            Item.BringToFront()
            _Pages.Add(Page)
        End Sub

        Public Sub AddTrayLabel(ByVal Text As String, ByVal ID As String)
            Dim Label As New LinkLabel With {.Text = Text, .AutoSize = True}
            AddHandler Label.LinkClicked, Sub() RaiseEvent TrayLabelClick(ID)
            _Tray.Controls.Add(Label)
        End Sub

        Private Sub ShowPage(ByVal Page As ConfigPage)
            For Each Other As ConfigPage In _Pages
                Other.Page.Visible = Other Is Page
            Next
            Page.Page.Dock = DockStyle.Fill
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            If _Pages.Count > 0 Then ShowPage(_Pages(0))
        End Sub

    End Class

    ''' <summary>
    ''' A command link showing its Text beside a swatch of its Color; a click picks the colour in
    ''' the program's own colour dialog.
    ''' </summary>
    Public Class ColorCommandLink : Inherits Button

        Private _Color As Color

        Public Event ColorChanged(ByVal sender As Object)

        Public Sub New()
            TextAlign = ContentAlignment.MiddleLeft
            Padding = New Padding(40, 0, 0, 0)
        End Sub

        Public Property Color() As Color
            Get
                Return _Color
            End Get
            Set(ByVal value As Color)
                _Color = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using Dialog As New Carbon.CarbonColorDialog
                Dialog.Color = _Color
                If Dialog.ShowDialog(Me) = DialogResult.OK Then
                    Color = Dialog.Color
                    RaiseEvent ColorChanged(Me)
                End If
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim Swatch As New Rectangle(10, CInt((Height - 20) / 2), 20, 20)
            Using Brush As New SolidBrush(_Color)
                e.Graphics.FillRectangle(Brush, Swatch)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, Swatch)
        End Sub

    End Class

    ''' <summary>
    ''' A command link showing its SelectedFont; a click picks another in a FontDialog.
    ''' </summary>
    Public Class FontCommandLink : Inherits Button

        Private _SelectedFont As Font

        Public Shadows Event FontChanged(ByVal sender As Object)

        Public Sub New()
            TextAlign = ContentAlignment.MiddleLeft
        End Sub

        Public Property SelectedFont() As Font
            Get
                Return _SelectedFont
            End Get
            Set(ByVal value As Font)
                _SelectedFont = value
                Text = String.Format("{0}, {1}", value.Name, value.Size)
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using Dialog As New FontDialog
                Dialog.Font = _SelectedFont
                If Dialog.ShowDialog(Me) = DialogResult.OK Then
                    SelectedFont = Dialog.Font
                    RaiseEvent FontChanged(Me)
                End If
            End Using
        End Sub

    End Class

End Namespace
