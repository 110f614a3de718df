' Checks that required COM components exist at or above a minimum file version and, when they do
' not, copies replacements from the application's ClientFiles folder and registers them.
' CheckDependencies builds the dependency lists and hands each one to ProcessDependencies.
' ProcessDependencies locates each file through ExpandPath tokens or through the registry chain
' GetVersionByProgID, then GetVersionByCLSID, then GetVersionByPath. LockedFileCopy overwrites a
' target file or, if the file is in use, schedules the replacement for the next boot. The Boolean
' that flows back to the caller is True when any replacement waits for a reboot. ExpandPath and
' ProcessDependencies cache directory paths in Static locals after their first call.
Imports System.Reflection
Imports Microsoft.Win32
Imports System.IO

Namespace ACCTivateApp.ACCTivate
Public Class VersionCheck

    ''' <summary>
    ''' Describes one required component. Destination may contain %WINDIR%, %WINSYS% or
    ''' %COMMONFILES% tokens, and Source is relative to the ClientFiles folder.
    ''' </summary>
    Private Class Dependency

        Public Type As DependencyType
        Public FriendlyName As String
        Public ID As String
        Public MinVersion As String
        Public Source As String
        Public Destination As String
        Public Operation As OperationType

        Public Sub New(ByVal Type As DependencyType, ByVal FriendlyName As String, _
                       ByVal ID As String, ByVal MinVersion As String, ByVal Source As String, _
                        ByVal Destination As String, ByVal Operation As OperationType)
            Me.Type = Type
            Me.FriendlyName = FriendlyName
            Me.ID = ID
            Me.MinVersion = MinVersion
            Me.Source = Source
            Me.Destination = Destination
            Me.Operation = Operation
        End Sub

    End Class

    ''' <summary>
    ''' dtFile checks existence only, dtVersionedFile also compares the file version, and
    ''' dtRegisteredDLL locates the file through its ProgID registration.
    ''' </summary>
    Private Enum DependencyType
        dtFile
        dtVersionedFile
        dtRegisteredDLL
    End Enum

    Private Enum OperationType
        otCopyFile
        otRunEXE
    End Enum

    Private Declare Unicode Function GetWindowsDirectory Lib "kernel32.dll" _
        Alias "GetWindowsDirectoryW" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer
    Private Declare Unicode Function GetSystemDirectory Lib "kernel32.dll" _
    Alias "GetSystemDirectoryW" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer
    Private Declare Unicode Function MoveFileEx Lib "kernel32.dll" _
        Alias "MoveFileExW" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal dwFlags As Integer) As Integer
    Private Declare Unicode Function GetShortPathName Lib "kernel32.dll" Alias _
        "GetShortPathNameW" (ByVal lpszLongPath As String, ByVal lpzShortPath As String, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' Tells MoveFileEx to perform the rename at next boot rather than now.
    ''' </summary>
    Private Const MOVEFILE_DELAY_UNTIL_REBOOT As Integer = &H4

    ''' <summary>
    ''' Returns True when at least one replacement was deferred until reboot, so the caller knows a
    ''' restart is needed.
    ''' </summary>
    Public Shared Function CheckDependencies(ByVal Application As Application) As Boolean
        Dim bReboot As Boolean
        Dim DepListCore(1) As Dependency
        Dim DepListReports(0) As Dependency

        DepListCore(0) = New Dependency(DependencyType.dtRegisteredDLL, "SMTP component", _
                                        "OSSMTP.SMTPSession", "6.1.0.4", "OSSMTP.dll", "%WINSYS%", OperationType.otCopyFile)
        DepListCore(1) = New Dependency(DependencyType.dtRegisteredDLL, "Splitter component", _
                                        "SSSplitter.SSSplitter", "2.0.1.12", "splitter.ocx", "%WINSYS%", OperationType.otCopyFile)

        DepListReports(0) = New Dependency(DependencyType.dtRegisteredDLL, "Crystal Reports 10", _
                                        "CrystalRuntime.Application.10", "10.0.5.661", "Crystal10\craxdrt.dll", _
                                        "%COMMONFILES%\Crystal Decisions\2.5\bin", OperationType.otCopyFile)
        bReboot = ProcessDependencies(Application, DepListCore)
        ' The reporting component is only refreshed when it is already installed at its
        ' destination; a machine without it is left alone.
        If (Common.FileExists(ExpandPath("%COMMONFILES%\Crystal Decisions\2.5\bin\craxdrt.dll"))) Then
            bReboot = bReboot Or ProcessDependencies(Application, DepListReports)
        End If
        Return bReboot
    End Function

    Private Shared Function ProcessDependencies(ByVal Application As Application, ByVal DepList() As Dependency) As Boolean
        ' Static, so the path is read from configuration once and reused on later calls.
        Static ClientFilesPath As String
        Dim bReboot As Boolean
        Dim i, ProgIDResult As Integer
        Dim DestinationFile As String = ""
        Dim PackageVersion As String
        Dim bMissing As Boolean
        Dim FileVer As System.Version = Nothing
        Dim PreferredVer As System.Version
        Dim ErrMsg As String = ""

        bReboot = False

        If ClientFilesPath = "" Then
            ClientFilesPath = Application.Configuration.GetACCTivatePath
            ClientFilesPath = ClientFilesPath & "\ClientFiles\"
        End If

        ' UBound covers every entry, including index 0.
        For i = 0 To UBound(DepList)
            Select Case DepList(i).Type
                Case DependencyType.dtFile
                    DestinationFile = ExpandPath(DepList(i).Destination & "\" & Common.Basename(DepList(i).Source))

                    bMissing = (Not Common.FileExists(DestinationFile))
                    ErrMsg = "File " & DestinationFile & " not found."


                Case DependencyType.dtVersionedFile

                    DestinationFile = ExpandPath(DepList(i).Destination & "\" & Common.Basename(DepList(i).Source))
                    bMissing = (Not Common.FileExists(DestinationFile))

                    If bMissing Then

                        ErrMsg = "File " & DestinationFile & " not found."

                    Else
                        ' A nonzero return means version info could not be read, and that is
                        ' handled the same as a missing file.
                        If GetVersionByPath(DestinationFile, FileVer) <> 0 Then
                            ErrMsg = "Could not get version of " & DestinationFile & "."
                            bMissing = True
                        Else
                            PreferredVer = New System.Version(DepList(i).MinVersion)
                            If (FileVer < PreferredVer) Then
                                ErrMsg = "File " & DestinationFile & " is out of date (" & FileVer.ToString & " < " & PreferredVer.ToString & ")."
                                bMissing = True
                            End If
                        End If
                    End If

                Case DependencyType.dtRegisteredDLL
                    ' The ByRef path argument fills DestinationFile with the registered DLL
                    ' location when the lookup reaches InprocServer32.
                    ProgIDResult = GetVersionByProgID(DepList(i).ID, FileVer, DestinationFile)
                    Select Case ProgIDResult
                        Case 0

                            bMissing = False
                            PreferredVer = New System.Version(DepList(i).MinVersion)
                            If (FileVer < PreferredVer) Then
                                ErrMsg = "File " & DestinationFile & " is out of date (" & FileVer.ToString & " < " & PreferredVer.ToString & ")."
                                bMissing = True
                            End If

                        Case 1
                            ErrMsg = "Could not get version of " & DestinationFile & "."
                            bMissing = True

                        ' Result 3 means the ProgID has no CLSID key, and result 2 means the CLSID
                        ' has no InprocServer32 path.
                        Case 2, 3
                            ErrMsg = "Component " & DepList(i).ID & " not registered (" & ProgIDResult & ")."
                            bMissing = True

                    End Select
            End Select

            If bMissing Then
                ' Update is missing or an older version

                PackageVersion = ClientFilesPath & DepList(i).Source

                Select Case DepList(i).Operation
                    Case OperationType.otCopyFile
                        ' The copy target is recomputed from Destination, so for a registered DLL
                        ' the file goes to the configured folder, not to the path found in the
                        ' registry.
                        DestinationFile = ExpandPath(DepList(i).Destination & "\" & Common.Basename(DepList(i).Source))

                        Call ErrorLog.MsgLog(Application, ErrMsg & " Copying from " & PackageVersion, Nothing, "")

                        ' Or accumulates the flag, so one deferred copy keeps the overall result
                        ' True.
                        bReboot = bReboot Or LockedFileCopy(PackageVersion, DestinationFile)
                        ' Registering right after the copy updates the COM registration to point
                        ' at the new location.
                        If (DepList(i).Type = DependencyType.dtRegisteredDLL) Then
                            RegisterDLL(DestinationFile)
                        End If
                    Case OperationType.otRunEXE
                        Call ErrorLog.MsgLog(Application, ErrMsg & " Running " & PackageVersion, Nothing, "")

                        ' Runs the packaged executable hidden and waits for it to finish before
                        ' moving to the next dependency.
                        Shell(PackageVersion, vbHide, True)
                End Select
            End If
        Next i
        Return bReboot
    End Function

    ''' <summary>
    ''' Substitutes the three directory tokens. For example, "%WINSYS%\x.dll" becomes the system
    ''' directory followed by "\x.dll", and any other text passes through unchanged.
    ''' </summary>
    Public Shared Function ExpandPath(ByVal InPath As String) As String
        Static WinDir As String
        Static WinSysDir As String
        Static CommonFilesDir As String
        Dim Temp As Integer
        Dim Scratch As String

        ' The directories are resolved only on the first call, when WinDir is still empty, and
        ' then kept in Static locals.
        If WinDir = "" Then

            ' Get windows directory
            WinDir = Space(261)
            Temp = GetWindowsDirectory(WinDir, 261)
            ' The API returns the number of characters written, so Left drops the unused padding.
            WinDir = Left(WinDir, Temp)

            ' Get windows system directory
            WinSysDir = Space(261)
            Temp = GetSystemDirectory(WinSysDir, 261)
            WinSysDir = Left(WinSysDir, Temp)

            ' Get common files directory
            CommonFilesDir = SystemFolders.GetSystemFolderPath(SystemFolders.CSIDL_VALUES.CSIDL_PROGRAM_FILES_COMMON, SystemFolders.SHGFP_TYPE_VALUES.SHGFP_TYPE_CURRENT)
        End If

        ' Replace substitution strings
        Scratch = Replace(InPath, "%WINDIR%", WinDir)
        Scratch = Replace(Scratch, "%WINSYS%", WinSysDir)
        Scratch = Replace(Scratch, "%COMMONFILES%", CommonFilesDir)

        ExpandPath = Scratch

    End Function

    Private Shared Sub RegisterDLL(ByVal DLLPath As String)
        Call DLLRegister.DllRegisterServer(DLLPath)
    End Sub

    ''' <summary>
    ''' Same as the three-argument overload, without returning the DLL path.
    ''' </summary>
    Public Shared Function GetVersionByProgID(ByVal ProgID As String, ByRef Version As System.Version) As Integer
        Return GetVersionByProgID(ProgID, Version, Nothing)
    End Function

    ''' <summary>
    ''' Returns 0 on success, 1 when version info is unreadable, 2 when there is no InprocServer32
    ''' path, and 3 when the ProgID has no CLSID.
    ''' </summary>
    Public Shared Function GetVersionByProgID(ByVal ProgID As String, ByRef Version As System.Version, ByRef Path As String) As Integer
        Dim CLSID As String = ""

        Using GuidKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ProgID & "\CLSID", False)
            If Not GuidKey Is Nothing Then CLSID = GuidKey.GetValue("", "")
        End Using

        If CLSID <> "" Then
            Return GetVersionByCLSID(CLSID, Version, Path)
        Else
            Return 3
        End If
    End Function

    Public Shared Function GetVersionByCLSID(ByVal CLSID As String, ByRef Version As System.Version) As Integer
        Return GetVersionByCLSID(CLSID, Version, Nothing)
    End Function

    Public Shared Function GetVersionByCLSID(ByVal CLSID As String, ByRef Version As System.Version, ByRef Path As String) As Integer
        Dim FilePath As String = ""
        ' A 64-bit process, where UIntPtr.Size is 8, reads under Wow6432Node so that 32-bit COM
        ' registrations are found.
        Using DllKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(If(UIntPtr.Size = 4, "", "Wow6432Node\") & "CLSID\" & CLSID & "\InprocServer32", False)
            If Not DllKey Is Nothing Then
                FilePath = DllKey.GetValue("", "")
            End If
        End Using
        If FilePath <> "" Then
            ' Path is assigned only when a file path was found, so on result 2 or 3 the caller's
            ' variable is untouched.
            Path = FilePath
            Return GetVersionByPath(FilePath, Version)
        Else
            Return 2
        End If
    End Function

    ''' <summary>
    ''' Returns 1 when FileVersionInfo throws, for example on a missing file; Version is then left
    ''' unchanged.
    ''' </summary>
    Public Shared Function GetVersionByPath(ByVal PathName As String, ByRef Version As System.Version) As Integer
        Dim FVI As FileVersionInfo
        Try
            FVI = FileVersionInfo.GetVersionInfo(PathName)
        Catch ex As Exception
            Return 1
        End Try

        ' Builds the version from the four numeric file-version parts rather than from the version
        ' string.
        Version = New System.Version(FVI.FileMajorPart, FVI.FileMinorPart, FVI.FileBuildPart, FVI.FilePrivatePart)

        Return 0
    End Function


    ''' <summary>
    ''' Returns False when the direct copy succeeded and True when the replacement was staged and
    ''' scheduled for the next boot.
    ''' </summary>
    Private Shared Function LockedFileCopy(ByVal src As String, ByVal dest As String) As Boolean

        Dim i As Integer
        Dim sTempBase As String
        Dim sTempFile As String
        Dim p As Integer

        ' Clears the read-only attribute first, so an existing protected file does not block the
        ' overwrite.
        If Common.FileExists(dest) Then
            SetAttr(dest, GetAttr(dest) And (Not vbReadOnly))
        End If


        ' Errors are suppressed for the direct copy only. The next lines test Err to tell success
        ' from a locked or failed copy.
        On Error Resume Next

        FileCopy(src, dest)

        If Err.Number = 0 Then
            Return False
        End If

        ' Restores normal error raising before the staging steps.
        On Error GoTo 0

        ' Cuts at the last dot. For example, "C:\dir\a.dll" gives the base "C:\dir\a.", so the
        ' candidates are "C:\dir\a.000", "C:\dir\a.001" and so on.
        p = InStrRev(dest, ".")
        If p > 0 Then
            sTempBase = Left(dest, p)
        Else
            sTempBase = dest
        End If

        ' The counter starts at 0 and advances until a name is found that does not exist, or the
        ' limit is passed.
        Do
            sTempFile = sTempBase & Format(i, "000")
            i = i + 1
        Loop While Common.FileExists(sTempFile) And i <= 1000

        If i > 1000 Then
            Call Err.Raise(-2147220963, "VersionCheck.LockedFileCopy", "Could not create temporary file for " & dest)
        End If

        FileCopy(src, sTempFile)

        ' MoveFileEx returns 0 on failure. On success the staged copy replaces the locked file
        ' when Windows next boots.
        If 0 = MoveFileEx(sTempFile, dest, MOVEFILE_DELAY_UNTIL_REBOOT) Then
            Call Err.Raise(-2147220964, "VersionCheck.LockedFileCopy", "Error " & Err.LastDllError & " moving " & sTempFile & " to " & dest)
        End If

        Return True

    End Function

End Class
End Namespace
