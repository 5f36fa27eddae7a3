' ShellShortcut: a replacement for the Windows shell's link object, which on Windows wraps the
' shell's COM ShellLink. There is no COM here, so this class was written from what the callers
' need (the Startup-folder "Nubs.lnk" written by the Options dialogs) and writes the .lnk file
' itself, in the Shell Link binary format of Microsoft's [MS-SHLLINK] specification:
'   ShellLinkHeader (76 bytes), no LinkTargetIDList, a LinkInfo with VolumeID and LocalBasePath
'   (ANSI and Unicode), the StringData that are set (UTF-16LE), and a zero TerminalBlock.
' It only writes; it does not read .lnk files.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic

Namespace ShellLink

    ''' <summary>
    ''' A shell shortcut (.lnk file): set its properties, then Save writes the file.
    ''' </summary>
    Public Class ShellShortcut
        Implements IDisposable

        ' LinkFlags
        Private Const HasLinkInfo As Integer = &H2
        Private Const HasName As Integer = &H4
        Private Const HasWorkingDir As Integer = &H10
        Private Const HasArguments As Integer = &H20
        Private Const HasIconLocation As Integer = &H40
        Private Const IsUnicode As Integer = &H80

        ' ShowCommand values
        Private Const SW_SHOWNORMAL As Integer = 1
        Private Const SW_SHOWMAXIMIZED As Integer = 3
        Private Const SW_SHOWMINNOACTIVE As Integer = 7

        ' The FileAttributes bits the specification defines (its reserved bits 0x8 and 0x40 left out).
        Private Const FileAttributesMask As Integer = &H7FB7

        Private _LinkPath As String
        Private _Path As String
        Private _WorkingDirectory As String
        Private _Arguments As String
        Private _Description As String
        Private _IconPath As String
        Private _IconIndex As Integer
        Private _WindowStyle As ProcessWindowStyle = ProcessWindowStyle.Normal

        ''' <summary>
        ''' Constructor: linkPath is the .lnk file that Save writes, used exactly as given.
        ''' </summary>
        Public Sub New(ByVal linkPath As String)
            _LinkPath = linkPath
        End Sub

        ''' <summary>
        ''' The target the shortcut opens; required by Save.
        ''' </summary>
        Public Property Path() As String
            Get
                Return _Path
            End Get
            Set(ByVal value As String)
                _Path = value
            End Set
        End Property

        ''' <summary>
        ''' The folder the target starts in.
        ''' </summary>
        Public Property WorkingDirectory() As String
            Get
                Return _WorkingDirectory
            End Get
            Set(ByVal value As String)
                _WorkingDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' The command-line arguments passed to the target.
        ''' </summary>
        Public Property Arguments() As String
            Get
                Return _Arguments
            End Get
            Set(ByVal value As String)
                _Arguments = value
            End Set
        End Property

        ''' <summary>
        ''' The description (comment) of the shortcut.
        ''' </summary>
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        ''' <summary>
        ''' The file the shortcut's icon is taken from.
        ''' </summary>
        Public Property IconPath() As String
            Get
                Return _IconPath
            End Get
            Set(ByVal value As String)
                _IconPath = value
            End Set
        End Property

        ''' <summary>
        ''' The index of the icon within IconPath.
        ''' </summary>
        Public Property IconIndex() As Integer
            Get
                Return _IconIndex
            End Get
            Set(ByVal value As Integer)
                _IconIndex = value
            End Set
        End Property

        ''' <summary>
        ''' How the target's window is shown. Hidden has no value in a .lnk file and is saved as Normal.
        ''' </summary>
        Public Property WindowStyle() As ProcessWindowStyle
            Get
                Return _WindowStyle
            End Get
            Set(ByVal value As ProcessWindowStyle)
                _WindowStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the .lnk file, replacing any file already there. Strings that are Nothing or empty
        ''' are left out. Throws ArgumentException when Path is not set.
        ''' </summary>
        Public Sub Save()
            If String.IsNullOrEmpty(_Path) Then
                Throw New ArgumentException("The shortcut's target Path must be set before Save.", "Path")
            End If

            Dim flags As Integer = HasLinkInfo Or IsUnicode
            If Not String.IsNullOrEmpty(_Description) Then flags = flags Or HasName
            If Not String.IsNullOrEmpty(_WorkingDirectory) Then flags = flags Or HasWorkingDir
            If Not String.IsNullOrEmpty(_Arguments) Then flags = flags Or HasArguments
            If Not String.IsNullOrEmpty(_IconPath) Then flags = flags Or HasIconLocation

            Dim showCommand As Integer = SW_SHOWNORMAL
            If _WindowStyle = ProcessWindowStyle.Maximized Then showCommand = SW_SHOWMAXIMIZED
            If _WindowStyle = ProcessWindowStyle.Minimized Then showCommand = SW_SHOWMINNOACTIVE

            ' Attributes, times and size of the target, left zero when it does not exist.
            Dim attributes As Integer = 0
            Dim creationTime As Long = 0
            Dim accessTime As Long = 0
            Dim writeTime As Long = 0
            Dim fileSize As UInteger = 0
            Dim target As FileSystemInfo = New FileInfo(_Path)
            If Not target.Exists Then target = New DirectoryInfo(_Path)
            If target.Exists Then
                attributes = CInt(target.Attributes) And FileAttributesMask
                creationTime = target.CreationTimeUtc.ToFileTimeUtc()
                accessTime = target.LastAccessTimeUtc.ToFileTimeUtc()
                writeTime = target.LastWriteTimeUtc.ToFileTimeUtc()
                If TypeOf target Is FileInfo Then fileSize = CUInt(DirectCast(target, FileInfo).Length And &HFFFFFFFFL)
            End If

            ' LinkInfo layout: a 0x24-byte header (with the Unicode offsets), the VolumeID (fixed
            ' drive, no serial, empty label), LocalBasePath in ANSI (ASCII, '?' for other characters),
            ' an empty CommonPathSuffix, then both again in Unicode.
            Const LinkInfoHeaderSize As Integer = &H24
            Const VolumeIdSize As Integer = &H11
            Dim ansiPath As Byte() = Encoding.ASCII.GetBytes(_Path & ControlChars.NullChar)
            Dim unicodePath As Byte() = Encoding.Unicode.GetBytes(_Path & ControlChars.NullChar)
            Dim localBasePathOffset As Integer = LinkInfoHeaderSize + VolumeIdSize
            Dim commonPathSuffixOffset As Integer = localBasePathOffset + ansiPath.Length
            Dim localBasePathOffsetUnicode As Integer = commonPathSuffixOffset + 1
            Dim commonPathSuffixOffsetUnicode As Integer = localBasePathOffsetUnicode + unicodePath.Length
            Dim linkInfoSize As Integer = commonPathSuffixOffsetUnicode + 2

            Using writer As New BinaryWriter(New FileStream(_LinkPath, FileMode.Create, FileAccess.Write))
                ' ShellLinkHeader
                writer.Write(&H4C)
                writer.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
                writer.Write(flags)
                writer.Write(attributes)
                writer.Write(creationTime)
                writer.Write(accessTime)
                writer.Write(writeTime)
                writer.Write(fileSize)
                writer.Write(_IconIndex)
                writer.Write(showCommand)
                writer.Write(CShort(0))     ' HotKey
                writer.Write(CShort(0))     ' Reserved1
                writer.Write(0)             ' Reserved2
                writer.Write(0)             ' Reserved3

                ' LinkInfo
                writer.Write(linkInfoSize)
                writer.Write(LinkInfoHeaderSize)
                writer.Write(1)             ' LinkInfoFlags: VolumeIDAndLocalBasePath
                writer.Write(LinkInfoHeaderSize)    ' VolumeIDOffset
                writer.Write(localBasePathOffset)
                writer.Write(0)             ' CommonNetworkRelativeLinkOffset
                writer.Write(commonPathSuffixOffset)
                writer.Write(localBasePathOffsetUnicode)
                writer.Write(commonPathSuffixOffsetUnicode)
                writer.Write(VolumeIdSize)
                writer.Write(3)             ' DriveType: DRIVE_FIXED
                writer.Write(0)             ' DriveSerialNumber
                writer.Write(&H10)          ' VolumeLabelOffset
                writer.Write(CByte(0))      ' VolumeLabel: empty
                writer.Write(ansiPath)
                writer.Write(CByte(0))      ' CommonPathSuffix: empty
                writer.Write(unicodePath)
                writer.Write(CShort(0))     ' CommonPathSuffixUnicode: empty

                ' StringData, in the specification's order
                WriteStringData(writer, _Description)
                WriteStringData(writer, _WorkingDirectory)
                WriteStringData(writer, _Arguments)
                WriteStringData(writer, _IconPath)

                writer.Write(0)             ' TerminalBlock
            End Using
        End Sub

        ''' <summary>
        ''' Writes one StringData entry (character count, then UTF-16LE text) when the string is set.
        ''' </summary>
        Private Shared Sub WriteStringData(ByVal writer As BinaryWriter, ByVal value As String)
            If String.IsNullOrEmpty(value) Then Return
            writer.Write(CUShort(value.Length))
            writer.Write(Encoding.Unicode.GetBytes(value))
        End Sub

        ''' <summary>
        ''' Nothing is held between calls (Save opens and closes the file), so there is nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
