' Models an inventory assembly as one transaction with two kinds of detail: a single assembly
' product detail and a set of component details built from that product's component list. The
' assembly detail is the register detail whose TransactionType is "P". Its PropertyChanged event
' drives the rest of the class. A change of product wipes the component details and recreates them
' from tbProductComponent. A change of quantity only rescales the existing components. Saving and
' renumbering pass through to the assembly detail after the base transaction's own handling. A
' matching session class creates these transactions and checks the source type of a loaded
' session.
Imports ACCTivateApp.ACCTivate.Tables

Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.DataExchange


Namespace ACCTivateApp.ACCTivate.Documents

    Public Class InventoryAssemblyTransaction : Inherits InventoryTransaction

        '------------------------------------------------------------------------------------------------------------------
        '   Friend variables
        '------------------------------------------------------------------------------------------------------------------
        Protected Friend Const REG_SOURCE As String = "P"
        Protected Friend Const TYPE_COMPONENT As String = "C"

        '------------------------------------------------------------------------------------------------------------------
        '   Private variables
        '------------------------------------------------------------------------------------------------------------------
        Protected WithEvents m_AssemblyDetail As InventoryAssemblyProductDetail

        '------------------------------------------------------------------------------------------------------------------
        '   Constructors
        '------------------------------------------------------------------------------------------------------------------
        Friend Sub New(ByVal InvSession As InventorySession)
            MyBase.New(InvSession)
            m_AssemblyDetail = New InventoryAssemblyProductDetail(Me)
        End Sub
        ''' <summary>
        ''' Loads an existing transaction. It scans the register's details for this transaction and
        ''' wraps the first row whose TransactionType equals REG_SOURCE as the assembly detail, then
        ''' stops. If no row matches, the field is left unassigned.
        ''' </summary>
        Friend Sub New(ByVal InvSession As InventorySession, ByVal Row As DataRow)
            MyBase.New(InvSession, Row)
            Dim DetailRows As DataRowView() = InvSession.GetAllDetailsByRegNumberTransactionNumber(InvSession.RegNumber, TransactionNumber)
            If DetailRows IsNot Nothing Then
                For Each DetailRow As DataRowView In DetailRows
                    If DetailRow("TransactionType") = REG_SOURCE Then
                        m_AssemblyDetail = New InventoryAssemblyProductDetail(Me, DetailRow.Row)
                        Return
                    End If
                Next
            End If
        End Sub

        '------------------------------------------------------------------------------------------------------------------
        '   Methods
        '------------------------------------------------------------------------------------------------------------------
        Public Shadows Function CreateDetail() As InventoryAssemblyComponentDetail
            Return MyBase.CreateDetail()
        End Function
        Protected Overrides Function CreateDetailInternal(ByVal Row As DataRow) As InventoryDetail
            Return New InventoryAssemblyComponentDetail(Me, Row)
        End Function
        Protected Overrides Function CreateDetailInternal() As InventoryDetail
            Return New InventoryAssemblyComponentDetail(Me)
        End Function

        ''' <summary>
        ''' Property names are compared case-insensitively. A change to product identity regenerates
        ''' every component, while a change to either quantity only rescales the components already
        ''' present.
        ''' </summary>
        Private Sub m_AssemblyDetail_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_AssemblyDetail.PropertyChanged
            If String.Equals(e.PropertyName, "GUIDProduct", StringComparison.InvariantCultureIgnoreCase) OrElse _
                String.Equals(e.PropertyName, "ProductID", StringComparison.InvariantCultureIgnoreCase) Then
                RebuildComponents()
            ElseIf String.Equals(e.PropertyName, "Quantity", StringComparison.InvariantCultureIgnoreCase) OrElse _
                    String.Equals(e.PropertyName, "AssemblyQuantity", StringComparison.InvariantCultureIgnoreCase) Then
                RecomputeQuantities()
            End If
        End Sub
        ''' <summary>
        ''' Replaces the component details with one detail per row of the assembled product's
        ''' component list, then scales them to the current assembly quantities.
        ''' </summary>
        Protected Sub RebuildComponents()
            Dim bMultipleBinLocations As Boolean = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations")

            ' Wipe out existing components.
            Details.ToList.ForEach(Sub(X) X.Delete())

            ' Rows arrive in pc.Sequence order. The per-unit Quantity is written into both
            ' ComponentQuantity and AssemblyComponentQuantity, and RecomputeQuantities later reads
            ' ComponentQuantity as its per-unit base.
            For Each ComponentRow As DataRow In ProductComponents(m_AssemblyDetail.GUIDProduct).Rows
                Dim ComponentDetail As InventoryAssemblyComponentDetail = CreateDetail()
                ComponentDetail.SetVariableQuantity(ComponentRow("VariableQuantity"))
                With ComponentDetail.DataRow
                    .GUIDProduct = ToStringGuid(ComponentRow("GUIDProduct"))
                    .ProductID = CStr2(ComponentRow("ProductID"))
                    .Description = CStr2(ComponentRow("Description"))
                    .GUIDWarehouse = ToStringGuid(ComponentRow("GUIDComponentWarehouse"))
                    .AssemblyComponentQuantity = ZeroIfNull(ComponentRow("Quantity"))
                    .ComponentQuantity = ZeroIfNull(ComponentRow("Quantity"))
                    .Unit = CStr2(ComponentRow("Unit"))
                    ' Bin location fields are copied from the product warehouse row only when the
                    ' MultipleBinLocations option is on; otherwise they are set to empty strings.
                    .Location = If(bMultipleBinLocations, CStr2(ComponentRow("ComponentLocation")), "")
                    .GUIDWHLocation = If(bMultipleBinLocations, ToStringGuid(ComponentRow("GUIDComponentWHLocation")), "")
                End With
            Next
            ' Scaling runs once, after every component row exists, so the new details get their
            ' quantities from the current assembly values.
            RecomputeQuantities()
        End Sub
        ''' <summary>
        ''' For each component, Quantity becomes the negated assembly Quantity times
        ''' ComponentQuantity, and AssemblyQuantity becomes the negated assembly AssemblyQuantity
        ''' times ComponentQuantity, both through MultiplySignificant. For example, a yield of 5 and
        ''' a per-unit 2 give a component Quantity of about -10.
        ''' </summary>
        Protected Sub RecomputeQuantities()
            Dim bConvertVarComponentsToZero As Boolean = Session.Company.GetOptionBool("Inventory", "DefaultVarComponentQtyToZero")

            For Each Detail As InventoryAssemblyComponentDetail In m_Details
                ' With DefaultVarComponentQtyToZero on, a variable-quantity component gets
                ' Quantity 0, but its AssemblyQuantity on the next line is still scaled.
                Dim ComponentQuantity As Decimal = If(bConvertVarComponentsToZero AndAlso Detail.VariableQuantity, _
                                                      0, _
                                                      MultiplySignificant(-ZeroIfNull(m_AssemblyDetail.Quantity), Detail.DataRow("ComponentQuantity")))
                Dim AssemblyComponentQuantity As Decimal = MultiplySignificant(-CDec2(m_AssemblyDetail.AssemblyQuantity, 0D), Detail.DataRow("ComponentQuantity"))
                Detail.DataRow.Quantity = ComponentQuantity
                Detail.DataRow.AssemblyQuantity = AssemblyComponentQuantity
            Next
        End Sub
        ''' <summary>
        ''' The LEFT joins keep every component row even when no product warehouse or product row
        ''' matches; those columns then come back as DBNull. Only rows with ComponentType equal to
        ''' REG_SOURCE are returned. An empty product GUID is replaced by a fixed literal before
        ''' quoting, so the WHERE clause always gets a GUID value.
        ''' </summary>
        Private Function ProductComponents(ByVal GUIDProduct As String) As DataTable
            Dim Sql As String = "SELECT pc.[ComponentType],pc.[ComponentGUIDProduct],pc.[GUIDComponentWarehouse],pc.[Quantity],[ComponentLocation]=pw.[Location],[GUIDComponentWHLocation]=pw.[GUIDWHLocation]," & _
                                "pc.[VariableQuantity],p.[GUIDProduct],p.[ProductID],p.[Description],p.[Unit] " & _
                                "FROM [tbProductComponent] AS pc " & _
                                "LEFT OUTER JOIN [tbProductWarehouse] AS pw ON pw.[GUIDProduct]=pc.[ComponentGUIDProduct] AND pw.[GUIDWarehouse]=pc.[GUIDComponentWarehouse] " & _
                                "LEFT OUTER JOIN [tbProduct] AS p ON p.[GUIDProduct]=pc.[ComponentGUIDProduct] " & _
                                "WHERE pc.[GUIDProduct]=" & DBQuote(If(GUIDProduct = "", "{00000000-0000-0000-0000-000000000000}", GUIDProduct), False) & " " & _
                                    "AND pc.[ComponentType]=" & DBQuote(REG_SOURCE, False) & " " & _
                                "ORDER BY pc.[Sequence]"
            Return Session.Connections.ReturnDataTable(Sql, "ProductComponent", False)
        End Function

        '------------------------------------------------------------------------------------------------------------------
        '   Properties
        '------------------------------------------------------------------------------------------------------------------
        Public Property GUIDProduct() As String
            Get
                Return m_AssemblyDetail.GUIDProduct
            End Get
            Set(ByVal Value As String)
                ' The component rebuild does not happen here. It follows from the detail's
                ' PropertyChanged handler when the detail raises a GUIDProduct change.
                m_AssemblyDetail.GUIDProduct = Value
            End Set
        End Property
        Public Property ProductID() As String
            Get
                Return m_AssemblyDetail.ProductID
            End Get
            Set(ByVal Value As String)
                m_AssemblyDetail.ProductID = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting this writes the same value to both AssemblyQuantity and Quantity, so the yield
        ''' follows it. Setting Yield afterwards changes only Quantity, which lets the two differ.
        ''' </summary>
        Public Property AssemblyQuantity() As Decimal
            Get
                Return m_AssemblyDetail.AssemblyQuantity
            End Get
            Set(ByVal Value As Decimal)
                m_AssemblyDetail.AssemblyQuantity = Value
                m_AssemblyDetail.Quantity = Value
                ' Recomputes explicitly, so components are rescaled whether or not the detail
                ' raises PropertyChanged for these writes.
                RecomputeQuantities()
            End Set
        End Property
        Public Property Yield() As Decimal
            Get
                Return CType(m_AssemblyDetail.Quantity, Decimal)
            End Get
            Set(ByVal Value As Decimal)
                m_AssemblyDetail.Quantity = Value
                RecomputeQuantities()
            End Set
        End Property

        ''' <summary>
        ''' The assembly detail is kept in its own field rather than among the base details. Its
        ''' statements are therefore appended separately, after the base transaction's statements.
        ''' </summary>
        Public Overrides Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList)
            MyBase.GenerateUpdateStatements(Statements)
            m_AssemblyDetail.GenerateUpdateStatements(Statements)
        End Sub
        ''' <summary>
        ''' Renumbers the assembly detail explicitly, because it lives outside the base detail
        ''' collection; otherwise it would keep the old register number.
        ''' </summary>
        Protected Friend Overrides Sub SetRegNumber(ByVal NewRegNumber As Integer)
            MyBase.SetRegNumber(NewRegNumber)
            m_AssemblyDetail.SetRegNumber(NewRegNumber)
        End Sub

        Public Property GUIDOrderDetail() As String
            Get
                Return m_InvTransactionRow.GUIDOrderDetail
            End Get
            Set(ByVal Value As String)
                m_InvTransactionRow.GUIDOrderDetail = Value
            End Set
        End Property

    End Class

    Public Class InventoryAssemblySession : Inherits InventorySession
        Public Sub New(ByVal Session As Session)
            MyBase.New(Session)
        End Sub
        Public Sub New(ByVal Session As Session, ByVal RegNumber As Integer)
            MyBase.New(Session, RegNumber)
            ' A session loaded by number must have REG_SOURCE as its source; any other source
            ' raises an ACCTivateException.
            If m_InvSessionRow.Source <> TransactionType Then
                Throw New ACCTivateException("Inventory session " & CType(RegNumber, String) & " is not a transfer.")
            End If
        End Sub

        Public Overrides ReadOnly Property TransactionType() As String
            Get
                Return InventoryAssemblyTransaction.REG_SOURCE
            End Get
        End Property

        ''' <summary>
        ''' Narrows the base result, which holds because both CreateTransactionInternal overloads
        ''' below build InventoryAssemblyTransaction.
        ''' </summary>
        Public Shadows Function CreateTransaction() As InventoryAssemblyTransaction
            Return MyBase.CreateTransaction()
        End Function
        Protected Overrides Function CreateTransactionInternal(ByVal Row As DataRow) As InventoryTransaction
            Return New InventoryAssemblyTransaction(Me, Row)
        End Function
        Protected Overrides Function CreateTransactionInternal() As InventoryTransaction
            Return New InventoryAssemblyTransaction(Me)
        End Function

        Public Property GUIDOrder() As String
            Get
                Return m_InvSessionRow.GUIDOrder
            End Get
            Set(ByVal Value As String)
                m_InvSessionRow.GUIDOrder = Value
            End Set
        End Property

    End Class

End Namespace
