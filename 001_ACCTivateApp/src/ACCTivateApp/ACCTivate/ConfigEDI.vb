' Declares the designer-generated half of a COM-visible configuration control for EDI (electronic
' data interchange) settings. It holds the WinForms fields for an outbound partner mailbox (path,
' mask and extension), FTP server and login settings, and a page for 861 customer receiving advice
' with a grid. It also defines the fixed prompt, tooltip and ghost-text strings that explain the
' path and mask placeholders. Private fields keep the shared EDI settings, a system default
' partner, the selected partner and two collections of partners.
Imports System.Collections.ObjectModel
Imports ACCTivateApp.ACCTivate.EDI

Namespace ACCTivateApp.ACCTivate
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<ComClass(ConfigEDI.ClassId, ConfigEDI.InterfaceId, ConfigEDI.EventsId)>
Partial Public Class ConfigEDI
    Inherits ConfigControl

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declared WithEvents so that methods with Handles clauses subscribe to their events;
    ''' assigning a new control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents lblSampleOutLabel As Label
    Friend WithEvents lblPartnerMailBoxOutExt As Label
    Friend WithEvents txtPartnerMailBoxOutExt As TextBoxAcct
    Friend WithEvents lblPartnerMailBoxOutMask As Label
    Friend WithEvents txtPartnerMailBoxOutMask As TextBoxAcct
    Friend WithEvents lblPartnerMailBoxOutPath As Label
    Friend WithEvents txtPartnerMailBoxOutPath As TextBoxAcct
    Friend WithEvents btnFTPUpload As ButtonAcct
    Friend WithEvents btnFTPDownload As ButtonAcct
    Friend WithEvents lblFTPPassword As Label
    Friend WithEvents txtFTPPassword As TextBoxAcct
    Friend WithEvents lblFTPUser As Label
    Friend WithEvents txtFTPUser As TextBoxAcct
    Friend WithEvents lblFTPServerIn As Label
    Friend WithEvents txtFTPServerIn As TextBoxAcct
    Friend WithEvents lblFTPServiceProvider As Label
    Friend WithEvents txtFTPServiceProvider As TextBoxAcct
    Friend WithEvents chkFTPEnabled As CheckBoxAcct
    Friend WithEvents lblFTPServerOut As Label
    Friend WithEvents txtFTPServerOut As TextBoxAcct
    Friend WithEvents Tip As ToolTip
    ''' <summary>
    ''' These controls serve the 861 customer receiving advice page: path, mask and extension boxes,
    ''' an enable flag, a sample output box and a grid.
    ''' </summary>
    Friend WithEvents lblReceivingAdviceDirection As Label
    Friend WithEvents grpCustReceivingAdviceMailBox As GroupBox
    Friend WithEvents txtSampleCustReceivingAdvice As TextBoxAcct
    Friend WithEvents lblSampleCustReceivingAdvice As Label
    Friend WithEvents lblCustReceivingAdviceExt As Label
    Friend WithEvents txtCustReceivingAdviceExt As TextBoxAcct
    Friend WithEvents lblCustReceivingAdviceMask As Label
    Friend WithEvents txtCustReceivingAdviceMask As TextBoxAcct
    Friend WithEvents lblCustReceivingAdvicePath As Label
    Friend WithEvents txtCustReceivingAdvicePath As TextBoxAcct
    Friend WithEvents chkCustReceivingAdviceEnabled As CheckBoxAcct
    Friend WithEvents dgv861 As DataGridViewAcct
    Friend WithEvents page861CustReceivingAdvice As TabPageAcct

#Region "GUIDs"
    ''' <summary>
    ''' The ComClass attribute above takes these GUIDs as the class, interface and events
    ''' identities, so changing them breaks already registered COM clients.
    ''' </summary>
    Public Const ClassId As String = "0C91625E-DFC5-4784-9BC1-80623FB9433B"
    Public Const InterfaceId As String = "C986734A-2B4C-4DB8-8D72-9EF51813DC4F"
    Public Const EventsId As String = "0DFB3542-395B-43C7-AB38-080E5885561B"
#End Region

    Public Event CustomerLookup As CustomerLookupEventHandler

    Private Const MSG_NOTIMPLEMENTED As String = "This functionality has not been implemented, yet.  Coming soon in a future version."
    ''' <summary>
    ''' The doubled quotes become literal quotation marks, and the two line breaks put a blank line
    ''' before the question.
    ''' </summary>
    Private Const MSG_SETTING_WILLUPDATENOW As String = "This setting will be updated immediately, without waiting for ""Save""." & vbCrLf & vbCrLf & "Continue?"

    ''' <summary>
    ''' FTP applies only when the system flag and the partner flag are both set, as the two tips
    ''' describe.
    ''' </summary>
    Private Const TIP_ENABLEFTP_SYSTEM As String = "Enables/Disables FTP for all partners that also have this flag set."
    Private Const TIP_ENABLEFTP_PARTNER As String = "Enables/Disables FTP for this partner profile," & vbCrLf & "provided the <system> option is also set."

    Private Const TIP_MAILBOXPATH_SYSTEM As String = "Default or base path to EDI files."
    Private Const TIP_MAILBOXPATH As String = "Options include:" & vbCrLf & "%SYSTEMINPATH%" & vbCrLf & "%SYSTEMOUTPATH%" & vbCrLf & "or double-click and choose from menu to add."
    Private Const TIP_MAILBOXINMASK As String = "Options include:" & vbCrLf & "%PARTNERID%" & vbCrLf & "%TRANSACTIONID%" & vbCrLf & "%BRANCHID%" & vbCrLf & "or double-click and choose from menu to add."
    ''' <summary>
    ''' Unlike the inbound mask, the outbound mask also offers %FILESTAMP% and %TIMESTAMP%.
    ''' </summary>
    Private Const TIP_MAILBOXOUTMASK As String = "Options include:" & vbCrLf & "%PARTNERID%" & vbCrLf & "%TRANSACTIONID%" & vbCrLf & "%FILESTAMP%" & vbCrLf & "%TIMESTAMP%" & vbCrLf & "%BRANCHID%" & vbCrLf & "or double-click and choose from menu to add."

    Private Const TIP_FTPSERVER_FMT As String = "ftp://ftp.<servername><.com|.net>/<directoryname>"
    ''' <summary>
    ''' {0} is a String.Format slot, and the format text repeats TIP_FTPSERVER_FMT literally, so
    ''' change both together.
    ''' </summary>
    Private Const TIP_FTPSERVER As String = "The FTP Server {0} fields should be in a format similar to" & vbCrLf & "ftp://ftp.<servername><.com|.net>/<directoryname>"

    Private Const GHOST_FTPPROVIDER As String = "name of provider for ftp service"
    Private Const GHOST_FTPSERVER As String = "format: ftp://ftp.<servername><.com|.net>/<directoryname>"
    Private Const GHOST_USING As String = "using: {0}"

#Region "Properties"

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks>We can't name this EDIConfig on the XP Version 'cuz that's the Accessibility Class</remarks>
    Private m_EDI As EDIShared
    ''' <summary>
    ''' definition of default properties used by most (not-yet-configured) partners
    ''' </summary>
    ''' <remarks></remarks>
    Private m_System As EDIPartner
    Private m_CurrentPartner As EDIPartner

    ''' <summary>
    ''' Dictionary lookup by key is constant time, and Add throws on a duplicate key; the
    ''' ObservableCollection raises CollectionChanged on each add or remove so bound lists refresh.
    ''' </summary>
    Private m_Partners As Dictionary(Of String, EDIPartner)
    Private m_PartnerList As ObservableCollection(Of EDIPartner)


#End Region

    ''' <summary>
    ''' Binds to the ANSI entry point ExtractIconExA, which returns large and small icon handles
    ''' through the ByRef IntPtr arguments; handles it returns must be released with DestroyIcon.
    ''' </summary>
    Private Declare Ansi Function ExtractIcon Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As Integer) As Integer

End Class
End Namespace
