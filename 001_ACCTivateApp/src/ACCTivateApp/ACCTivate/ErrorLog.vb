Imports System.IO
Imports System.Text

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' The shared error log. Each entry is appended to one file a day in the log directory (or a
''' subdirectory of it), headed by the time and the fields of the LogHeader that are known.
''' </summary>
Public Module ErrorLog

    ''' <summary>
    ''' Who and where an entry comes from. The configuration fills the paths and names, the
    ''' application adds the licence, the user adds the company and logon.
    ''' </summary>
    Public Class LogHeader
        Public ApplicationName As String = ""
        Public ApplicationVersion As String = ""
        Public ACCTivatePath As String = ""
        Public LogDirectory As String = ""
        Public MachineName As String = ""
        Public WindowsUser As String = ""
        Public CurrentUsers As Integer
        Public LicensedUsers As Integer
        Public LicensedTo As String = ""
        Public ACCTivateSupportID As String = ""
        Public LicOptionsText As String = ""
        Public LicOptions As String = ""
        Public SqlVersion As String = ""
        Public DBVersion As String = ""
        Public CompanyID As String = ""
        Public CountryEdition As String = ""
        Public LogonID As String = ""

        Friend Function Format() As String
            Dim SB As New StringBuilder()
            Dim Add = Sub(Name As String, Value As String)
                          If Value <> "" Then SB.Append(Name).Append("=").Append(Value).Append("; ")
                      End Sub
            Add("Application", Trim(ApplicationName & " " & ApplicationVersion))
            Add("Path", ACCTivatePath)
            Add("Machine", MachineName)
            Add("WindowsUser", WindowsUser)
            Add("Company", CompanyID)
            Add("Logon", LogonID)
            Add("Edition", CountryEdition)
            Add("SQL", SqlVersion)
            Add("DB", DBVersion)
            Add("LicensedTo", LicensedTo)
            Add("SupportID", ACCTivateSupportID)
            Add("Options", LicOptionsText)
            If LicensedUsers <> 0 OrElse CurrentUsers <> 0 Then Add("Users", CurrentUsers & "/" & LicensedUsers)
            Return SB.ToString().TrimEnd()
        End Function
    End Class

    Private ReadOnly LogLock As New Object
    ''' <summary>
    ''' The log directory of the newest configuration; entries without a header go there.
    ''' </summary>
    Friend DefaultLogDirectory As String = ""

    Public Function LogFilename() As String
        Return "ErrorLog_" & Date.Today.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & ".log"
    End Function

    Public Function LogFilepath(ByVal LogDirectory As String, ByVal Subdirectory As String, ByVal Filename As String) As String
        If Subdirectory <> "" Then LogDirectory = Path.Combine(LogDirectory, Subdirectory)
        Return Path.Combine(LogDirectory, Filename)
    End Function

    Public Sub MsgLog(ByVal Message As String, Optional ByVal Ex As Exception = Nothing, Optional ByVal Subdirectory As String = "")
        Dim Header As New LogHeader
        Header.LogDirectory = DefaultLogDirectory
        MsgLog(Header, Message, Ex, Subdirectory)
    End Sub

    Public Sub MsgLog(ByVal LogState As ILogHeader, ByVal Message As String, Optional ByVal Ex As Exception = Nothing, Optional ByVal Subdirectory As String = "")
        Dim Header As LogHeader = Nothing
        Try
            If LogState IsNot Nothing Then Header = LogState.LogHeader
        Catch HeaderEx As Exception
            ' A header that cannot be read must not stop the entry itself.
            Message &= " (log header unavailable: " & HeaderEx.Message & ")"
        End Try
        If Header Is Nothing Then
            Header = New LogHeader
            Header.LogDirectory = DefaultLogDirectory
        End If
        MsgLog(Header, Message, Ex, Subdirectory)
    End Sub

    Public Sub MsgLog(ByVal Header As LogHeader, ByVal Message As String, Optional ByVal Ex As Exception = Nothing, Optional ByVal Subdirectory As String = "")
        Dim Directory As String = If(Header.LogDirectory <> "", Header.LogDirectory, If(DefaultLogDirectory <> "", DefaultLogDirectory, Path.GetTempPath()))
        Dim Entry As New StringBuilder()
        Entry.Append(Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
        Dim HeaderText As String = Header.Format()
        If HeaderText <> "" Then Entry.Append(" ").Append(HeaderText)
        Entry.AppendLine()
        If Message <> "" Then Entry.AppendLine(Message)
        If Ex IsNot Nothing Then Entry.AppendLine(Ex.ToString())
        Entry.AppendLine()
        Try
            Dim Filepath As String = LogFilepath(Directory, Subdirectory, LogFilename())
            SyncLock LogLock
                IO.Directory.CreateDirectory(Path.GetDirectoryName(Filepath))
                File.AppendAllText(Filepath, Entry.ToString())
            End SyncLock
        Catch WriteEx As Exception
            ' Logging never throws into the caller; the entry goes to the debug output instead.
            Debug.WriteLine(Entry.ToString() & "(could not write log: " & WriteEx.Message & ")")
        End Try
    End Sub

End Module

End Namespace
