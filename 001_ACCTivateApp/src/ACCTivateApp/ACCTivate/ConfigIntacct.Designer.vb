Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate
Partial Class ConfigIntacct
    Inherits ConfigControl

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblCompanyID = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCompanyID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.txtUserID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.txtPassword = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEntityID = New ACCTivateApp.ACCTivate.TextBoxAcct()
        Me.SuspendLayout()
        '
        'lblCompanyID
        '
        Me.lblCompanyID.AutoSize = True
        Me.lblCompanyID.Location = New System.Drawing.Point(61, 74)
        Me.lblCompanyID.Name = "lblCompanyID"
        Me.lblCompanyID.Size = New System.Drawing.Size(132, 27)
        Me.lblCompanyID.TabIndex = 1
        Me.lblCompanyID.Text = "Company ID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(107, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 27)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "User ID"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(89, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 27)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Password"
        '
        'txtCompanyID
        '
        Me.txtCompanyID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompanyID.Location = New System.Drawing.Point(195, 69)
        Me.txtCompanyID.Name = "txtCompanyID"
        Me.txtCompanyID.Size = New System.Drawing.Size(298, 34)
        Me.txtCompanyID.TabIndex = 4
        '
        'txtUserID
        '
        Me.txtUserID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserID.Location = New System.Drawing.Point(195, 117)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(298, 34)
        Me.txtUserID.TabIndex = 5
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(195, 163)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(298, 34)
        Me.txtPassword.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 213)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 27)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Entity Location ID"
        '
        'txtEntityID
        '
        Me.txtEntityID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEntityID.Location = New System.Drawing.Point(195, 211)
        Me.txtEntityID.Name = "txtEntityID"
        Me.txtEntityID.Size = New System.Drawing.Size(298, 34)
        Me.txtEntityID.TabIndex = 8
        '
        'ConfigIntacct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 27.0!)
        Me.Controls.Add(Me.txtEntityID)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserID)
        Me.Controls.Add(Me.txtCompanyID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblCompanyID)
        Me.Name = "ConfigIntacct"
        Me.Size = New System.Drawing.Size(796, 464)
        Me.Controls.SetChildIndex(Me.lblCompanyID, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.txtCompanyID, 0)
        Me.Controls.SetChildIndex(Me.txtUserID, 0)
        Me.Controls.SetChildIndex(Me.txtPassword, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtEntityID, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCompanyID As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtCompanyID As TextBoxAcct
    Friend WithEvents txtUserID As TextBoxAcct
    Friend WithEvents txtPassword As TextBoxAcct
    Friend WithEvents Label1 As Label
    Friend WithEvents txtEntityID As TextBoxAcct
End Class
End Namespace
