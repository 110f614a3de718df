' Resolves Windows special-folder paths by calling the shell's SHGetFolderPathW through P/Invoke.
' GetSystemFolderPath hands the API a fixed-size buffer of spaces. The API writes a
' null-terminated path into that buffer, and TrimNull cuts the result at the first null character.
' Callers pass a CSIDL folder identifier and an SHGFP_TYPE that selects the current or default
' location. A failed lookup yields an empty string rather than an exception.
Imports System.Diagnostics.CodeAnalysis

Namespace ACCTivateApp.ACCTivate
    Public Class SystemFolders

        ''' <summary>
        ''' The Unicode declaration marshals lpszPath as a writable wide-character buffer, so the
        ''' API can fill in the caller's preallocated string.
        ''' </summary>
        Private Declare Unicode Function SHGetFolderPath Lib "shfolder.dll" Alias "SHGetFolderPathW" _
    (ByVal hwndOwner As Integer, _
    ByVal nFolder As Integer, _
    ByVal hToken As Integer, _
    ByVal dwReserved As Integer, _
    ByVal lpszPath As String) _
    As Integer

        ''' <summary>
        ''' Buffer size in characters; it matches the classic MAX_PATH limit the API expects.
        ''' </summary>
        Private Const MAX_LENGTH = 260

        Private Const S_OK = 0
        Private Const S_FALSE = 1


        ''' <summary>
        ''' Shell folder identifiers. The low byte selects a folder, and the flags in the high byte
        ''' (CSIDL_FLAG_MASK &amp;HFF00) can be ORed in. For example, CSIDL_APPDATA Or
        ''' CSIDL_FLAG_CREATE gives &amp;H801A.
        ''' </summary>
        Enum CSIDL_VALUES As Integer
            CSIDL_DESKTOP = &H0
            Csidl_internet = &H1
            CSIDL_PROGRAMS = &H2
            CSIDL_CONTROLS = &H3
            CSIDL_PRINTERS = &H4
            CSIDL_PERSONAL = &H5
            Csidl_favorites = &H6
            CSIDL_STARTUP = &H7
            CSIDL_RECENT = &H8
            CSIDL_SENDTO = &H9
            CSIDL_BITBUCKET = &HA
            CSIDL_STARTMENU = &HB
            CSIDL_MYDOCUMENTS = &HC
            CSIDL_mymusic = &HD
            CSIDL_MYVIDEO = &HE
            CSIDL_DESKTOPDIRECTORY = &H10
            CSIDL_DRIVES = &H11
            CSIDL_NETWORK = &H12
            CSIDL_NETHOOD = &H13
            CSIDL_FONTS = &H14
            CSIDL_TEMPLATES = &H15
            CSIDL_COMMON_STARTMENU = &H16
            CSIDL_COMMON_PROGRAMS = &H17
            CSIDL_COMMON_STARTUP = &H18
            CSIDL_COMMON_DESKTOPDIRECTORY = &H19
            CSIDL_APPDATA = &H1A
            CSIDL_PRINTHOOD = &H1B
            CSIDL_LOCAL_APPDATA = &H1C
            CSIDL_ALTSTARTUP = &H1D
            CSIDL_COMMON_ALTSTARTUP = &H1E
            CSIDL_COMMON_FAVORITES = &H1F
            CSIDL_INTERNET_CACHE = &H20
            CSIDL_COOKIES = &H21
            CSIDL_history = &H22
            CSIDL_COMMON_APPDATA = &H23
            CSIDL_WINDOWS = &H24
            CSIDL_SYSTEM = &H25
            CSIDL_PROGRAM_FILES = &H26
            CSIDL_MYPICTURES = &H27
            CSIDL_PROFILE = &H28
            CSIDL_SYSTEMX86 = &H29
            CSIDL_PROGRAM_FILESX86 = &H2A
            CSIDL_PROGRAM_FILES_COMMON = &H2B
            CSIDL_PROGRAM_FILES_COMMONX86 = &H2C
            CSIDL_COMMON_TEMPLATES = &H2D
            CSIDL_COMMON_DOCUMENTS = &H2E
            CSIDL_COMMON_ADMINTOOLS = &H2F
            CSIDL_ADMINTOOLS = &H30
            CSIDL_CONNECTIONS = &H31
            CSIDL_COMMON_MUSIC = &H35
            CSIDL_COMMON_PICTURES = &H36
            CSIDL_COMMON_VIDEO = &H37
            CSIDL_RESOURCES = &H38
            CSIDL_RESOURCES_LOCALIZED = &H39
            CSIDL_COMMON_OEM_LINKS = &H3A
            CSIDL_CDBURN_AREA = &H3B
            CSIDL_COMPUTERSNEARME = &H3D
            CSIDL_FLAG_PER_USER_INIT = &H800
            CSIDL_FLAG_NO_ALIAS = &H1000
            CSIDL_FLAG_DONT_VERIFY = &H4000
            CSIDL_FLAG_CREATE = &H8000
            CSIDL_FLAG_MASK = &HFF00
        End Enum

        Enum SHGFP_TYPE_VALUES As Integer
            SHGFP_TYPE_CURRENT = 0 ' current value for user, verify it exists
            SHGFP_TYPE_DEFAULT = 1 ' default value, may not exist
        End Enum

        ''' <summary>
        ''' The csidl argument may include flag bits, because it is passed straight through to the
        ''' API.
        ''' </summary>
        Public Shared Function GetSystemFolderPath(ByVal csidl As CSIDL_VALUES, ByVal SHGFP_TYPE As SHGFP_TYPE_VALUES) As String
            Dim RetVal As Integer
            Dim sPath As String
            ' Preallocates 260 characters for the API to overwrite; a shorter string could
            ' overflow the native write.
            sPath = Space(MAX_LENGTH)
            RetVal = SHGetFolderPath(0, csidl, 0, SHGFP_TYPE, sPath)
            ' Any nonzero HRESULT returns "", and that includes S_FALSE (1), which the API uses
            ' for a folder that does not exist.
            If RetVal = 0 Then
                Return TrimNull(sPath)
            Else
                Return ""
            End If
        End Function

        Public Shared Function TrimNull(ByVal S As String) As String
            Dim I As Integer
            I = InStr(S, vbNullChar)
            If I = 0 Then
                TrimNull = S
            Else
                TrimNull = Left(S, I - 1)
            End If
        End Function
    End Class

End Namespace
