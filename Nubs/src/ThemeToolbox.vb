Imports System.IO
Imports System.Globalization

''' <summary>
''' Nub themes: the one built into the program and the .nub files in ThemeDir.
''' </summary>
''' <remarks>
''' A .nub file is XML naming its four edge pictures, PNG files beside it:
''' &lt;NubTheme Name="" Version="" Author="" DateAdded="yyyy-MM-dd"&gt; with the elements NubBottom,
''' NubTop, NubLeft, NubRight (file names), the rectangles "x,y,width,height" and the icon positions
''' "x,y" named as in NubTheme.
''' </remarks>
Module ThemeToolbox

    ''' <summary>
    ''' The folder of theme files, "Themes" beside the program.
    ''' </summary>
    Public ReadOnly Property ThemeDir() As String
        Get
            Return Path.Combine(ApplicationPath, "Themes")
        End Get
    End Property

    ''' <summary>
    ''' The theme built into the program. The horizontal pictures are 292x29 and the vertical ones
    ''' 29x127, whose fill is the 29x87 that frmNub cuts.
    ''' </summary>
    Public Function LoadDefaultTheme() As NubTheme
        Dim Theme As New NubTheme
        With Theme
            .Name = "Default"
            .Version = "1.0"
            .Author = "Nubs"
            .NubBottom = My.Resources.nubb
            .NubTop = My.Resources.nubt
            .NubLeft = My.Resources.nubl
            .NubRight = My.Resources.nubr
            .HorzLeftRect = New Rectangle(0, 0, 30, 29)
            .HorzMiddleRect = New Rectangle(30, 0, 252, 29)
            .HorzRightRect = New Rectangle(282, 0, 10, 29)
            .VertLeftRect = New Rectangle(0, 0, 29, 30)
            .VertMiddleRect = New Rectangle(0, 30, 29, 87)
            .VertRightRect = New Rectangle(0, 117, 29, 10)
            .TextBottomRect = New Rectangle(30, 8, 252, 16)
            .TextTopRect = .TextBottomRect
            .TextLeftRect = New Rectangle(7, 30, 16, 87)
            .TextRightRect = .TextLeftRect
            .IconBottomPos = New Point(8, 6)
            .IconTopPos = .IconBottomPos
            .IconLeftPos = New Point(6, 8)
            .IconRightPos = .IconLeftPos
        End With
        Return Theme
    End Function

    ''' <summary>
    ''' Reads one .nub file; Nothing when it can't be read as a theme.
    ''' </summary>
    Public Function LoadTheme(ByVal ThemeFile As FileInfo) As NubTheme
        Dim Theme As New NubTheme
        Try
            Dim X As XElement = XElement.Load(ThemeFile.FullName)
            Dim Folder As String = ThemeFile.DirectoryName
            With Theme
                .Name = X.@Name
                .Version = X.@Version
                .Author = X.@Author
                If X.@DateAdded IsNot Nothing Then .DateAdded = Date.ParseExact(X.@DateAdded, "yyyy-MM-dd", CultureInfo.InvariantCulture)
                .NubBottom = New Bitmap(Path.Combine(Folder, X.<NubBottom>.Value))
                .NubTop = New Bitmap(Path.Combine(Folder, X.<NubTop>.Value))
                .NubLeft = New Bitmap(Path.Combine(Folder, X.<NubLeft>.Value))
                .NubRight = New Bitmap(Path.Combine(Folder, X.<NubRight>.Value))
                .HorzLeftRect = ParseRect(X.<HorzLeftRect>.Value)
                .HorzMiddleRect = ParseRect(X.<HorzMiddleRect>.Value)
                .HorzRightRect = ParseRect(X.<HorzRightRect>.Value)
                .VertLeftRect = ParseRect(X.<VertLeftRect>.Value)
                .VertMiddleRect = ParseRect(X.<VertMiddleRect>.Value)
                .VertRightRect = ParseRect(X.<VertRightRect>.Value)
                .TextBottomRect = ParseRect(X.<TextBottomRect>.Value)
                .TextTopRect = ParseRect(X.<TextTopRect>.Value)
                .TextLeftRect = ParseRect(X.<TextLeftRect>.Value)
                .TextRightRect = ParseRect(X.<TextRightRect>.Value)
                .IconBottomPos = ParsePoint(X.<IconBottomPos>.Value)
                .IconTopPos = ParsePoint(X.<IconTopPos>.Value)
                .IconLeftPos = ParsePoint(X.<IconLeftPos>.Value)
                .IconRightPos = ParsePoint(X.<IconRightPos>.Value)
            End With
            Return Theme
        Catch ex As Exception
            Theme.Dispose()
            Return Nothing
        End Try
    End Function

    Private Function ParseRect(ByVal Value As String) As Rectangle
        Dim n() As Integer = Array.ConvertAll(Value.Split(","c), AddressOf Integer.Parse)
        Return New Rectangle(n(0), n(1), n(2), n(3))
    End Function

    Private Function ParsePoint(ByVal Value As String) As Point
        Dim n() As Integer = Array.ConvertAll(Value.Split(","c), AddressOf Integer.Parse)
        Return New Point(n(0), n(1))
    End Function

    ''' <summary>
    ''' One nub theme: the pictures of the four edges, where frmNub cuts their end caps and fill, and
    ''' where the title and the icon go. Themes sort by Name.
    ''' </summary>
    Public Class NubTheme
        Implements IComparable, IDisposable

        Public Name As String
        Public Version As String
        Public Author As String
        Public DateAdded As Date

        Public NubBottom As Bitmap
        Public NubTop As Bitmap
        Public NubLeft As Bitmap
        Public NubRight As Bitmap

        Public HorzLeftRect As Rectangle
        Public HorzMiddleRect As Rectangle
        Public HorzRightRect As Rectangle
        Public VertLeftRect As Rectangle
        Public VertMiddleRect As Rectangle
        Public VertRightRect As Rectangle

        Public TextBottomRect As Rectangle
        Public TextTopRect As Rectangle
        Public TextLeftRect As Rectangle
        Public TextRightRect As Rectangle

        Public IconBottomPos As Point
        Public IconTopPos As Point
        Public IconLeftPos As Point
        Public IconRightPos As Point

        ''' <summary>
        ''' A copy with its own pictures, which lives on after this theme is disposed.
        ''' </summary>
        Public Function Clone() As NubTheme
            Dim Copy As NubTheme = CType(MemberwiseClone(), NubTheme)
            Copy.NubBottom = CType(NubBottom.Clone(), Bitmap)
            Copy.NubTop = CType(NubTop.Clone(), Bitmap)
            Copy.NubLeft = CType(NubLeft.Clone(), Bitmap)
            Copy.NubRight = CType(NubRight.Clone(), Bitmap)
            Return Copy
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return String.Compare(Name, CType(obj, NubTheme).Name, StringComparison.CurrentCulture)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If NubBottom IsNot Nothing Then NubBottom.Dispose()
            If NubTop IsNot Nothing Then NubTop.Dispose()
            If NubLeft IsNot Nothing Then NubLeft.Dispose()
            If NubRight IsNot Nothing Then NubRight.Dispose()
        End Sub
    End Class

End Module
