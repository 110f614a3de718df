' Tracks concurrent licensed sessions through a shared lock file in the data path's License
' folder. Each session holds a one-byte lock at the offset equal to its user number, within the
' first MAX_USERS bytes, and writes its logon, company, machine and logon time into a fixed record
' after those bytes. Open takes the first free byte below the authorized user count and must be
' paired with Close, which drops the lock. GetUserList finds active sessions by testing which
' bytes cannot be locked and reading their records. File calls go to kernel32 where it loads, and
' otherwise to a FileStream emulation that keeps the same handle and lock rules.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Friend Class UserLicense

  ''' <summary>
  ''' Zero, passed for the unused security, template and high-offset arguments as well as for moves
  ''' from the start of the file.
  ''' </summary>
  Private Const FILE_BEGIN As Integer = 0

  ''' <summary>
  ''' Win32 access, share, creation and attribute values. The portable path reads only OPEN_ALWAYS,
  ''' the attribute bits and INVALID_HANDLE_VALUE.
  ''' </summary>
  Private Const GENERIC_READ As Integer = &H80000000
  Private Const GENERIC_WRITE As Integer = &H40000000
  Private Const FILE_SHARE_READ As Integer = &H1
  Private Const FILE_SHARE_WRITE As Integer = &H2
  Private Const OPEN_EXISTING As Integer = 3
  Private Const OPEN_ALWAYS As Integer = 4
  Private Const FILE_ATTRIBUTE_HIDDEN As Integer = &H2
  Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
  Private Const INVALID_HANDLE_VALUE As Integer = -&H1

  ''' <summary>
  ''' Field widths of the space-padded text part of a record: logon in characters 1-8, company in
  ''' 9-23 and machine in 24-38.
  ''' </summary>
  Private Const NAME_LEN As Integer = 8
  Private Const COMPANY_LEN As Integer = 15
  Private Const COMPUTER_LEN As Integer = 15
  Private Const LOGON_INFO_LEN As Integer = NAME_LEN + COMPANY_LEN + COMPUTER_LEN

  ''' <summary>
  ''' Each record is 46 bytes: the 38 text bytes followed by an 8-byte Double holding the logon
  ''' time.
  ''' </summary>
  Private Const RECORD_LEN As Integer = 8 + LOGON_INFO_LEN
  ''' <summary>
  ''' Serves both as the number of lock bytes and as the size of the lock area. Record n therefore
  ''' starts at 500 + n * 46; for example, user 3 starts at byte 638.
  ''' </summary>
  Private Const MAX_USERS As Integer = 500

  ''' <summary>
  ''' Handle opened by Open and released by Close.
  ''' </summary>
  Private hFile As Long
  Private User As UserInfo = New UserInfo

  Private Declare Function Win32SetFileAttributes Lib "kernel32" Alias "SetFileAttributesA" (ByVal lpFileName As String, ByVal dwFileAttributes As Integer) As Integer
  Private Declare Function Win32CreateFile Lib "kernel32" Alias "CreateFileA" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
  Private Declare Function Win32LockFile Lib "kernel32" Alias "LockFile" (ByVal hFile As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwFileOffsetHigh As Integer, ByVal nNumberOfBytesToLockLow As Integer, ByVal nNumberOfBytesToLockHigh As Integer) As Integer
  Private Declare Function Win32UnlockFile Lib "kernel32" Alias "UnlockFile" (ByVal hFile As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwFileOffsetHigh As Integer, ByVal nNumberOfBytesToUnlockLow As Integer, ByVal nNumberOfBytesToUnlockHigh As Integer) As Integer
  Private Declare Function Win32CloseHandle Lib "kernel32" Alias "CloseHandle" (ByVal hObject As Integer) As Integer
  Private Declare Function Win32GetLastError Lib "kernel32" Alias "GetLastError" () As Integer
  Private Declare Function Win32SetFilePointer Lib "kernel32" Alias "SetFilePointer" (ByVal hFile As Integer, ByVal lDistanceToMove As Integer, ByVal lpDistanceToMoveHigh As Integer, ByVal dwMoveMethod As Integer) As Integer
  Private Declare Function Win32SetEndOfFile Lib "kernel32" Alias "SetEndOfFile" (ByVal hFile As Integer) As Integer

  Private Declare Function Win32ReadFile Lib "kernel32" Alias "ReadFile" (ByVal hFile As Integer, ByVal lpBuffer As String, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
  Private Declare Function Win32ReadFileDouble Lib "kernel32" Alias "ReadFile" (ByVal hFile As Integer, ByRef lpBuffer As Double, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
  Private Declare Function Win32WriteFile Lib "kernel32" Alias "WriteFile" (ByVal hFile As Integer, ByVal lpBuffer As String, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
  Private Declare Function Win32WriteFileDouble Lib "kernel32" Alias "WriteFile" (ByVal hFile As Integer, ByRef lpBuffer As Double, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer

  ' Where kernel32 cannot be loaded (Mono off Windows), the same calls are made on one shared
  ' FileStream per lock file: FileStream.Lock holds a byte against other processes, and the table
  ' Locked holds it against the other handles of this process, as LockFile does.
  Private Shared ReadOnly Portable As Boolean = Not Win32Available()
  Private Shared ReadOnly OpenFiles As New Dictionary(Of Integer, PortableFile)
  Private Shared ReadOnly Locked As New Dictionary(Of String, Integer)
  Private Shared NextHandle As Integer
  Private Shared LastError As Integer
  Private Shared ReadOnly Ansi As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

  Private Class PortableFile
    Public Path As String
    Public Stream As IO.FileStream
    Public Position As Long
  End Class

  ''' <summary>
  ''' Declare functions bind on first call, so a call to GetLastError shows whether kernel32 can be
  ''' reached at all.
  ''' </summary>
  Private Shared Function Win32Available() As Boolean
    Try
      Win32GetLastError()
      Return True
    Catch ex As DllNotFoundException
      Return False
    Catch ex As EntryPointNotFoundException
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Keys on the full path and the low offset only, because every caller locks single bytes below
  ''' 2^31.
  ''' </summary>
  Private Shared Function LockKey(ByVal F As PortableFile, ByVal Offset As Integer) As String
    Return F.Path & "|" & Offset
  End Function

  ''' <summary>
  ''' Attribute values are cast directly, which works because Hidden (2) and Normal (128) share
  ''' their bit values in IO.FileAttributes.
  ''' </summary>
  Private Shared Function SetFileAttributes(ByVal lpFileName As String, ByVal dwFileAttributes As Integer) As Integer
    If Not Portable Then Return Win32SetFileAttributes(lpFileName, dwFileAttributes)
    If Not IO.File.Exists(lpFileName) Then Return 0
    IO.File.SetAttributes(lpFileName, CType(dwFileAttributes, IO.FileAttributes))
    Return 1
  End Function

  Private Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As Integer, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As Integer) As Integer
    If Not Portable Then Return Win32CreateFile(lpFileName, dwDesiredAccess, dwShareMode, lpSecurityAttributes, dwCreationDisposition, dwFlagsAndAttributes, hTemplateFile)
    SyncLock OpenFiles
      ' Handles start at 1 and only grow, so a closed number is never handed out again.
      Dim F As New PortableFile With {.Path = IO.Path.GetFullPath(lpFileName)}
      ' A process holds one descriptor per file, for closing any descriptor of a file drops all
      ' of the process's locks on it.
      For Each Other In OpenFiles.Values
        If String.Equals(Other.Path, F.Path, StringComparison.OrdinalIgnoreCase) Then F.Stream = Other.Stream
      Next
      Try
        ' OPEN_ALWAYS maps to OpenOrCreate, and any other disposition maps to Open, which fails on
        ' a missing file.
        If F.Stream Is Nothing Then F.Stream = New IO.FileStream(F.Path, If(dwCreationDisposition = OPEN_ALWAYS, IO.FileMode.OpenOrCreate, IO.FileMode.Open), IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
      Catch ex As Exception
        ' Keeps the low 16 bits of the exception's HRESULT; for errors mapped from Win32, those
        ' bits are the Win32 error code that GetLastError reports.
        LastError = Runtime.InteropServices.Marshal.GetHRForException(ex) And &HFFFF
        Return INVALID_HANDLE_VALUE
      End Try
      NextHandle += 1
      OpenFiles(NextHandle) = F
      Return NextHandle
    End SyncLock
  End Function

  Private Shared Function LockFile(ByVal hFile As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwFileOffsetHigh As Integer, ByVal nNumberOfBytesToLockLow As Integer, ByVal nNumberOfBytesToLockHigh As Integer) As Integer
    If Not Portable Then Return Win32LockFile(hFile, dwFileOffsetLow, dwFileOffsetHigh, nNumberOfBytesToLockLow, nNumberOfBytesToLockHigh)
    SyncLock OpenFiles
      Dim F = OpenFiles(hFile)
      ' Set before both failure paths so that either one reports a lock violation; on success the
      ' value is simply left stale.
      LastError = 33 ' ERROR_LOCK_VIOLATION
      If Locked.ContainsKey(LockKey(F, dwFileOffsetLow)) Then Return 0
      Try
        ' Locks nNumberOfBytesToLockLow bytes at the low offset. The high offset and high count
        ' are not used.
        F.Stream.Lock(dwFileOffsetLow, nNumberOfBytesToLockLow)
      Catch ex As IO.IOException
        Return 0
      End Try
      Locked(LockKey(F, dwFileOffsetLow)) = hFile
      Return 1
    End SyncLock
  End Function

  Private Shared Function UnlockFile(ByVal hFile As Integer, ByVal dwFileOffsetLow As Integer, ByVal dwFileOffsetHigh As Integer, ByVal nNumberOfBytesToUnlockLow As Integer, ByVal nNumberOfBytesToUnlockHigh As Integer) As Integer
    If Not Portable Then Return Win32UnlockFile(hFile, dwFileOffsetLow, dwFileOffsetHigh, nNumberOfBytesToUnlockLow, nNumberOfBytesToUnlockHigh)
    SyncLock OpenFiles
      Dim F = OpenFiles(hFile)
      Dim Holder As Integer
      ' Only the handle that took the lock can release it; any other handle gets 0 and the lock
      ' stays.
      If Not Locked.TryGetValue(LockKey(F, dwFileOffsetLow), Holder) OrElse Holder <> hFile Then Return 0
      Locked.Remove(LockKey(F, dwFileOffsetLow))
      F.Stream.Unlock(dwFileOffsetLow, nNumberOfBytesToUnlockLow)
      Return 1
    End SyncLock
  End Function

  Private Shared Function CloseHandle(ByVal hObject As Integer) As Integer
    If Not Portable Then Return Win32CloseHandle(hObject)
    SyncLock OpenFiles
      Dim F = OpenFiles(hObject)
      ' Closing a handle releases the locks it holds.
      For Each Key In Locked.Where(Function(L) L.Value = hObject).Select(Function(L) L.Key).ToList
        ' Recovers the offset from the text after the last "|" in the key; for example,
        ' "C:\...\Acctivate.lck|4" unlocks byte 4.
        UnlockFile(hObject, CInt(Key.Substring(Key.LastIndexOf("|"c) + 1)), 0, 1, 0)
      Next
      OpenFiles.Remove(hObject)
      ' The stream is shared by every handle on the same path, so it is disposed only once no
      ' remaining handle uses it.
      If Not OpenFiles.Values.Any(Function(Other) Other.Stream Is F.Stream) Then F.Stream.Dispose()
      Return 1
    End SyncLock
  End Function

  Private Shared Function GetLastError() As Integer
    If Not Portable Then Return Win32GetLastError()
    Return LastError
  End Function

  Private Shared Function SetFilePointer(ByVal hFile As Integer, ByVal lDistanceToMove As Integer, ByVal lpDistanceToMoveHigh As Integer, ByVal dwMoveMethod As Integer) As Integer
    If Not Portable Then Return Win32SetFilePointer(hFile, lDistanceToMove, lpDistanceToMoveHigh, dwMoveMethod)
    ' Stores a per-handle position measured from the start of the file, ignoring the high part and
    ' the move method. The new position is returned, so -1 cannot come back here.
    OpenFiles(hFile).Position = lDistanceToMove
    Return lDistanceToMove
  End Function

  Private Shared Function SetEndOfFile(ByVal hFile As Integer) As Integer
    If Not Portable Then Return Win32SetEndOfFile(hFile)
    ' Truncates or extends the file to this handle's position; Open uses this to size the file to
    ' 500 + 500 * 46 = 23,500 bytes.
    OpenFiles(hFile).Stream.SetLength(OpenFiles(hFile).Position)
    Return 1
  End Function

  Private Shared Function ReadFile(ByVal hFile As Integer, ByRef lpBuffer As String, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
    If Not Portable Then Return Win32ReadFile(hFile, lpBuffer, nNumberOfBytesToRead, lpNumberOfBytesRead, lpOverlapped)
    ' Returns 1 even at end of file; only lpNumberOfBytesRead shows a short read.
    Dim Bytes = PortableRead(hFile, nNumberOfBytesToRead, lpNumberOfBytesRead)
    ' Code page 28591 maps each byte to one character and back, so string lengths and byte counts
    ' stay equal.
    lpBuffer = Ansi.GetString(Bytes, 0, lpNumberOfBytesRead)
    Return 1
  End Function

  Private Shared Function ReadFileDouble(ByVal hFile As Integer, ByRef lpBuffer As Double, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As Integer) As Integer
    If Not Portable Then Return Win32ReadFileDouble(hFile, lpBuffer, nNumberOfBytesToRead, lpNumberOfBytesRead, lpOverlapped)
    ' The array starts zeroed, so a read shorter than 8 bytes leaves the missing bytes as zero in
    ' the Double.
    Dim Bytes = PortableRead(hFile, nNumberOfBytesToRead, lpNumberOfBytesRead)
    lpBuffer = BitConverter.ToDouble(Bytes, 0)
    Return 1
  End Function

  Private Shared Function PortableRead(ByVal hFile As Integer, ByVal Count As Integer, ByRef Read As Integer) As Byte()
    Dim F = OpenFiles(hFile)
    Dim Bytes(Count - 1) As Byte
    ' Every handle on a file shares one stream, so the stream is moved to this handle's own
    ' position before each transfer.
    F.Stream.Position = F.Position
    Read = F.Stream.Read(Bytes, 0, Count)
    F.Position += Read
    Return Bytes
  End Function

  Private Shared Function WriteFile(ByVal hFile As Integer, ByVal lpBuffer As String, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
    If Not Portable Then Return Win32WriteFile(hFile, lpBuffer, nNumberOfBytesToWrite, lpNumberOfBytesWritten, lpOverlapped)
    Return PortableWrite(hFile, Ansi.GetBytes(lpBuffer), nNumberOfBytesToWrite, lpNumberOfBytesWritten)
  End Function

  Private Shared Function WriteFileDouble(ByVal hFile As Integer, ByRef lpBuffer As Double, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As Integer) As Integer
    If Not Portable Then Return Win32WriteFileDouble(hFile, lpBuffer, nNumberOfBytesToWrite, lpNumberOfBytesWritten, lpOverlapped)
    Return PortableWrite(hFile, BitConverter.GetBytes(lpBuffer), nNumberOfBytesToWrite, lpNumberOfBytesWritten)
  End Function

  Private Shared Function PortableWrite(ByVal hFile As Integer, ByVal Bytes As Byte(), ByVal Count As Integer, ByRef Written As Integer) As Integer
    Dim F = OpenFiles(hFile)
    F.Stream.Position = F.Position
    F.Stream.Write(Bytes, 0, Count)
    ' Flushed so that other processes reading the lock file see the record at once.
    F.Stream.Flush()
    F.Position += Count
    ' Reports Count as written; a failed write surfaces as an exception, not as a zero result.
    Written = Count
    Return 1
  End Function

  Public Event Closed(ByVal Sender As Object)

  ''' <summary>
  ''' UserNumber -1 marks a session that holds no slot; Close relies on this to do nothing.
  ''' </summary>
  Class UserInfo
    Implements IUserInfo

    Public Licensed As Boolean
    Public CompanyID As String
    Public LogonID As String
    Public MachineName As String
    Public LogonTime As Date
    Public UserNumber As Integer = -1

    Private ReadOnly Property CompanyID1 As String Implements IUserInfo.CompanyID
      Get
        Return CompanyID
      End Get
    End Property

    Private ReadOnly Property Licensed1 As Boolean Implements IUserInfo.Licensed
      Get
        Return Licensed
      End Get
    End Property

    Private ReadOnly Property LogonID1 As String Implements IUserInfo.LogonID
      Get
        Return LogonID
      End Get
    End Property

    Private ReadOnly Property LogonTime1 As Date Implements IUserInfo.LogonTime
      Get
        Return LogonTime
      End Get
    End Property

    Private ReadOnly Property MachineName1 As String Implements IUserInfo.MachineName
      Get
        Return MachineName
      End Get
    End Property

    Private ReadOnly Property UserNumber1 As Integer Implements IUserInfo.UserNumber
      Get
        Return UserNumber
      End Get
    End Property

  End Class


  Public Sub Open(ByVal Application As Application, ByVal CompanyID As String, ByVal LogonID As String)
    ' Uses GetComputerName's result as the machine name.
    Call Open(Application, CompanyID, LogonID, GetComputerName)
  End Sub

  ''' <summary>
  ''' Order matters: the file is created and sized before any byte is locked, and the record is
  ''' written only after a lock is won. Each failure after the file is opened throws an
  ''' ACCTivateLicenseException carrying the Win32 error code.
  ''' </summary>
  Public Sub Open(ByVal Application As Application, ByVal CompanyID As String, ByVal LogonID As String, ByVal MachineName As String)

    Dim lpFileName As String
    Dim lpBuffer As String
    Dim lpBufferDouble As Double

    Dim UI As UserInfo = New UserInfo
    Dim Result As Long
    Dim lpNumberOfBytesWritten As Long
    Dim Position As Integer

    If UI.UserNumber <> -1 Then
      Throw New ACCTivateUserLicenseException("User license object is already open", -1610612736)
    End If
    UI.CompanyID = CompanyID
    UI.LogonID = LogonID
    UI.MachineName = MachineName
    lpFileName = Application.Configuration.ACCTivateDataPath & "\License\Acctivate.lck"
    ' The result is ignored, so a missing file on first use does not stop Open; CreateFile then
    ' creates it.
    Result = SetFileAttributes(lpFileName, FILE_ATTRIBUTE_HIDDEN)
    hFile = CreateFile(lpFileName, GENERIC_WRITE Or GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, FILE_BEGIN, OPEN_ALWAYS, FILE_ATTRIBUTE_HIDDEN, FILE_BEGIN)
    If hFile = INVALID_HANDLE_VALUE Then
      Result = GetLastError()
      Throw New ACCTivateLicenseException(Result, Result)
    End If

    ' Seeks to the end of the record area so that SetEndOfFile fixes the file at its full size
    ' before any record is written.
    If SetFilePointer(hFile, MAX_USERS + MAX_USERS * RECORD_LEN, FILE_BEGIN, FILE_BEGIN) = -1 Then
      Result = GetLastError()
      Me.Close()
      Throw New ACCTivateLicenseException(Result, Result)
    End If

    If SetEndOfFile(hFile) = 0 Then
      Result = GetLastError()
      Me.Close()
      Throw New ACCTivateLicenseException(Result, Result)
    End If

    lpBuffer = Space(LOGON_INFO_LEN)
    ' Each field is padded with spaces and then cut to its width; for example, LogonID "bob"
    ' becomes "bob" plus five spaces, and a 10-character logon loses its last 2 characters.
    lpBuffer = Left(LogonID & Space(NAME_LEN), NAME_LEN) & Left(CompanyID & Space(COMPANY_LEN), COMPANY_LEN) & Left(MachineName & Space(COMPUTER_LEN), COMPUTER_LEN)

    ' The first byte that locks becomes this session's user number. Bytes held by other sessions,
    ' including others in this process, fail and are skipped.
    For Position = 0 To Application.GetMaxAuthorizedUsers - 1
      Result = LockFile(hFile, Position, 0, 1, 0)
      If Result <> 0 Then
        Exit For ' Lock a byte that represents the user session
      End If
    Next

    ' When no lock succeeds, the For loop leaves Position one past the last value; with 5
    ' authorized users, bytes 0-4 fail and Position ends at 5.
    If Position = Application.GetMaxAuthorizedUsers Then
      Throw New ACCTivateMaxUserLimitReachedException("The maximum number of licensed users are currently active.  Please try again later.")
    End If

    UI.UserNumber = Position

    If SetFilePointer(hFile, MAX_USERS + UI.UserNumber * RECORD_LEN, FILE_BEGIN, FILE_BEGIN) = -1 Then
      Result = GetLastError()
      Me.Close()
      Throw New ACCTivateLicenseException(Result, Result)
    End If

    Result = WriteFile(hFile, lpBuffer, LOGON_INFO_LEN, lpNumberOfBytesWritten, 0)
    UI.LogonTime = Now
    ' Logon time is stored as days since 1900-01-01, with the fraction giving the time of day. For
    ' example, 1900-01-02 06:00 is 108,000 seconds, so the stored value is 1.25.
    lpBufferDouble = DateDiff(DateInterval.Second, New DateTime(1900, 1, 1), UI.LogonTime) / (60 * 60 * 24)
    Result = WriteFileDouble(hFile, lpBufferDouble, 8, lpNumberOfBytesWritten, 0)
    UI.Licensed = True
    Me.User = UI

  End Sub

  ''' <summary>
  ''' Does nothing unless a slot is held. Closing the handle also releases any lock it still holds.
  ''' </summary>
  Public Sub Close()
    If Me.User.UserNumber < 0 Then Exit Sub
    UnlockFile(hFile, Me.User.UserNumber, 0, 1, 0)
    CloseHandle(hFile)
    ' Raised before User is reset, so handlers can still read this session's details through the
    ' getters.
    RaiseEvent Closed(Me)
    Me.User = New UserInfo
  End Sub

  ''' <summary>
  ''' Adds one row per active session: logon, then company, machine and logon time as HH:mm.
  ''' Begin/EndUpdate keep the list from redrawing on each added item.
  ''' </summary>
  Public Shared Sub ShowUsers(ByVal Application As Application, ByRef List As System.Windows.Forms.ListView)
    Dim I As Integer
    Dim L = GetUserList(Application)
    List.BeginUpdate()
    List.Clear()
    Dim Temp As System.Windows.Forms.ListViewItem

    For I = 0 To UBound(L)
      Temp = New System.Windows.Forms.ListViewItem(L(I).LogonID)
      Temp.SubItems.Add(L(I).CompanyID)
      Temp.SubItems.Add(L(I).MachineName)
      Temp.SubItems.Add(Format(L(I).LogonTime, "HH:mm"))
      List.Items.Add(Temp)
    Next I

    List.EndUpdate()
  End Sub

  ''' <summary>
  ''' Scans all 500 lock bytes, not only the authorized count. A lock that this handle can take
  ''' marks a free slot; a lock that fails marks an active session, including the caller's own,
  ''' whose record is then read.
  ''' </summary>
  Public Shared Function GetUserList(ByVal Application As Application) As UserInfo()
    Dim lpFileName As String
    Dim lpBuffer As String
    Dim lpBufferDouble As Double

    Dim F As Long
    Dim User() As UserInfo
    ' Sized with room for every slot, then trimmed to the number of active sessions found.
    ReDim User(MAX_USERS) ' Maximum number of user constant
    Dim Logon As Date
    Dim Handle As Long
    Dim I As Integer
    Dim Position As Integer

    lpFileName = Application.Configuration.ACCTivateDataPath & "\License\Acctivate.lck"

    ' Opened with OPEN_EXISTING, so a missing lock file yields an empty array instead of being
    ' created.
    Handle = CreateFile(lpFileName, GENERIC_READ, FILE_SHARE_READ Or FILE_SHARE_WRITE, FILE_BEGIN, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, FILE_BEGIN)
    If Handle = INVALID_HANDLE_VALUE Then
      ReDim Preserve User(-1) ' File can not be found so return empty set
      Return User
    End If
    For Position = 0 To MAX_USERS - 1
      If LockFile(Handle, Position, FILE_BEGIN, 1, FILE_BEGIN) <> 0 Then
        ' The trial lock is released straight away so that it never blocks a session that is
        ' trying to open.
        UnlockFile(Handle, Position, FILE_BEGIN, 1, FILE_BEGIN) ' Check for an active user(session) and unlock(ignore possible error message)
      Else
        SetFilePointer(Handle, MAX_USERS + Position * RECORD_LEN, FILE_BEGIN, FILE_BEGIN)
        lpBuffer = Space(LOGON_INFO_LEN)
        ReadFile(Handle, lpBuffer, LOGON_INFO_LEN, F, 0)
        ReadFileDouble(Handle, lpBufferDouble, 8, F, 0)
        ' Reverses the encoding used in Open: days since 1900-01-01 times 86,400 gives the seconds
        ' to add.
        Logon = #1/1/1900#.AddSeconds(lpBufferDouble * 60 * 60 * 24)
        User(I) = New UserInfo
        User(I).LogonID = Trim(Left(lpBuffer, NAME_LEN))
        User(I).CompanyID = Trim(Mid(lpBuffer, NAME_LEN + 1, COMPANY_LEN))
        ' Takes everything from character 24 on, which is the 15-character machine field.
        User(I).MachineName = Trim(Mid(lpBuffer, NAME_LEN + COMPANY_LEN + 1))
        User(I).LogonTime = Logon
        I = I + 1
      End If
    Next Position
    CloseHandle(Handle)
    ReDim Preserve User(I - 1)
    Return User
  End Function

  Public Shared Function GetUserCount(ByVal Application As Application) As Integer
    ' An empty list has an upper bound of -1, so the count is 0.
    Return UBound(GetUserList(Application)) + 1
  End Function

  ''' <summary>
  ''' These getters return the current session's values; after Close they return the defaults of a
  ''' fresh UserInfo: Nothing, False and Date.MinValue.
  ''' </summary>
  Public Function GetCompanyID() As String
    Return User.CompanyID
  End Function

  Public Function GetLogonID() As String
    Return User.LogonID
  End Function

  Public Function GetMachineName() As String
    Return User.MachineName
  End Function

  Public Function GetLogonTime() As Date
    Return User.LogonTime
  End Function

  Public Function IsLicensed() As Boolean
    Return User.Licensed
  End Function

End Class
End Namespace
