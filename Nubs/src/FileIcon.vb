Imports System.Runtime.InteropServices

''' <summary>
''' Shared helpers that return a managed Icon for a file, a folder or an image. Each shell handle is
''' copied with Clone before it is released, so the returned Icon stays usable.
''' </summary>
Public Class FileIcon

#Region " APIs "

    Const MAX_PATH = 256
    Const FILE_ATTRIBUTE_DIRECTORY = &H10
    Const FILE_ATTRIBUTE_NORMAL = &H80
    Const IDI_APPLICATION = 32512
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Private Structure SHFILEINFO

        Sub New(ByVal B As Boolean)
            hIcon = IntPtr.Zero
            iIcon = 0
            dwAttributes = 0
            szDisplayName = Nothing
            szTypeName = Nothing
        End Sub

        Dim hIcon As IntPtr    '  : icon
        Dim iIcon As Integer   '  : icon index
        Dim dwAttributes As Integer  '  : SFGAO_ flags
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=260)> _
         Public szDisplayName As String '  : Display name (or path)
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=80)> _
         Public szTypeName As String  '  : Type name
    End Structure

    Private Declare Auto Function SHGetFileInfo Lib "shell32" ( _
     ByVal pszPath As String, _
     ByVal dwFileAttributes As Integer, _
     ByRef psfi As SHFILEINFO, _
     ByVal cbFileInfo As Integer, _
     ByVal uFlagsn As SHGFI) As Int32

    Private Declare Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (ByVal hInst As Integer, ByVal lpszExeFileName As String, ByVal nIconIndex As Integer) As Integer '// PATH to the EXE file

    Private Declare Function ExtractAssociatedIcon Lib "shell32.dll" Alias "ExtractAssociatedIconA" (ByVal hInst As Integer, ByVal lpIconPath As String, ByRef lpiIcon As Integer) As Integer ' or path to .ico file

    Private Declare Function LoadIcon Lib "user32.dll" Alias "LoadIconA" (ByVal hInstance As Integer, ByVal lpIconName As IntPtr) As Integer

    Private Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" ( _
    ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As Integer

    Private Declare Auto Function DestroyIcon Lib "User32.dll" (ByVal hIcon As IntPtr) As Integer

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Open adds SHGFI.OPENICON to the lookup; Closed adds nothing.
    ''' </summary>
    Public Enum FolderIconType
        Open = 0
        Closed = 1
    End Enum

    ''' <summary>
    ''' SmallIcon and LargeIcon are defined as the SHGFI size bits, so they can be ORed straight
    ''' into the flags.
    ''' </summary>
    Public Enum IconSize As Integer
        SmallIcon = SHGFI.SMALLICON
        LargeIcon = SHGFI.LARGEICON
        Shell = SHGFI.SHELLICONSIZE
    End Enum

    <Flags()> _
    Private Enum SHGFI As Integer
        ''' get icon 
        ICON = &H100
        '''  get display name 
        DISPLAYNAME = &H200
        '''  get type name 
        TYPENAME = &H400
        '''  get attributes 
        ATTRIBUTES = &H800
        '''  get icon location 
        ICONLOCATION = &H1000
        '''  return exe type 
        EXETYPE = &H2000
        '''  get system icon index 
        SYSICONINDEX = &H4000
        '''  put a link overlay on icon 
        LINKOVERLAY = &H8000
        '''  show icon in selected state 
        SELECTED = &H10000
        '''  get only specified attributes 
        ATTR_SPECIFIED = &H20000
        '''  get large icon 
        LARGEICON = &H0
        '''  get small icon 
        SMALLICON = &H1
        '''  get open icon 
        OPENICON = &H2
        '''  get shell size icon 
        SHELLICONSIZE = &H4
        '''  pszPath is a pidl 
        PIDL = &H8
        '''  use passed dwFileAttribute 
        USEFILEATTRIBUTES = &H10
        ADDOVERLAYS = &H20
        OVERLAYINDEX = &H40
    End Enum

#End Region

#Region " GetDefaultIcon "

    ''' <summary>
    ''' Unless Extract is True it asks the shell first. Each fallback runs only while the handle is
    ''' still zero, ending with the stock application icon. A non-empty SaveIconPath also writes the
    ''' icon there, creating or overwriting the file.
    ''' </summary>
    Public Shared Function GetDefaultIcon(ByVal Path As String, Optional ByVal Extract As Boolean = False, Optional ByVal IconSize As IconSize = IconSize.SmallIcon, Optional ByVal SaveIconPath As String = "") As Icon
        Dim sysIcon As Icon
        Dim InfoSize As Integer
        Dim flags As SHGFI
        Dim hIcon As IntPtr
        Dim shfi As New SHFILEINFO(True)
        Dim hLargeIcon As IntPtr = New IntPtr(0)
        Dim Stock As Boolean
        Dim fs As IO.FileStream
        InfoSize = Marshal.SizeOf(shfi)
        ' USEFILEATTRIBUTES makes the shell go by the name and the passed attributes, so Path need
        ' not exist.
        flags = SHGFI.ICON Or SHGFI.USEFILEATTRIBUTES
        If Not Extract Then
            flags = flags Or IconSize
            SHGetFileInfo(Path, FILE_ATTRIBUTE_NORMAL, shfi, InfoSize, flags)
            hIcon = shfi.hIcon
        End If
        ' With Extract set, the shell lookup is skipped and this is the first attempt.
        If hIcon.ToInt32 = 0 Then
            ExtractIconEx(Path, 0, hLargeIcon, hIcon, 1)
        End If
        If hIcon.ToInt32 = 0 Then
            hIcon = ExtractIcon(0, Path, 1)
            ' 1 means Path is no executable, icon or library, so no icon.
            If hIcon.ToInt32 = 1 Then hIcon = IntPtr.Zero
        End If
        If hIcon.ToInt32 = 0 Then
            hIcon = ExtractAssociatedIcon(0, Path, 0)
        End If
        If hIcon.ToInt32 = 0 Then
            hIcon = LoadIcon(0, New IntPtr(IDI_APPLICATION))
            Stock = True
        End If
        ' Icon.FromHandle does not own the handle, so a clone is returned instead of the wrapper.
        sysIcon = CType(Icon.FromHandle(hIcon).Clone(), Icon)
        ' The stock icon is shared and stays; the shell's or extracted ones, and the large one
        ' ExtractIconEx gives too, are destroyed.
        If Not Stock Then DestroyIcon(hIcon)
        DestroyIcon(hLargeIcon)
        ' An empty SaveIconPath means the icon is not saved.
        If Not SaveIconPath.Equals(String.Empty) Then
            fs = New IO.FileStream(SaveIconPath, IO.FileMode.Create)
            sysIcon.Save(fs)
            fs.Close()
        End If
        Return sysIcon
    End Function

