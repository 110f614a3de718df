Imports System.Reflection
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.DataExchange

    ''' <summary>
    ''' Imports the customers of a converted download (customers-acctivate.xml). A customer is
    ''' found by its CustId; one that is not found is created. A customer that fails is logged and
    ''' skipped, and the rest go on.
    ''' </summary>
    Public Class ProcessCustomersFromXML
        Protected m_Session As Session
        Protected m_Template As ShoppingCartTemplate
        Protected m_SyncState As SyncState
        Protected m_Log As Log
        Protected m_Converter As IConvert
        Protected m_ProgressTracker As New ProgressTracker
        Protected m_Cancel As Boolean

        Public Sub New(ByVal Session As Session, ByVal Template As ShoppingCartTemplate, ByVal SyncState As SyncState, ByVal Log As Log, ByVal Converter As IConvert)
            m_Session = Session
            m_Template = Template
            m_SyncState = SyncState
            m_Log = Log
            m_Converter = Converter
        End Sub

        Public ReadOnly Property ProgressTracker As ProgressTracker
            Get
                Return m_ProgressTracker
            End Get
        End Property

        ''' <summary>
        ''' Stops the import before the next record.
        ''' </summary>
        Public Sub Cancel()
            m_Cancel = True
        End Sub

        Public Shared Function LoadXMLFile(ByVal Filepath As String) As CustomersFromXML
            Using Reader As Xml.XmlReader = Xml.XmlReader.Create(Filepath)
                Return CType(New XmlSerializer(GetType(CustomersFromXML)).Deserialize(Reader), CustomersFromXML)
            End Using
        End Function

        ''' <summary>
        ''' Returns False when canceled. Without WriteToDb the customers are only validated.
        ''' </summary>
        Public Function ProcessXMLFile(ByVal Customers As CustomersFromXML, ByVal WriteToDb As Boolean) As Boolean
            If Customers.Customers Is Nothing Then Return True
            Dim State As New ImportState(m_Session, m_Log, m_Template, "customer", m_Converter)
            For i As Integer = 0 To Customers.Customers.Count - 1
                If m_Cancel Then Return False
                Dim Source As XmlSchema.Customer = Customers.Customers(i)
                m_ProgressTracker.SetProgress("Customer " & Source.CustId, i, Customers.Customers.Count)
                Using m_Log.Context.OpenIDSection(Source.CustId)
                    Try
                        Dim Customer As Documents.Customer
                        If Source.CustId <> "" AndAlso Documents.Customer.GetGUIDCustomerFromCustomerID(m_Session, Source.CustId) IsNot Nothing Then
                            Customer = Documents.Customer.LoadByCustomerID(m_Session, Source.CustId)
                        Else
                            Customer = New Documents.Customer(m_Session)
                            Customer.GUIDTemplate = m_Template.GUIDTemplate
                        End If
                        Customer.Log = m_Log
                        SetFields(State, m_Converter, Customer, "tbCustomer", Source.ApplyConversions(State, Customer.InDatabase))
                        If WriteToDb Then
                            ' A new customer waits for the Intacct sync that follows the import.
                            If Not Customer.InDatabase AndAlso m_SyncState IsNot Nothing Then m_SyncState.PendingIntacctCustomers.Add(Customer)
                            Customer.Update(m_SyncState IsNot Nothing)
                        End If
                    Catch Ex As Exception
                        m_Log.LogException(Ex)
                    End Try
                End Using
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sets every String field of Source on the writable member of Target with the same name, or
        ''' with the name that follows it in Renames ("LineID", "WebOrderLineID"). Fields with no such
        ''' member, and empty values, are left out. Conversions are applied by the caller.
        ''' </summary>
        Friend Shared Sub SetFields(ByVal State As ImportState, ByVal Converter As IConvert, ByVal Target As Documents.IBusinessLogicObject, ByVal Table As String, ByVal Source As Object, ByVal ParamArray Renames() As String)
            For Each Field As FieldInfo In Source.GetType.GetFields()
                If Field.FieldType Is GetType(String) Then
                    Dim i As Integer = Array.IndexOf(Renames, Field.Name)
                    Dim Name As String = If(i >= 0 AndAlso i Mod 2 = 0, Renames(i + 1), Field.Name)
                    Dim Members() As MemberInfo = Target.GetType.GetMember(Name)
                    If Members.Length > 0 AndAlso (TypeOf Members(0) Is FieldInfo OrElse (TypeOf Members(0) Is PropertyInfo AndAlso DirectCast(Members(0), PropertyInfo).CanWrite)) Then
                        State.SetProperty(Target, Converter, Table, Field.Name, Field.GetValue(Source), Name, False)
                    End If
                End If
            Next
        End Sub
    End Class

End Namespace
