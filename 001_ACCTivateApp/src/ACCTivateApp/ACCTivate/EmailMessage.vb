' Reads an email saved as a structured-storage MSG file into read-only fields, and sends email
' over SMTP from a message the host builds. OutlookMessage opens the file's root storage through
' ole32 and checks the message class. It then copies the fixed-size property block and pulls each
' field from its own named stream or from that block. Every value is read during the open call, so
' the properties afterwards just return stored fields. EmailMessage collects sender, subject,
' text, importance, recipients and attachment paths, and SMTP.Send maps them onto a
' System.Net.Mail MailMessage handed to an SmtpClientEx, while SequenceGenerator independently
' yields column-style labels.
Imports System.Net.Mail
Imports System.IO
Imports System.Windows.Forms
Imports ACCTivateApp.ACCTivate

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Holds one parsed MSG message. Call OpenMsgFromFilepath or OpenMsgFromIStorage first; until
    ''' one returns True the fields keep their defaults: Nothing strings, zero importance and the
    ''' minimum date.
    ''' </summary>
    Public Class OutlookMessage
        Implements ACCTivateAppInterfaces.IReadonlyEmailMessage

        'Just the subset of MAPI properties we're interested in.
        Const PR_IMPORTANCE As Integer = &H17
        Const PR_MESSAGE_CLASS As Integer = &H1A
        Const PR_SUBJECT As Integer = &H37
        Const PR_CLIENT_SUBMIT_TIME As Integer = &H39
        Const PR_RECEIVED_BY_ADDRTYPE As Integer = &H75
        Const PR_RECEIVED_BY_EMAIL_ADDRESS As Integer = &H76
        Const PR_SENDER_NAME As Integer = &HC1A
        Const PR_SENDER_ADDRTYPE As Integer = &HC1E
        Const PR_SENDER_EMAIL_ADDRESS As Integer = &HC1F
        Const PR_DISPLAY_BCC As Integer = &HE02
        Const PR_DISPLAY_CC As Integer = &HE03
        Const PR_DISPLAY_TO As Integer = &HE04
        Const PR_BODY As Integer = &H1000

        'MAPI Property Types We're Interested In
        Const PT_LONG As Integer = &H3
        Const PT_STRING8 As Integer = &H1E
        Const PT_UNICODE As Integer = &H1F
        Const PT_SYSTIME As Integer = &H40

        Private m_Importance As Long
        Private m_DateSent As DateTime
        Private m_Subject As String
        Private m_FromLine As String
        Private m_ToLine As String
        Private m_CcLine As String
        Private m_BccLine As String
        Private m_Body As String
        ''' <summary>
        ''' Raw content of the "__properties_version1.0" stream. The lookups treat the bytes from
        ''' offset 32 on as 16-byte entries, with the tag at entry offset 0 and the value at offset
        ''' 8.
        ''' </summary>
        Private m_BinaryProps As Byte()
        ''' <summary>
        ''' The storage the stream helpers open streams from. It is set at the start of
        ''' OpenMsgFromIStorage and cleared on each early failure return.
        ''' </summary>
        Private m_objStorage As EmailMessage.NativeMethods.IStorage

        ''' <summary>
        ''' Field order and 16-bit widths mirror the Win32 SYSTEMTIME layout that the kernel32 call
        ''' writes into by reference; reordering the fields would scramble the date parts.
        ''' </summary>
        Private Structure SYSTEMTIME
            Public wYear As UInt16
            Public wMonth As UInt16
            Public wDayOfWeek As UInt16
            Public wDay As UInt16
            Public wHour As UInt16
            Public wMinute As UInt16
            Public wSecond As UInt16
            Public wMilliseconds As UInt16
        End Structure

        ''' <summary>
        ''' Splits a FILETIME into calendar parts. It is called after FileTimeToLocalFileTime, so
        ''' the parts are in local time; callers ignore both return values.
        ''' </summary>
        Private Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As System.Runtime.InteropServices.ComTypes.FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Long

        Private Declare Function FileTimeToLocalFileTime Lib "kernel32" (ByRef lpFileTime As System.Runtime.InteropServices.ComTypes.FILETIME, ByRef lpLocalFileTime As System.Runtime.InteropServices.ComTypes.FILETIME) As Long

        ''' <summary>
        ''' Returns 0 when the path names a structured-storage file; any other result is treated as
        ''' UnknownFile.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("ole32.dll")>
        Private Shared Function StgIsStorageFile(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String) As Integer
        End Function

        ''' <summary>
        ''' The result is an HRESULT, where 0 means success. The opened root storage comes back
        ''' through ppstgOpen, and the caller must release it.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("ole32.dll")>
        Private Shared Function StgOpenStorage(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal pstgPriority As EmailMessage.NativeMethods.IStorage, ByVal grfMode As EmailMessage.NativeMethods.STGM, ByVal snbExclude As IntPtr, ByVal reserved As UInt32, ByRef ppstgOpen As EmailMessage.NativeMethods.IStorage) As Integer
        End Function

        ''' <summary>
        ''' Reports why opening failed, through the optional ByRef Result. UnknownFile covers a
        ''' non-storage or unopenable file, and UnknownMessage an unexpected message class.
        ''' Conversation covers the conversation and missed-call classes, and UnknownVersion a
        ''' property block under 32 bytes.
        ''' </summary>
        Enum OpenResult
            Success
            UnknownMessage
            Conversation
            UnknownVersion
            UnknownFile
        End Enum

        ''' <summary>
        ''' Opens with read-write, share-exclusive access, so a file another process holds open
        ''' fails as UnknownFile. The Finally releases the root storage on every path, including
        ''' after OpenMsgFromIStorage returns; by then that method has already read every field.
        ''' </summary>
        Friend Function OpenMsgFromFilepath(ByVal Filepath As String, Optional ByRef Result As OpenResult = OpenResult.Success) As Boolean
            Dim pStorage As EmailMessage.NativeMethods.IStorage = Nothing

            If StgIsStorageFile(Filepath) <> 0 Then
                Result = OpenResult.UnknownFile
                Return False
            Else
                Try
                    Dim lRes As Integer = StgOpenStorage(Filepath, Nothing, EmailMessage.NativeMethods.STGM.STGM_READWRITE Or EmailMessage.NativeMethods.STGM.STGM_SHARE_EXCLUSIVE, IntPtr.Zero, 0, pStorage)
                    If lRes <> 0 Then
                        Result = OpenResult.UnknownFile
                        Return False
                    End If
                    ' Result passes straight through, so the caller sees the more specific reason
                    ' from the parse.
                    Return OpenMsgFromIStorage(pStorage, Result)
                Finally
                    If Not pStorage Is Nothing Then
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pStorage)
                        pStorage = Nothing
                    End If
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses a storage that is already open; the caller keeps ownership and releases it. The
        ''' order matters: the class check comes first, then the property block is loaded. The
        ''' integer and time lookups below scan m_BinaryProps and would throw on an unset array.
        ''' </summary>
        Friend Function OpenMsgFromIStorage(ByVal pStorage As EmailMessage.NativeMethods.IStorage, Optional ByRef Result As OpenResult = OpenResult.Success) As Boolean
            Dim pStream As System.Runtime.InteropServices.ComTypes.IStream = Nothing

            ' Result starts at Success so that a True return always pairs with Success.
            Result = OpenResult.Success

            m_objStorage = pStorage

            'We parse MSG files containing messages or conversations.
            Dim MsgClass As String = GetMsgPropertyString(PR_MESSAGE_CLASS)
            ' Exact match only: a subclass such as "IPM.Note.Other" is rejected rather than parsed
            ' as a note.
            If MsgClass <> "IPM.Note" Then
                m_objStorage = Nothing

                'We throw an error if the message type is none of what we expect.
                If Not Common.IsIn(MsgClass, "IPM.Note.Microsoft.Conversation", "IPM.Note.Microsoft.Conversation.Voice", "IPM.Note.Microsoft.Missed", "IPM.Note.Microsoft.Missed.Voice") Then
                    Result = OpenResult.UnknownMessage
                Else
                    'We don't parse conversations as they are actually pointers to messages)
                    Result = OpenResult.Conversation
                End If
                Return False
            End If

            'We read the binary properties.
            Try
                ' If this stream is missing, the COMException propagates out of this method, since
                ' only a Finally guards this block.
                pStream = OpenStream("__properties_version1.0")
                ' A block of exactly 32 bytes passes this check but holds no entries. Importance
                ' then defaults to normal and the date to Now.
                If Stat(pStream).cbSize >= 32 Then
                    ReDim m_BinaryProps(0 To CInt(Stat(pStream).cbSize - 1))
                    ' Reads the whole stream in one call. The read-count pointer is IntPtr.Zero,
                    ' so the number of bytes actually read is not checked.
                    pStream.Read(m_BinaryProps, CInt(Stat(pStream).cbSize), IntPtr.Zero)
                Else

                    'The properties version is probably wrong.
                    m_objStorage = Nothing
                    Result = OpenResult.UnknownVersion
                    Return False
                End If
            Finally
                If pStream IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pStream)
                    pStream = Nothing
                End If
            End Try

            'We parse the fields from the MSG.
            m_Subject = GetMsgPropertyString(PR_SUBJECT)
            m_FromLine = GetMsgPropertyString(PR_SENDER_NAME)
            ' For SMTP-type senders the address is appended in angle brackets after the display
            ' name; other address types keep the display name alone.
            If GetMsgPropertyString(PR_SENDER_ADDRTYPE) = "SMTP" Then m_FromLine = m_FromLine & " <" & GetMsgPropertyString(PR_SENDER_EMAIL_ADDRESS) & ">"

            m_ToLine = GetMsgPropertyString(PR_DISPLAY_TO)
            ' The same pattern applies to the receiving mailbox. Its address is appended after the
            ' whole display To list, not to one particular entry.
            If GetMsgPropertyString(PR_RECEIVED_BY_ADDRTYPE) = "SMTP" Then m_ToLine = m_ToLine & " <" & GetMsgPropertyString(PR_RECEIVED_BY_EMAIL_ADDRESS) & ">"

            m_CcLine = GetMsgPropertyString(PR_DISPLAY_CC)
            ' CC and BCC get no address appended; they are the display strings exactly as stored.
            m_BccLine = GetMsgPropertyString(PR_DISPLAY_BCC)

            ' A missing importance falls back to the normal value. The Long field is passed to a
            ' ByRef Integer parameter, so VB copies it in and converts the result back out.
            If Not GetMsgPropertyInteger(PR_IMPORTANCE, m_Importance) Then m_Importance = ACCTivateAppInterfaces.MessageImportance.eMessageImportanceNormal
            ' A message with no submit time takes the moment of parsing, so after a successful
            ' open DateSent never keeps its default.
            If Not GetMsgPropertySysTime(PR_CLIENT_SUBMIT_TIME, m_DateSent) Then m_DateSent = Now

            ' Only the plain-text body property is read into Body.
            m_Body = GetMsgPropertyString(PR_BODY)

            Return True
        End Function

        'Stream helper routines.
        Private Function OpenStream(ByVal Name As String) As System.Runtime.InteropServices.ComTypes.IStream
            ' &H12 is STGM_SHARE_EXCLUSIVE (&H10) Or STGM_READWRITE (2), the same access used for
            ' the root storage. m_objStorage must be set first. A missing stream surfaces as a
            ' COMException, which GetMsgPropertyString filters by error code.
            Return m_objStorage.OpenStream(Name, IntPtr.Zero, &H12, 0)
        End Function

        ''' <summary>
        ''' Wraps IStream.Stat for its STATSTG; the callers use cbSize, the stream length in bytes,
        ''' to size their buffers.
        ''' </summary>
        Private Shared Function Stat(ByVal s As System.Runtime.InteropServices.ComTypes.IStream) As System.Runtime.InteropServices.ComTypes.STATSTG
            Dim statstg As New System.Runtime.InteropServices.ComTypes.STATSTG
            s.Stat(statstg, 0)
            Return statstg
        End Function

        ''' <summary>
        ''' Returns the byte count the stream reports as read, through an 8-byte unmanaged buffer.
        ''' The Finally frees that buffer even when Read throws.
        ''' </summary>
        Private Shared Function ReadBuf(ByVal s As System.Runtime.InteropServices.ComTypes.IStream, ByVal Data As Byte(), ByVal Count As Integer) As Long
            Dim ptrInt As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(8)
            Try
                s.Read(Data, Count, ptrInt)
                Return System.Runtime.InteropServices.Marshal.ReadInt64(ptrInt)
            Finally
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrInt)
            End Try
        End Function

        ''' <summary>
        ''' Stream names are "__substg1.0_" plus four hex digits of ID and four of type. For
        ''' PR_SUBJECT (&amp;H37) the Unicode attempt opens "__substg1.0_0037001F" and the ANSI
        ''' fallback "__substg1.0_0037001E". Only the stream-not-found COMException (&amp;H80030002)
        ''' triggers the fallback; any other COM error propagates.
        ''' </summary>
        Private Function GetMsgPropertyString(ByVal PropertyID As Integer) As String
            Dim IStream As System.Runtime.InteropServices.ComTypes.IStream = Nothing
            Dim bytData As Byte()
            Dim lRead As Long

            'We try to load the property as a Unicode string and then as an ANSI string if this fails.
            Try
                IStream = OpenStream("__substg1.0_" & HexPad(PropertyID, 4) & HexPad(PT_UNICODE, 4))
                ' A stream that exists but is empty returns "" at once and does not fall through
                ' to the ANSI stream.
                If Stat(IStream).cbSize = 0 Then
                    GetMsgPropertyString = ""
                    Return ""
                End If
                ReDim bytData(0 To CInt(Stat(IStream).cbSize - 1))

                'We extract the string from its byte array representation.
                lRead = ReadBuf(IStream, bytData, CInt(Stat(IStream).cbSize))
                ' Decodes as UTF-16LE. Trim removes NUL characters from both ends, which drops the
                ' terminator.
                GetMsgPropertyString = System.Text.Encoding.Unicode.GetString(bytData).Trim(ChrW(0))
                Return GetMsgPropertyString
            Catch e As System.Runtime.InteropServices.COMException When e.ErrorCode = &H80030002
                'Stream not found. Move on to the ANSI check.
            Finally
                If IStream IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(IStream)
                    IStream = Nothing
                End If
            End Try

            Try
                IStream = OpenStream("__substg1.0_" & HexPad(PropertyID, 4) & HexPad(PT_STRING8, 4))
                If Stat(IStream).cbSize = 0 Then
                    GetMsgPropertyString = ""
                    Return ""
                End If
                ReDim bytData(0 To CInt(Stat(IStream).cbSize - 1))

                'We extract the string from its byte array representation.
                lRead = ReadBuf(IStream, bytData, CInt(Stat(IStream).cbSize))
                ' Decoded with the system default code page; unlike the Unicode branch, NUL
                ' characters are not trimmed here.
                GetMsgPropertyString = System.Text.Encoding.Default.GetString(bytData)
                Return GetMsgPropertyString
            Catch e As System.Runtime.InteropServices.COMException When e.ErrorCode = &H80030002
                'Neither Unicode nor Ansi properties exist. We return an empty string
                GetMsgPropertyString = ""
                Return ""
            Finally
                If IStream IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(IStream)
                    IStream = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' A linear scan of m_BinaryProps for the 32-bit tag; for PR_IMPORTANCE (&amp;H17) the tag
        ''' is &amp;H17 * 65536 + 3 = &amp;H00170003. The value is the four bytes at entry offset 8.
        ''' The first match wins, and a False return leaves PropertyValue unchanged.
        ''' </summary>
        Private Function GetMsgPropertyInteger(ByVal PropertyID As Integer, ByRef PropertyValue As Integer) As Boolean
            Dim PropertyTag As Integer = PropertyID * (65536) + PT_LONG
            Dim index As Integer
            ' Starts at 32 to skip the header, and Step 16 lands on each entry boundary: 32, 48,
            ' 64 and so on.
            For index = 32 To UBound(m_BinaryProps) Step 16
                If GetInteger(m_BinaryProps, index) = PropertyTag Then
                    PropertyValue = GetInteger(m_BinaryProps, index + 8)
                    Return True
                End If
            Next index
            Return False
        End Function

        ''' <summary>
        ''' The same scan with type &amp;H40, so PR_CLIENT_SUBMIT_TIME gives the tag &amp;H00390040.
        ''' The 8-byte value is read as a FILETIME, low half at offset 8 and high half at offset 12.
        ''' </summary>
        Private Function GetMsgPropertySysTime(ByVal PropertyID As Integer, ByRef PropertyValue As Date) As Boolean
            Dim PropertyTag As Long = PropertyID * (65536) + PT_SYSTIME
            Dim index As Integer
            Dim ft1 As System.Runtime.InteropServices.ComTypes.FILETIME
            Dim ft2 As System.Runtime.InteropServices.ComTypes.FILETIME
            Dim st3 As SYSTEMTIME
            For index = 32 To UBound(m_BinaryProps) Step 16
                If GetInteger(m_BinaryProps, index) = PropertyTag Then
                    ft1.dwLowDateTime = GetInteger(m_BinaryProps, index + 8)
                    ft1.dwHighDateTime = GetInteger(m_BinaryProps, index + 12)
                    ' The stored time is converted to local time before being split into parts, so
                    ' DateSent follows the machine's time zone.
                    FileTimeToLocalFileTime(ft1, ft2)
                    FileTimeToSystemTime(ft2, st3)
                    ' Milliseconds are kept. A part out of range, such as a zero month, makes the
                    ' Date constructor throw.
                    PropertyValue = New Date(CInt(st3.wYear), st3.wMonth, st3.wDay, st3.wHour, st3.wMinute, st3.wSecond, st3.wMilliseconds)
                    Return True
                End If
            Next index
            Return False
        End Function

        'NUMERIC HELPER ROUTINES
        Private Function HexPad(ByVal n As Integer, ByVal Digits As Integer) As String
            Return Right(New String("0"c, Digits - 1) & Hex(n), Digits)
        End Function

        ''' <summary>
        ''' Reads four bytes in machine byte order and throws if fewer than four bytes remain after
        ''' Index.
        ''' </summary>
        Private Function GetInteger(ByVal Bytes As Byte(), ByVal Index As Integer) As Integer
            Return BitConverter.ToInt32(Bytes, Index)
        End Function

        ''' <summary>
        ''' Narrows the Long field to Integer with CInt.
        ''' </summary>
        Public ReadOnly Property Importance As Integer Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Importance
            Get
                Return CInt(m_Importance)
            End Get
        End Property

        Public ReadOnly Property DateSent As DateTime Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.DateSent
            Get
                Return m_DateSent
            End Get
        End Property

        Public ReadOnly Property Subject As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Subject
            Get
                Return m_Subject
            End Get
        End Property

        Public ReadOnly Property FromLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.FromLine
            Get
                Return m_FromLine
            End Get
        End Property

        Public ReadOnly Property ToLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.ToLine
            Get
                Return m_ToLine
            End Get
        End Property

        Public ReadOnly Property CcLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.CcLine
            Get
                Return m_CcLine
            End Get
        End Property

        Public ReadOnly Property BccLine As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.BccLine
            Get
                Return m_BccLine
            End Get
        End Property

        Public ReadOnly Property Body As String Implements ACCTivateAppInterfaces.IReadonlyEmailMessage.Body
            Get
                Return m_Body
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Yields labels over a character range in column-name style. With the default A to Z, GetNext
    ''' returns "A", "B", … "Z", then "AA", "AB", … "AZ", "BA", … "ZZ", "AAA". The StringBuilder
    ''' always holds the next label to hand out.
    ''' </summary>
    Public Class SequenceGenerator
        Private m_sbSeq As Text.StringBuilder
        Private m_startChar, m_endChar As Char

        Public Sub New()
            MyClass.New("A"c, "Z"c)
        End Sub

        Public Sub New(StartChar As Char, EndChar As Char)
            ' Checked only in debug builds. StartChar must be below EndChar, or the increment
            ' never reaches the wrap.
            Debug.Assert(StartChar < EndChar)
            m_startChar = StartChar
            m_endChar = EndChar
            Reset()
        End Sub

        Sub Reset()
            ' Restarts at the single start character. The constructor calls this, so GetNext works
            ' immediately.
            m_sbSeq = New Text.StringBuilder(CStr(m_startChar))
        End Sub

        ''' <summary>
        ''' Captures the current label before incrementing, so the first call returns the start
        ''' character itself.
        ''' </summary>
        Function GetNext() As String

            Dim sReturnValue As String = m_sbSeq.ToString

            ' increment
            For n As Integer = m_sbSeq.Length - 1 To 0 Step -1
                If m_sbSeq(n) = m_endChar Then
                    m_sbSeq(n) = m_startChar
                    ' A carry past the leftmost character lengthens the label: "ZZ" wraps to "AA",
                    ' then a start character is inserted in front, giving "AAA".
                    If n = 0 Then
                        m_sbSeq.Insert(0, m_startChar)
                        Return sReturnValue
                    End If
                Else
                    ' Advances by character code, so every code between StartChar and EndChar
                    ' appears, including punctuation if the range spans any.
                    m_sbSeq(n) = Chr(Asc(m_sbSeq(n)) + 1)
                    Return sReturnValue
                End If
            Next

            Return sReturnValue

        End Function

    End Class

    ''' <summary>
    ''' Holds the connection settings and one SmtpClientEx. The client is built once in the
    ''' constructor and reused for every Send until Close or Dispose.
    ''' </summary>
    Public Class SMTP
        Implements ACCTivateAppInterfaces.ISMTP
        Implements IDisposable

        Private m_SMTPServer As String
        Private m_SMTPPort As Integer
        Private m_UseTLS As Boolean
        Private m_UserName As String
        Private m_Password As String

        ''' <summary>
        ''' Created in New and set to Nothing by Close, so Send must not be called after Close or
        ''' Dispose.
        ''' </summary>
        Private m_Client As SmtpClientEx

        Public ReadOnly Property SMTPServer As String Implements ACCTivateAppInterfaces.ISMTP.SMTPServer
            Get
                Return m_SMTPServer
            End Get
        End Property
        Public ReadOnly Property SMTPPort As Integer Implements ACCTivateAppInterfaces.ISMTP.SMTPPort
            Get
                Return m_SMTPPort
            End Get
        End Property
        Public ReadOnly Property UseTLS As Boolean Implements ACCTivateAppInterfaces.ISMTP.UseTLS
            Get
                Return m_UseTLS
            End Get
        End Property
        Public ReadOnly Property UserName As String Implements ACCTivateAppInterfaces.ISMTP.UserName
            Get
                Return m_UserName
            End Get
        End Property
        Public ReadOnly Property Password As String Implements ACCTivateAppInterfaces.ISMTP.Password
            Get
                Return m_Password
            End Get
        End Property

        ''' <summary>
        ''' The settings go onto the client at once, and no member changes them later; UseTLS maps
        ''' to EnableSsl. Credentials are set only for a non-empty user name. Otherwise they are
        ''' Nothing with default credentials off, so the client connects without authenticating.
        ''' </summary>
        Public Sub New(ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal UserName As String, ByVal Password As String, ByVal UseTLS As Boolean)
            m_SMTPServer = SMTPServer
            m_SMTPPort = SMTPPort
            m_UserName = UserName
            m_Password = Password
            m_UseTLS = UseTLS
            m_Client = New SmtpClientEx(SMTPServer, SMTPPort)
            With m_Client
                .EnableSsl = UseTLS
                .DeliveryMethod = SmtpDeliveryMethod.Network
                .UseDefaultCredentials = False
                If Not String.IsNullOrEmpty(UserName) Then
                    .Credentials = New System.Net.NetworkCredential(UserName, Password)
                Else
                    .Credentials = Nothing
                End If
            End With
        End Sub

        ''' <summary>
        ''' Builds a fresh MailMessage on each call and sends it synchronously. The Using block
        ''' disposes the message afterwards, which also disposes its attachments. Exceptions from
        ''' MailAddress, Attachment or the client propagate to the caller.
        ''' </summary>
        Public Sub Send(ByVal Message As ACCTivateAppInterfaces.IEmailMessage) Implements ACCTivateAppInterfaces.ISMTP.Send
            Dim MsgAttachment As ACCTivateAppInterfaces.IMessageAttachment
            Dim MsgRecipient As ACCTivateAppInterfaces.IMessageRecipient
            Dim system_net_mail_mailaddress As MailAddress
            Using system_net_mail_mailmessage As New MailMessage()
            With system_net_mail_mailmessage
                ' MailAddress parses the string and throws FormatException for a malformed
                ' address, before any recipient is added.
                .From = New MailAddress(Message.FromAddress)

                For iRecipientCount As Integer = 0 To Message.RecipientCount - 1
                    MsgRecipient = Message.Recipient(iRecipientCount)


                    ' Name becomes the display name shown alongside the address.
                    system_net_mail_mailaddress = New MailAddress(MsgRecipient.EmailAddress, MsgRecipient.Name)
                    ' A recipient whose type is none of these three is skipped without error.
                    Select Case MsgRecipient.RecipientType
                        Case ACCTivateAppInterfaces.MessageRecipientType.eRecipientTypeBCC
                            .Bcc.Add(system_net_mail_mailaddress)
                        Case ACCTivateAppInterfaces.MessageRecipientType.eRecipientTypeCC
                            .CC.Add(system_net_mail_mailaddress)
                        Case ACCTivateAppInterfaces.MessageRecipientType.eRecipientTypeTo
                            .To.Add(system_net_mail_mailaddress)
                    End Select
                Next

                .Subject = Message.MessageSubject
                .Body = Message.MessageText
                ' An importance outside these three values leaves Priority at the MailMessage
                ' default, Normal.
                Select Case Message.Importance
                    Case ACCTivateAppInterfaces.MessageImportance.eMessageImportanceLow
                        .Priority = MailPriority.Low
                    Case ACCTivateAppInterfaces.MessageImportance.eMessageImportanceNormal
                        .Priority = MailPriority.Normal
                    Case ACCTivateAppInterfaces.MessageImportance.eMessageImportanceHigh
                        .Priority = MailPriority.High
                End Select


                For iAttachmentCount As Integer = 0 To Message.AttachmentCount - 1
                    MsgAttachment = Message.Attachment(iAttachmentCount)
                    ' The Attachment constructor opens the file by path here, so a missing file
                    ' throws before anything is sent.
                    .Attachments.Add(New System.Net.Mail.Attachment(MsgAttachment.FilePath))
                Next

            End With

            m_Client.Send(system_net_mail_mailmessage)
            End Using
        End Sub

        ''' <summary>
        ''' Idempotent: a second call finds Nothing and does nothing.
        ''' </summary>
        Public Sub Close() Implements ACCTivateAppInterfaces.ISMTP.Close
            If m_Client IsNot Nothing Then
                m_Client.Dispose()
                m_Client = Nothing
            End If
        End Sub

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Close()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' A message to send through SMTP, as the host fills it in.
    ''' </summary>
    Public Class EmailMessage
        Implements ACCTivateAppInterfaces.IEmailMessage

        ''' <summary>
        ''' Send walks these lists in the order the items were added; duplicates are kept.
        ''' </summary>
        Private m_Recipients As New List(Of ACCTivateAppInterfaces.IMessageRecipient)
        Private m_Attachments As New List(Of ACCTivateAppInterfaces.IMessageAttachment)

        ''' <summary>
        ''' FromAddress must hold a valid address before SMTP.Send, which passes it to MailAddress.
        ''' </summary>
        Public Property FromAddress As String Implements ACCTivateAppInterfaces.IEmailMessage.FromAddress
        Public Property MessageSubject As String Implements ACCTivateAppInterfaces.IEmailMessage.MessageSubject
        Public Property MessageText As String Implements ACCTivateAppInterfaces.IEmailMessage.MessageText
        Public Property Importance As ACCTivateAppInterfaces.MessageImportance Implements ACCTivateAppInterfaces.IEmailMessage.Importance

        Public ReadOnly Property RecipientCount As Integer Implements ACCTivateAppInterfaces.IEmailMessage.RecipientCount
            Get
                Return m_Recipients.Count
            End Get
        End Property

        ''' <summary>
        ''' A valid Index runs from 0 to RecipientCount - 1; any other value makes the List indexer
        ''' throw ArgumentOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property Recipient(ByVal Index As Integer) As ACCTivateAppInterfaces.IMessageRecipient Implements ACCTivateAppInterfaces.IEmailMessage.Recipient
            Get
                Return m_Recipients(Index)
            End Get
        End Property

        Public ReadOnly Property AttachmentCount As Integer Implements ACCTivateAppInterfaces.IEmailMessage.AttachmentCount
            Get
                Return m_Attachments.Count
            End Get
        End Property

        Public ReadOnly Property Attachment(ByVal Index As Integer) As ACCTivateAppInterfaces.IMessageAttachment Implements ACCTivateAppInterfaces.IEmailMessage.Attachment
            Get
                Return m_Attachments(Index)
            End Get
        End Property

        ''' <summary>
        ''' The host fills the message's recipients and attachments through these two.
        ''' </summary>
        Public Function AddRecipient(ByVal EmailAddress As String, ByVal Name As String, ByVal RecipientType As ACCTivateAppInterfaces.MessageRecipientType) As ACCTivateAppInterfaces.IMessageRecipient
            ' Returns the very object stored in the list, so later changes the host makes to it
            ' show up in the message.
            AddRecipient = New MessageRecipient With {.EmailAddress = EmailAddress, .Name = Name, .RecipientType = RecipientType}
            m_Recipients.Add(AddRecipient)
        End Function

        ''' <summary>
        ''' Stores only the path; the file is not opened until SMTP.Send attaches it.
        ''' </summary>
        Public Function AddAttachment(ByVal FilePath As String) As ACCTivateAppInterfaces.IMessageAttachment
            AddAttachment = New MessageAttachment With {.FilePath = FilePath}
            m_Attachments.Add(AddAttachment)
        End Function

        ''' <summary>
        ''' Windows structured storage (ole32) and shell drag-and-drop structures. Under Mono
        ''' ole32 is missing, so these calls fail there; they run on Windows.
        ''' </summary>
        Friend NotInheritable Class NativeMethods

            ''' <summary>
            ''' The values OR together. For example, STGM_READWRITE Or STGM_SHARE_EXCLUSIVE =
            ''' &amp;H12, the mode passed to StgOpenStorage and written as a literal in
            ''' OutlookMessage.OpenStream.
            ''' </summary>
            <Flags()> Friend Enum STGM As Integer
                STGM_READ = 0
                STGM_WRITE = 1
                STGM_READWRITE = 2
                STGM_SHARE_EXCLUSIVE = &H10
                STGM_CREATE = &H1000
            End Enum

            ''' <summary>
            ''' With ComImport on an IUnknown-based interface, the runtime calls methods by vtable
            ''' slot in declaration order. Every member must stay in exactly this order, even those
            ''' OutlookMessage never calls; removing or reordering one would call the wrong native
            ''' method.
            ''' </summary>
            <Runtime.InteropServices.ComImport(), Runtime.InteropServices.Guid("0000000b-0000-0000-C000-000000000046"), Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
            Friend Interface IStorage
                Function CreateStream(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal grfMode As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer) As Runtime.InteropServices.ComTypes.IStream
                ''' <summary>
                ''' With the default marshaling, a failing HRESULT is raised as a COMException
                ''' carrying that ErrorCode, which GetMsgPropertyString filters on.
                ''' </summary>
                Function OpenStream(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal reserved1 As IntPtr, ByVal grfMode As Integer, ByVal reserved2 As Integer) As Runtime.InteropServices.ComTypes.IStream
                Function CreateStorage(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal grfMode As Integer, ByVal reserved1 As Integer, ByVal reserved2 As Integer) As IStorage
                Function OpenStorage(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal pstgPriority As IStorage, ByVal grfMode As Integer, ByVal snbExclude As IntPtr, ByVal reserved As Integer) As IStorage
                Sub CopyTo(ByVal ciidExclude As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPArray)> ByVal rgiidExclude As Guid(), ByVal snbExclude As IntPtr, ByVal pstgDest As IStorage)
                Sub MoveElementTo(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal pstgDest As IStorage, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsNewName As String, ByVal grfFlags As Integer)
                Sub Commit(ByVal grfCommitFlags As Integer)
                Sub Revert()
                Function EnumElements(ByVal reserved1 As Integer, ByVal reserved2 As IntPtr, ByVal reserved3 As Integer) As IntPtr
                Sub DestroyElement(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String)
                Sub RenameElement(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsOldName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsNewName As String)
                Sub SetElementTimes(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByRef pctime As Runtime.InteropServices.ComTypes.FILETIME, ByRef patime As Runtime.InteropServices.ComTypes.FILETIME, ByRef pmtime As Runtime.InteropServices.ComTypes.FILETIME)
                Sub SetClass(ByRef clsid As Guid)
                Sub SetStateBits(ByVal grfStateBits As Integer, ByVal grfMask As Integer)
                Sub Stat(ByRef pstatstg As Runtime.InteropServices.ComTypes.STATSTG, ByVal grfStatFlag As Integer)
            End Interface

            ''' <summary>
            ''' The same slot-order rule applies here. The byte-array parameters marshal cb bytes,
            ''' through SizeParamIndex 2.
            ''' </summary>
            <Runtime.InteropServices.ComImport(), Runtime.InteropServices.Guid("0000000a-0000-0000-C000-000000000046"), Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
            Friend Interface ILockBytes
                Sub ReadAt(ByVal ulOffset As Long, <Runtime.InteropServices.Out(), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPArray, SizeParamIndex:=2)> ByVal pv As Byte(), ByVal cb As Integer, ByVal pcbRead As IntPtr)
                Sub WriteAt(ByVal ulOffset As Long, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPArray, SizeParamIndex:=2)> ByVal pv As Byte(), ByVal cb As Integer, ByVal pcbWritten As IntPtr)
                Sub Flush()
                Sub SetSize(ByVal cb As Long)
                Sub LockRegion(ByVal libOffset As Long, ByVal cb As Long, ByVal dwLockType As Integer)
                Sub UnlockRegion(ByVal libOffset As Long, ByVal cb As Long, ByVal dwLockType As Integer)
                Sub Stat(ByRef pstatstg As Runtime.InteropServices.ComTypes.STATSTG, ByVal grfStatFlag As Integer)
            End Interface

            ''' <summary>
            ''' PreserveSig False turns a failing HRESULT into an exception, and the declared return
            ''' value is the native out parameter.
            ''' </summary>
            <Runtime.InteropServices.DllImport("ole32.dll", PreserveSig:=False)>
            Friend Shared Function CreateILockBytesOnHGlobal(ByVal hGlobal As IntPtr, ByVal fDeleteOnRelease As Boolean) As ILockBytes
            End Function

            <Runtime.InteropServices.DllImport("ole32.dll", PreserveSig:=False)>
            Friend Shared Function StgCreateDocfileOnILockBytes(ByVal plkbyt As ILockBytes, ByVal grfMode As Integer, ByVal reserved As Integer) As IStorage
            End Function

            ''' <summary>
            ''' Gives the count of file descriptors in a drag-and-drop file group; sequential layout
            ''' keeps the field offsets native code expects.
            ''' </summary>
            <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
            Friend Structure FILEGROUPDESCRIPTORHEADER
                Public cItems As Integer
            End Structure

            ''' <summary>
            ''' Unicode layout, where cFileName is a fixed inline buffer of 260 characters (520
            ''' bytes); a longer name is cut to fit when marshaled.
            ''' </summary>
            <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
            Friend Structure FILEDESCRIPTORW
                Public dwFlags As Integer
                Public clsid As Guid
                Public sizelcx, sizelcy, pointlx, pointly As Integer
                Public dwFileAttributes As Integer
                Public ftCreationTime, ftLastAccessTime, ftLastWriteTime As Runtime.InteropServices.ComTypes.FILETIME
                Public nFileSizeHigh, nFileSizeLow As Integer
                <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
            End Structure

            ''' <summary>
            ''' The same fields with ANSI marshaling, so cFileName takes 260 bytes; the two variants
            ''' differ only in the name's character width.
            ''' </summary>
            <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
            Friend Structure FILEDESCRIPTORA
                Public dwFlags As Integer
                Public clsid As Guid
                Public sizelcx, sizelcy, pointlx, pointly As Integer
                Public dwFileAttributes As Integer
                Public ftCreationTime, ftLastAccessTime, ftLastWriteTime As Runtime.InteropServices.ComTypes.FILETIME
                Public nFileSizeHigh, nFileSizeLow As Integer
                <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
            End Structure
        End Class
    End Class

    ''' <summary> A recipient of an EmailMessage: its address, name and To, CC or BCC. </summary>
    Public Class MessageRecipient
        Implements ACCTivateAppInterfaces.IMessageRecipient

        Public Property EmailAddress As String Implements ACCTivateAppInterfaces.IMessageRecipient.EmailAddress
        Public Property Name As String Implements ACCTivateAppInterfaces.IMessageRecipient.Name
        Public Property RecipientType As ACCTivateAppInterfaces.MessageRecipientType Implements ACCTivateAppInterfaces.IMessageRecipient.RecipientType
    End Class

    ''' <summary> A file attached to an EmailMessage, by its path. </summary>
    Public Class MessageAttachment
        Implements ACCTivateAppInterfaces.IMessageAttachment

        Public Property FilePath As String Implements ACCTivateAppInterfaces.IMessageAttachment.FilePath
    End Class

    ''' <summary> The SMTP client the SMTP class sends through. </summary>
    Public Class SmtpClientEx
        Inherits SmtpClient

        ''' <summary>
        ''' Forwards host and port to SmtpClient unchanged.
        ''' </summary>
        Public Sub New(ByVal Host As String, ByVal Port As Integer)
            MyBase.New(Host, Port)
        End Sub
    End Class
End Namespace
