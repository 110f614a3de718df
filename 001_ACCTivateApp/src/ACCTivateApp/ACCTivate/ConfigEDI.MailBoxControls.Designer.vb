Namespace ACCTivateApp.ACCTivate
Partial Public Class ConfigEDI
    Inherits ConfigControl

    Friend WithEvents lblSampleCustOrder As System.Windows.Forms.Label
    Friend WithEvents lblCustOrdersMailBoxExt As System.Windows.Forms.Label
    Friend WithEvents txtCustOrdersMailBoxExt As TextBoxAcct
    Friend WithEvents lblCustOrdersMailBoxMask As System.Windows.Forms.Label
    Friend WithEvents txtCustOrdersMailBoxMask As TextBoxAcct
    Friend WithEvents lblCustOrdersMailBoxPath As System.Windows.Forms.Label
    Friend WithEvents txtCustOrdersMailBoxPath As TextBoxAcct
    Friend WithEvents grpASNMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleASN As TextBoxAcct
    Friend WithEvents lblSampleASN As System.Windows.Forms.Label
    Friend WithEvents lblASNMailBoxExt As System.Windows.Forms.Label
    Friend WithEvents txtASNMailBoxEXT As TextBoxAcct
    Friend WithEvents lblASNMailBoxMask As System.Windows.Forms.Label
    Friend WithEvents txtASNMailBoxMask As TextBoxAcct
    Friend WithEvents lblASNMailBoxPath As System.Windows.Forms.Label
    Friend WithEvents txtASNMailBoxPath As TextBoxAcct
    Friend WithEvents chkASNEnabled As CheckBoxAcct
    Friend WithEvents grpCustInvoiceMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleCustInvoice As TextBoxAcct
    Friend WithEvents lblSampleCustInvoice As System.Windows.Forms.Label
    Friend WithEvents lblCustInvoiceMailBoxExt As System.Windows.Forms.Label
    Friend WithEvents txtCustInvoiceMailBoxExt As TextBoxAcct
    Friend WithEvents lblCustInvoiceMailBoxMask As System.Windows.Forms.Label
    Friend WithEvents txtCustInvoiceMailBoxMask As TextBoxAcct
    Friend WithEvents lblCustInvoiceMailBoxPath As System.Windows.Forms.Label
    Friend WithEvents txtCustInvoiceMailBoxPath As TextBoxAcct
    Friend WithEvents chkCustInvoiceEnabled As CheckBoxAcct
    Friend WithEvents grpWarehouseOrderMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleWarehouseOrder As TextBoxAcct
    Friend WithEvents lblSampleWarehouseOrder As System.Windows.Forms.Label
    Friend WithEvents lblWarehouseOrderMailboxExt As System.Windows.Forms.Label
    Friend WithEvents txtWarehouseOrderMailboxExt As TextBoxAcct
    Friend WithEvents lblWarehouseOrderMailboxMask As System.Windows.Forms.Label
    Friend WithEvents txtWarehouseOrderMailboxMask As TextBoxAcct
    Friend WithEvents lblWarehouseOrderMailboxPath As System.Windows.Forms.Label
    Friend WithEvents txtWarehouseOrderMailboxPath As TextBoxAcct
    Friend WithEvents chkWarehouseOrderEnabled As CheckBoxAcct
    Friend WithEvents grpWarehouseShipmentMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleWarehouseShipment As TextBoxAcct
    Friend WithEvents lblSampleWarehouseShipment As System.Windows.Forms.Label
    Friend WithEvents lblWHShipmentMailBoxExt As System.Windows.Forms.Label
    Friend WithEvents txtWHShipmentMailBoxExt As TextBoxAcct
    Friend WithEvents lblWHShipmentMailBoxMask As System.Windows.Forms.Label
    Friend WithEvents txtWHShipmentMailBoxMask As TextBoxAcct
    Friend WithEvents lblWHShipmentMailBoxPath As System.Windows.Forms.Label
    Friend WithEvents txtWHShipmentMailBoxPath As TextBoxAcct
    Friend WithEvents chkWarehouseShipEnabled As CheckBoxAcct
    Friend WithEvents page997FA As TabPageAcct
    Friend WithEvents grpCustFAMailBox As System.Windows.Forms.GroupBox
End Class
End Namespace
