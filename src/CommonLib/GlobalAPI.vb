' Detects and configures the PDFCreator virtual printer's auto-save through the registry, and gets
' shell icons for file names through shell32 and user32. GetPDFCreatorInfo writes the auto-save
' file name, directory and enable flags under the same subkey that IsExistPDFCreator probes.
' GetIcon asks the shell for an icon handle, copies it into a managed Icon, then frees the native
' handle.
Option Strict On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace CommonLib
Public Class GlobalAPI

#Region "61. 가상 프린터 바로 저장하기 폴더 설정 관련 구조체"
    Public Const VIRTUAL_PDFCREATOR As String = "Software\\PDFCreator\\Program"
    Public Const AUTOSAVEFILENAME As String = "AutosaveFilename"
    Public Const AUTOSAVEDIRECTORY As String = "AutosaveDirectory"
    Public Const USEAUTOSAVE As String = "UseAutosave"
    Public Const USEAUTOSAVEDIRECTORY As String = "UseAutosaveDirectory"
#End Region

#Region "64. 가상 출력 프로그램을 설치한 후 프로그램 코드 부분에 설정 코드를 추가"

    Public Const VIRTUAL_PRINT_PDF_PRINTERNAME As String = "PDFCreator"

    ''' <summary>
    ''' Opens the key read-only only to test for it; the key is closed at once when it exists.
    ''' </summary>
    Public Shared Function IsExistPDFCreator() As Boolean
        Dim regkey As RegistryKey
        regkey = Registry.CurrentUser.OpenSubKey(VIRTUAL_PDFCREATOR)

        If regkey Is Nothing Then
            Return (False)
        End If
        regkey.Close()
        Return (True)
    End Function

    ''' <summary>
    ''' Writes rather than reads: it stores the name and directory and sets both enable flags to the
    ''' string "1", first for the current user and then for the machine.
    ''' </summary>
    Public Shared Function GetPDFCreatorInfo(ByVal strFileName As String, ByVal strDirectoryPath As String) As Boolean
        Dim regkey As RegistryKey

        regkey = Registry.CurrentUser.CreateSubKey(VIRTUAL_PDFCREATOR)

        If regkey Is Nothing Then
            Return (False)
        End If

        regkey.SetValue(AUTOSAVEFILENAME, strFileName, RegistryValueKind.String)
        regkey.SetValue(AUTOSAVEDIRECTORY, strDirectoryPath, RegistryValueKind.String)
        regkey.SetValue(USEAUTOSAVE, "1", RegistryValueKind.String)
        regkey.SetValue(USEAUTOSAVEDIRECTORY, "1", RegistryValueKind.String)
        regkey.Close()

        ' Writing under LocalMachine usually needs administrative rights.
        regkey = Registry.LocalMachine.CreateSubKey(VIRTUAL_PDFCREATOR)
        regkey.SetValue(AUTOSAVEFILENAME, strFileName, RegistryValueKind.String)
        regkey.SetValue(AUTOSAVEDIRECTORY, strDirectoryPath, RegistryValueKind.String)
        regkey.SetValue(USEAUTOSAVE, "1", RegistryValueKind.String)
        regkey.SetValue(USEAUTOSAVEDIRECTORY, "1", RegistryValueKind.String)
        regkey.Close()

        Return (True)
    End Function

#End Region

    Private Declare Function SHGetFileInfo Lib "shell32.dll " Alias "SHGetFileInfo" ( _
   ByVal pszPath As String, _
   ByVal dwFileAttributes As Integer, _
   ByRef psfi As SHFILEINFO, _
   ByVal cbfileInfo As Integer, _
   ByVal uFlags As SHGFI) As Integer
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' The string sizes match the native structure, so Marshal.SizeOf(fi) gives the byte count the
    ''' shell call expects.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : icoIndex
        Public dwAttributes As Integer ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Private Enum SHGFI
        SmallIcon = 1
        LargeIcon = 0
        Icon = 256
        DisplayName = 512
        Typename = 1024
        SysIconIndex = 16384
        UseFileAttributes = 16
    End Enum

    Public Shared Function GetIcon(ByVal strFilename As String, ByVal bSmallIcon As Boolean) As Icon
        Dim lShgfi As SHGFI
        Dim fi As New SHFILEINFO

        If bSmallIcon Then
            ' Small gives 256 Or 16 Or 1 = 273; large gives 272, because LargeIcon is 0.
            lShgfi = SHGFI.Icon Or SHGFI.UseFileAttributes Or SHGFI.SmallIcon
        Else
            lShgfi = SHGFI.Icon Or SHGFI.UseFileAttributes Or SHGFI.LargeIcon
        End If

        ' UseFileAttributes makes the shell pick the icon from the name and the given attributes,
        ' so the file need not exist.
        SHGetFileInfo(strFilename, &H100, fi, System.Runtime.InteropServices.Marshal.SizeOf(fi), lShgfi)

        ' FromHandle does not own the handle, so the clone keeps a usable copy after DestroyIcon
        ' frees the original.
        Dim ico As Icon = DirectCast(System.Drawing.Icon.FromHandle(fi.hIcon).Clone(), Icon)
        DestroyIcon(fi.hIcon)
        Return (ico)
    End Function

End Class
End Namespace
