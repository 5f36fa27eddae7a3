Option Explicit On
Option Strict Off

Imports System.Runtime.InteropServices

''' <summary>
''' Shared helpers that get shell icons through Win32 calls and return them as managed Icon objects.
''' </summary>
Public Class CarbonFileIcon

  ''' <summary>
  ''' Retrieve the associated large or small icon for a specified file name.
  ''' </summary>
  ''' <param name="Path">A valid path without any invalid path characters. Does not have to exist.</param>
  ''' <param name="Extract">If True, the actual icon associated with the file will be retrieved from the file itself. In some cases this can more accurate representation of the actual icon. If False, the icon is retrieved from the system registry. Use this method when the file itself is not accessible. Default is False.</param>
  ''' <param name="IconSize">Specifies the size of the icon to return: LargeIcon = 32x32 pixels, SmallIcon = 16x16 pixels. Default is SmallIcon.</param>
  ''' <param name="SaveIconPath">If a string is specified, the icon will be saved to that path as a Windows Icon File.</param>
  ''' <returns>System.Drawing.Icon</returns>
  Public Shared Function GetFileIcon(ByVal Path As String, Optional ByVal Extract As Boolean = False, Optional ByVal IconSize As IconSize = IconSize.SmallIcon, Optional ByVal SaveIconPath As String = "") As System.Drawing.Icon
    ' Starts as IntPtr.Zero. Each fallback below runs only while it is still zero, so the first
    ' source that yields a handle wins.
    Dim IconHandle As IntPtr

    'Create a SHFILEINFO structure
    'this is used to retrieve the icon handles
    Dim FileInfo As New SHFILEINFO(True)
    ' The structure size is passed to SHGetFileInfo so it knows how many bytes it may fill.
    Dim FileInfoSize As Integer = Marshal.SizeOf(FileInfo)

    'Define the required shell flags 
    Dim Flags As SHGFI = SHGFI.Icon Or SHGFI.UseFileAttributes

    'If we don't want to extract the icon directly from the file 
    'then get the icon from the registry
    If Extract = False Then

      'Specify that we want the shell-sized icon
      Flags = Flags Or CType(IconSize, SHGFI)

      'Retrieve the file info
      SHGetFileInfo(Path, FILE_ATTRIBUTE_NORMAL, FileInfo, _
                     FileInfoSize, Flags)

      ' Stays zero when the shell finds no icon, which lets the extraction fallbacks below run.
      IconHandle = FileInfo.hIcon

    End If

    'we are not retrieving the registry icon
    'or retrieving it failed. 
    'Perhaps the file is not in the shell-managed filetypes, 
    'get the icon handle by extracting the icon directly from the file
    Dim largeIconHandle As New IntPtr(0)
    ' When Extract is True, IconHandle was never assigned, so extraction always runs. It takes the
    ' file's first icon (index 0) in both sizes and keeps the small one.
    If IconHandle.ToInt32() = 0 Then

      'Use ExtractIconEx to extract the icon handle
      ExtractIconEx(Path, 0, largeIconHandle, IconHandle, 1)

    End If

    ' Maps Shell (4) to LargeIcon (0), so the ExtractIcon and ExtractAssociatedIcon calls below
    ' receive index 0 instead of 4.
    If IconSize = CarbonFileIcon.IconSize.Shell Then IconSize = IconSize.LargeIcon

    'retrieve the icon handle by extracting the icon directly from 
    'the file. Use ExtractIcon. 
    If IconHandle.ToInt32() = 0 Then IconHandle = CType(ExtractIcon(0, Path, CInt(IconSize)), IntPtr)
    ' 1 means Path is no executable, icon or library, so no icon.
    If IconHandle.ToInt32() = 1 Then IconHandle = IntPtr.Zero

    ' ExtractAssociatedIcon takes this argument ByRef, so a separate variable receives anything
    ' the API writes back, and IconSize is left untouched.
    Dim IconAssignedTo As Integer = CInt(IconSize)

    'retrieve the icon handle by extracting the icon directly from 
    'the file. Use ExtractAssociatedIcon. 
    If IconHandle.ToInt32() = 0 Then IconHandle = CType(ExtractAssociatedIcon(0, Path, IconAssignedTo), IntPtr)

    'failed to get a handle for the icon so get the default application icon.
    ' That stock icon is shared, so it is the one handle not destroyed below.
    Dim SharedIcon As Boolean = (IconHandle.ToInt32() = 0)
    If SharedIcon Then IconHandle = CType(LoadIcon(0, New IntPtr(IDI_APPLICATION)), IntPtr)

    ' The clone is taken before DestroyIcon below, so the returned Icon does not depend on the
    ' handles staying alive.
    Dim IconResult As System.Drawing.Icon = _
        CType(System.Drawing.Icon.FromHandle(IconHandle).Clone(), Drawing.Icon)

    ' Releases the handles SHGetFileInfo placed in the structure and the extraction returned. The
    ' structure's is still zero when Extract is True.
    DestroyIcon(FileInfo.hIcon)
    DestroyIcon(largeIconHandle)
    If Not SharedIcon AndAlso Not IconHandle.Equals(FileInfo.hIcon) Then DestroyIcon(IconHandle)

    ' The default empty SaveIconPath skips saving.
    If SaveIconPath.Equals(String.Empty) = False Then
      ' FileMode.Create replaces any existing file at this path.
      Dim FileStream As New System.IO.FileStream(SaveIconPath, System.IO.FileMode.Create)
      IconResult.Save(FileStream)
      FileStream.Close()
    End If

    Return IconResult

  End Function

  ''' <summary>
  ''' Retrieve the icon for the file system folder
  ''' </summary>
  ''' <returns>System.Drawing.Icon</returns>
  ''' <remarks>This function should only be called when a folder icon is desired for the active operating system. 
  ''' Use GetFileIcon to get a folder icon in regards to a folder path that does or does not exist on your system.</remarks>
  Public Shared Function GetFolderIcon(ByVal folderType As FolderIconType, Optional ByVal Size As IconSize = IconSize.Shell) As System.Drawing.Icon

    ' UseFileAttributes makes the shell use the attribute argument instead of examining the path.
    ' Together with FILE_ATTRIBUTE_DIRECTORY and an empty path, this gives the generic folder
    ' icon.
    Dim Flags As SHGFI = SHGFI.Icon Or _
                         SHGFI.UseFileAttributes

    If folderType = FolderIconType.Open Then
      Flags = Flags Or SHGFI.OpenIcon
    End If

    ' Shell, and any value not listed here, selects the shell icon size.
    Select Case Size
      Case IconSize.SmallIcon
        Flags = Flags Or SHGFI.SmallIcon
      Case IconSize.LargeIcon
        Flags = Flags Or SHGFI.LargeIcon
      Case Else
        Flags = Flags Or SHGFI.ShellIconSize
    End Select

    Dim FileInfo As New SHFILEINFO
    Dim Path As String = String.Empty

    SHGetFileInfo(Path, FILE_ATTRIBUTE_DIRECTORY, _
                   FileInfo, System.Runtime.InteropServices.Marshal.SizeOf(FileInfo), _
                   Flags)

    ' Cloned before the handle is destroyed below.
    Dim IconResult As System.Drawing.Icon = _
        CType(System.Drawing.Icon.FromHandle(FileInfo.hIcon).Clone(), System.Drawing.Icon)

    DestroyIcon(FileInfo.hIcon)

    Return IconResult

  End Function

  ''' <summary>
  ''' Converts a Bitmap image to an Icon object.
  ''' </summary>
  ''' <param name="SourceImage">The image source that will be used in the conversion.</param>
  ''' <returns>System.Drawing.Icon</returns>
  Public Shared Function ImageToIcon(ByVal SourceImage As System.Drawing.Image) As System.Drawing.Icon
    ' Copying into a Bitmap lets GetHicon be used for any Image the caller passes.
    Dim TempBitmap As New System.Drawing.Bitmap(SourceImage)
    Dim BitmapHandle As IntPtr = TempBitmap.GetHicon()
    ' The Icon is a clone of the HICON created by GetHicon, so both that handle and the bitmap
    ' can be released after this line.
    Dim Result As System.Drawing.Icon = _
        CType(System.Drawing.Icon.FromHandle(BitmapHandle).Clone(), System.Drawing.Icon)
    DestroyIcon(BitmapHandle)
    If Not TempBitmap Is Nothing Then TempBitmap.Dispose()
    Return Result
  End Function

  ''' <summary>
  ''' Specifies a size for FileSystemIcon retrieval functions.
  ''' </summary>
  Public Enum IconSize
    ''' <summary>
    ''' The values equal the SHGFI size flags, so GetFileIcon can OR them straight into its flags.
    ''' </summary>
    SmallIcon = CInt(SHGFI.SmallIcon)                                 '16x16
    LargeIcon = CInt(SHGFI.LargeIcon)                                '32x32
    Shell = CInt(SHGFI.ShellIconSize)
  End Enum

  Public Enum FolderIconType
    Open
    Closed
  End Enum


  ' /// MAX_PATH --- max length of a file path string
  Private Const MAX_PATH As Integer = 256
  ' /// FileAttribute Constants for use with SHGetFileInfo
  ' /// used in the cases when the file pointed to does not exist
  Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
  Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

  ' /// The IDI_APPLICATION ID refers to the resource that winuser.h defines as 32512.
  Private Const IDI_APPLICATION As Integer = 32512

  ''' <summary>
  ''' Sequential layout keeps the fields in the order SHGetFileInfo writes them.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
  Private Structure SHFILEINFO
    Public hIcon As IntPtr
    Public iIcon As Int32
    Public dwAttributes As Int32
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    ''' <summary>
    ''' The Boolean is ignored. It exists only because a structure cannot declare a parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal B As Boolean)
      hIcon = IntPtr.Zero
      iIcon = 0
      dwAttributes = 0
      szDisplayName = Nothing
      szTypeName = Nothing
    End Sub
  End Structure

  ' flags for SHGetFileInfo
