Imports DevExpress.XtraEditors
Imports ACCTivateApp.ACCTivateEnum.ACTION_TYPE
Imports ACCTivateApp.ACCTivateBLL.cCommon
Imports MobileBusinessLogic
Imports ACCTivateApp.ACCTivateEnum
Imports System.Configuration
Imports System.ServiceModel
Imports System.Security
Imports ACCTivateApp.ACCTivateBLL
Imports ACCTivateApp.ACCTivateBLL.cAdvCommon
Namespace ACCTivateApp.ACCTivate
Partial Public Class ConfigEDI
    Inherits ACCTivateApp.ACCTivate.ConfigControl

#Region "Private Constant and Variables"
    Private TITLE_EDI_CONFIG As String = "EDI Configuration"
    Private m_LoadingPartner As Boolean = False
    Private m_SkipPartnerValidation As Boolean = False
    Private m_ErrOption As String = ""

    Private m_EDIHasSalesLicense As Boolean = False
    Private m_EDIHasWarehouseLicense As Boolean = False
    ''' <summary>
    ''' These lists start as empty arrays rather than Nothing, so Length is 0 and a For Each runs
    ''' zero times before any lookup is loaded.
    ''' </summary>
    Private m_WarehouseKV() As String = {}
    Private m_CustomerKV() As String = {}
    Private m_ProductClassKV() As String = {}
    Private m_ProductTypeKV() As String = {}
    Private m_OrderWorkFlowStatus() As String = {}
    Private m_CarrierKV() As String = {}
    Private m_IssueTypeKV() As String = {}
    Private m_IssueStatusKV() As String = {}
    Private m_SettingDataSource As Boolean = False
    Private m_FillingOptionGrid As Boolean = False
    Private m_dgvChangingCellType As Boolean = False
#End Region

    Public Sub New()

        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, and only when the
            ' designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally makes sure the base control is disposed even when releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
