Namespace ACCTivateApp.ACCTivate
Partial Class ConfigEDI
    Inherits ACCTivateApp.ACCTivate.ConfigControl

    Friend WithEvents TopLabel2 As System.Windows.Forms.Label
    Friend WithEvents txtSelectedPartner As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents tabPartnerOptions As ACCTivateApp.ACCTivate.TabControlAcct
    Friend WithEvents pagePartnerOptions As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents pnlAdvanced As System.Windows.Forms.Panel
    Friend WithEvents lblAdvancedHide As System.Windows.Forms.Label
    Friend WithEvents cboUsage As ACCTivateApp.ACCTivate.ComboBoxAcct
    Friend WithEvents chkConsolidateShipments As ACCTivateApp.ACCTivate.CheckBoxAcct
    Friend WithEvents lblICN As System.Windows.Forms.Label
    Friend WithEvents txtICN As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblUsage As System.Windows.Forms.Label
    Friend WithEvents lblAdvancedShow As System.Windows.Forms.Label
    Friend WithEvents lblAssignments As System.Windows.Forms.Label
    Friend WithEvents lblTradingPartnerType As System.Windows.Forms.Label
    Friend WithEvents cboTradingPartnerType As ACCTivateApp.ACCTivate.ComboBoxAcct
    Friend WithEvents lblPartnerVendorID As System.Windows.Forms.Label
    Friend WithEvents txtPartnerVendorID As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblPartnerName As System.Windows.Forms.Label
    Friend WithEvents txtPartnerName As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblPartnerID As System.Windows.Forms.Label
    Friend WithEvents txtPartnerID As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblPartnerIDQualifier As System.Windows.Forms.Label
    Friend WithEvents txtPartnerIDQualifier As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblOurID As System.Windows.Forms.Label
    Friend WithEvents txtOurID As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lblOurIDQualifier As System.Windows.Forms.Label
    Friend WithEvents txtOurIDQualifier As ACCTivateApp.ACCTivate.TextBoxAcct
    Friend WithEvents lvwAssignments As ACCTivateApp.ACCTivate.ListViewAcct
    Friend WithEvents page850PO As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents chkCustOrdersEnabled As ACCTivateApp.ACCTivate.CheckBoxAcct
    Friend WithEvents dgv850 As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents page856Shipment As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents dgv856 As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents page810Invoice As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents dgv810 As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents page940Order As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents dgv940 As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents page945Shipment As ACCTivateApp.ACCTivate.TabPageAcct
    Friend WithEvents dgv945 As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents lstPartners As ACCTivateApp.ACCTivate.ListBoxAcct
    Friend WithEvents dgvPartner As ACCTivateApp.ACCTivate.DataGridViewAcct
    Friend WithEvents grpCustOrdersMailBox As System.Windows.Forms.GroupBox
    Friend WithEvents txtSampleCustOrder As ACCTivateApp.ACCTivate.TextBoxAcct
End Class
End Namespace