<Flags()> _
  Private Enum SHGFI As Integer
    Icon = &H100
    DisplayName = &H200
    TypeName = &H400
    Attributes = &H800
    IconLocation = &H1000
    ExeType = &H2000
    SysIconIndex = &H4000
    LinkOverlay = &H8000
    Selected = &H10000
    Attr_Specified = &H20000
    LargeIcon = &H0
    SmallIcon = &H1
    OpenIcon = &H2
    ShellIconSize = &H4
    PIDL = &H8
    UseFileAttributes = &H10
    AddOverlays = &H20
    OverlayIndex = &H40
  End Enum

  Private Declare Auto Function SHGetFileInfo Lib "shell32" (ByVal pszPath As String, _
      ByVal dwFileAttributes As Int32, ByRef psfi As SHFILEINFO, _
      ByVal cbFileInfo As Int32, ByVal uFlagsn As SHGFI) As Int32

  Private Declare Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconA" (ByVal hInst As Int32, _
      ByVal lpszExeFileName As String, _
      ByVal nIconIndex As Int32) As Int32

  Private Declare Function ExtractAssociatedIcon Lib "shell32.dll" Alias "ExtractAssociatedIconA" (ByVal hInst As Int32, _
      ByVal lpIconPath As String, ByRef lpiIcon As Int32) As Int32

  Private Declare Function LoadIcon Lib "user32.dll" Alias "LoadIconA" (ByVal hInstance As Int32, _
      ByVal lpIconName As IntPtr) As Int32

  Private Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" ( _
   ByVal lpszFile As String, _
   ByVal nIconIndex As Int32, _
   ByRef phiconLarge As IntPtr, _
   ByRef phiconSmall As IntPtr, _
   ByVal nIcons As Int32 _
  ) As Int32

  Private Declare Auto Function DestroyIcon Lib "User32.dll" (ByVal hIcon As IntPtr) As Int32

End Class