#End Region

#Region " GetFolderIcon "

    ''' <summary>
    ''' An empty path with the directory attribute gives the generic folder icon, not the icon of
    ''' any real folder.
    ''' </summary>
    Public Shared Function GetFolderIcon(ByVal folderType As FolderIconType, Optional ByVal Size As IconSize = IconSize.Shell) As Icon
        Dim sysIcon As Icon
        Dim shfi As New SHFILEINFO
        Dim flags As SHGFI = SHGFI.ICON Or SHGFI.USEFILEATTRIBUTES
        If (folderType = FolderIconType.Open) Then
            flags = (flags Or SHGFI.OPENICON)
        End If
        Select Case Size
            Case IconSize.SmallIcon
                flags = (flags Or SHGFI.SMALLICON)
            Case IconSize.LargeIcon
                ' LARGEICON is zero, so this leaves the flags as they are; large is what the shell
                ' returns when SMALLICON is absent.
                flags = (flags Or SHGFI.LARGEICON)
            Case Else
                flags = (flags Or SHGFI.SHELLICONSIZE)
        End Select
        SHGetFileInfo(String.Empty, FILE_ATTRIBUTE_DIRECTORY, shfi, Marshal.SizeOf(shfi), flags)
        ' The clone must be taken before DestroyIcon releases the shell handle.
        sysIcon = CType(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
        DestroyIcon(shfi.hIcon)
        Return sysIcon
    End Function

#End Region

#Region " ImageToIcon "

    ''' <summary>
    ''' The Bitmap copy is disposed after its HICON is taken; the returned Icon is a clone, and the
    ''' HICON is destroyed.
    ''' </summary>
    Public Shared Function ImageToIcon(ByVal SourceImage As Image) As Icon
        Dim Img As Bitmap = New Bitmap(SourceImage)
        Dim hIcon As IntPtr = Img.GetHicon
        ImageToIcon = CType(Icon.FromHandle(hIcon).Clone(), Icon)
        DestroyIcon(hIcon)
        If Not Img Is Nothing Then
            Img.Dispose()
        End If
    End Function

#End Region

End Class
