' A COM-exposed configuration panel that loads and saves the company's Avalara tax settings
' through a session opened from the current user. GetConfigInfo fills the text boxes and checkbox
' from company options stored under the "Avalara" section. SaveConfigInfo writes the trimmed
' values back and stores the checkbox as "1" or "0". A test button passes the current, possibly
' unsaved field values to the tax calculator's connection test and reports the result in a message
' box. A nested item type backs the tax category combo.
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivate.Tax

Namespace ACCTivateApp.ACCTivate
<ComClass(ConfigAvalara.ClassId, ConfigAvalara.InterfaceId, ConfigAvalara.EventsId)>
Public Class ConfigAvalara
    Inherits ConfigControl

    Protected Overrides ReadOnly Property ConfigCaption As String
        Get
            Return "Avalara"
        End Get
    End Property

    Protected Overrides Sub LockEntry()
        MyBase.LockEntry()
    End Sub

    Protected Overrides Sub UnlockEntry()
        MyBase.UnlockEntry()
    End Sub

    Protected Property TaxCategoryListID() As String
        Get
            ' Returns an empty string when nothing is selected; otherwise returns the ListID of
            ' the selected item, which is cast to CategoryItem.
            Return If(TaxItemCombo.SelectedItem Is Nothing, "", DirectCast(TaxItemCombo.SelectedItem, CategoryItem).ListID)
        End Get
        Set(value As String)
            For Each Item As CategoryItem In TaxItemCombo.Items
                ' The match ignores letter case, and the first matching item wins because the
                ' setter returns at once.
                If LCase(Item.ListID) = LCase(value) Then
                    TaxItemCombo.SelectedItem = Item
                    Return
                End If
            Next Item
            ' A value that no item carries clears the selection rather than leaving the previous
            ' one in place.
            TaxItemCombo.SelectedItem = Nothing
        End Set
    End Property
    Protected Overrides Sub GetConfigInfo()
        Using acctivateSession As Session = CType(User.OpenSession(15), Session)
            BackColor = AcctivateColors.Control
            AccountNumberText.Text = acctivateSession.Company.GetOptionStr("Avalara", "AccountNumber")
            LicenseKeyText.Text = acctivateSession.Company.GetOptionStr("Avalara", "LicenseKey")
            URLText.Text = acctivateSession.Company.GetOptionStr("Avalara", "URL")
            CompanyCodeText.Text = acctivateSession.Company.GetOptionStr("Avalara", "CompanyCode")
            ' Only the exact stored string "1" checks the box; any other stored value leaves it
            ' unchecked.
            SyncTaxAsLineCheck.Checked = (acctivateSession.Company.GetOptionStr("Avalara", "SyncTaxAsLine") = "1")
        End Using
    End Sub

    Protected Overrides Sub SaveConfigInfo()
        Using acctivateSession As Session = CType(User.OpenSession(15), Session)
            acctivateSession.Company.SetOption("Avalara", "AccountNumber", Trim(AccountNumberText.Text))
            acctivateSession.Company.SetOption("Avalara", "LicenseKey", Trim(LicenseKeyText.Text))
            acctivateSession.Company.SetOption("Avalara", "URL", Trim(URLText.Text))
            acctivateSession.Company.SetOption("Avalara", "CompanyCode", Trim(CompanyCodeText.Text))
            ' Stored as "1" or "0" to match the comparison GetConfigInfo uses when reading it
            ' back.
            acctivateSession.Company.SetOption("Avalara", "SyncTaxAsLine", If(SyncTaxAsLineCheck.Checked, "1", "0"))

        End Using
    End Sub

    Private Sub TestConnectionButton_Click(sender As Object, e As EventArgs) Handles TestConnectionButton.Click
        Try
            Using acctivateSession As Session = CType(User.OpenSession(15), Session)
                ' Uses the values as typed, trimmed the same way as on save, so a connection can
                ' be checked before saving; any exception counts as a failure.
                AvalaraTaxCalculator.TestConnection(acctivateSession, Trim(AccountNumberText.Text), Trim(LicenseKeyText.Text), Trim(URLText.Text), Trim(CompanyCodeText.Text))
            End Using
        Catch ex As Exception
            MsgBox("Unable to connect to account: " & ex.Message, MsgBoxStyle.OkOnly, Common.ProductName)
            ' Leaving here keeps the success message from showing after a failure.
            Exit Sub
        End Try
        MsgBox("Test succeeded.", MsgBoxStyle.OkOnly, "Connection Test")
    End Sub

    <ComVisible(False)>
    Public Overrides Function Validate() As String
        Return MyBase.Validate()
    End Function

    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            Call MsgLog("ConfigAvalara.New", ex, "")
            ' The failure is logged first, then rethrown so the code creating the control still
            ' sees it.
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' These fixed GUIDs are passed to ComClass as the COM class, interface and events identities,
    ''' so changing them changes how COM clients find this control.
    ''' </summary>
    Public Const ClassId As String = "8FB3F747-28D7-4360-9671-15936A4F3336"
    Public Const InterfaceId As String = "D493D9B0-32DC-4879-821F-CF0BA7346B5F"
    Public Const EventsId As String = "65F9B73F-EBD6-42D6-95E0-5A62C43E6417"

    Protected Class CategoryItem
        Public ID As String
        Public Description As String
        Public ListID As String

        Public Sub New()
            ID = ""
            Description = ""
            ListID = ""
        End Sub
        Public Sub New(ID As String, Description As String, ListID As String)
            Me.ID = ID
            Me.Description = Description
            Me.ListID = ListID
        End Sub
        Public Overrides Function ToString() As String
            ' An item with neither ID nor Description, such as one from the parameterless
            ' constructor, displays as blank instead of " - ".
            If String.IsNullOrEmpty(Me.ID) AndAlso String.IsNullOrEmpty(Me.Description) Then Return ""
            Return String.Format("{0} - {1}", Me.ID, Me.Description)
        End Function
    End Class


    Private Sub ConfigAvalara_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SyncTaxAsLineToolTip.SetToolTip(SyncTaxAsLineCheck, "Check if Avalara is not integrated with QuickBooks.  Uncheck otherwise.")
    End Sub

End Class
End Namespace
