Namespace ACCTivateApp.ACCTivate
Partial Class ConfigEDI
    Inherits ACCTivateApp.ACCTivate.ConfigControl

    Friend WithEvents txtSampleCustFA As TextBoxAcct
    Friend WithEvents lblSampleCustFA As System.Windows.Forms.Label
    Friend WithEvents lblCustFAMailBoxExt As System.Windows.Forms.Label
    Friend WithEvents txtCustFAMailBoxExt As TextBoxAcct
    Friend WithEvents lblCustFAMailBoxMask As System.Windows.Forms.Label
    Friend WithEvents txtCustFAMailBoxMask As TextBoxAcct
    Friend WithEvents lblCustFAMailBoxPath As System.Windows.Forms.Label
    Friend WithEvents txtCustFAMailBoxPath As TextBoxAcct
    Friend WithEvents chkCustFAEnabled As CheckBoxAcct
    Friend WithEvents dgv997 As DataGridViewAcct
    Friend WithEvents page855CustOrderAck As TabPageAcct
    Friend WithEvents grpCustOrderAckMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleCustOrderAck As TextBoxAcct
    Friend WithEvents lblSampleCustOrderAck As System.Windows.Forms.Label
    Friend WithEvents lblCustOrderAckExt As System.Windows.Forms.Label
    Friend WithEvents txtCustOrderAckExt As TextBoxAcct
    Friend WithEvents lblCustOrderAckMask As System.Windows.Forms.Label
    Friend WithEvents txtCustOrderAckMask As TextBoxAcct
    Friend WithEvents lblCustOrderAckPath As System.Windows.Forms.Label
    Friend WithEvents txtCustOrderAckPath As TextBoxAcct
    Friend WithEvents chkCustOrderAckEnabled As CheckBoxAcct
    Friend WithEvents dgv855 As DataGridViewAcct
    Friend WithEvents lblCustOrdersDirection As System.Windows.Forms.Label
    Friend WithEvents lblCustFADirection As System.Windows.Forms.Label
    Friend WithEvents lblCustOrderAckDirection As System.Windows.Forms.Label
    Friend WithEvents lblASNDirection As System.Windows.Forms.Label
    Friend WithEvents lblWarehouseOrderDirection As System.Windows.Forms.Label
    Friend WithEvents lblWarehouseShipDirection As System.Windows.Forms.Label
    Friend WithEvents lblCustInvoiceDirection As System.Windows.Forms.Label
    Friend WithEvents cboErrorLoggingLevel As ComboBoxAcct
    Friend WithEvents lblErrorLoggingLevel As System.Windows.Forms.Label

    Friend WithEvents btnRemovePartner As ButtonAcct
    Friend WithEvents btnRemoveAssignment As ButtonAcct
    Friend WithEvents btnAddAssignment As ButtonAcct
    Friend WithEvents btnRemoveTran As ButtonAcct
    Friend WithEvents btnAddTran As ButtonAcct
    Friend WithEvents tabPartnerPaths As TabControlAcct
    Friend WithEvents pageIncoming As TabPageAcct
    Friend WithEvents pageOutgoing As TabPageAcct
    Friend WithEvents pageFTP As TabPageAcct
    Friend WithEvents txtSampleIn As TextBoxAcct
    Friend WithEvents lblSampleInLabel As System.Windows.Forms.Label
    Friend WithEvents lblPartnerMailBoxInExt As System.Windows.Forms.Label
    Friend WithEvents txtPartnerMailBoxInExt As TextBoxAcct
    Friend WithEvents lblPartnerMailBoxInMask As System.Windows.Forms.Label
    Friend WithEvents txtPartnerMailBoxInMask As TextBoxAcct
    Friend WithEvents lblPartnerMailBoxInPath As System.Windows.Forms.Label
    Friend WithEvents txtPartnerMailBoxInPath As TextBoxAcct
    Friend WithEvents txtSampleOut As TextBoxAcct
End Class
End Namespace
