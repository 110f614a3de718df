' Loads one or more shipments, together with their orders, order details, packs and items, from
' the database in one batched query into a DataSet. It then exposes each table and a DataView per
' table sorted on its parent key. The public constructors build and run the SQL, while the Friend
' constructor wraps a DataSet the caller already has. Both paths set m_Data first and then call
' Init, which reads the tables by name from Data.
Imports ACCTivateApp.ACCTivate
Imports ADODB
Imports System.Data
Imports ACCTivateApp.Common
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.Documents
    Public Class ShipmentDataSet
        Protected m_Session As Session
        Protected m_Data As DataSet
        Protected m_ShipmentTable As DataTable
        Protected m_ShipmentOrderTable As DataTable
        Protected m_ShipmentOrderDetailTable As DataTable
        Protected m_ShipmentPackTable As DataTable
        Protected m_ShipmentItemTable As DataTable

        '===================================================================================================================================================================
        Protected m_ShipmentByGUIDShipment As DataView
        ''' <summary>
        ''' Each view is sorted on its parent key column, so the child rows of a given shipment,
        ''' order or pack can be looked up by that GUID.
        ''' </summary>
        Protected m_ShipmentOrderByGUIDShipment As DataView
        Protected m_ShipmentOrderDetailByGUIDShipmentOrder As DataView
        Protected m_ShipmentPackByGUIDShipment As DataView
        Protected m_ShipmentItemByGUIDShipmentPack As DataView

        Public Sub New(Session As Session, GUIDShipment As Guid)
            ' A single GUID is wrapped in a one-element array and goes through the same query
            ' path.
            Me.New(Session, {GUIDShipment})
        End Sub
        Public Sub New(Session As Session, GUIDShipment() As Guid)
            ' Each GUID is turned into a quoted SQL literal and the literals are joined with ", ",
            ' so two shipments give two quoted values separated by a comma and space.
            Dim GUIDShipmentList = Join(GUIDShipment.Map(Function(X) DBQuote(ToStringGuid(X), False)), ", ")
            ' With an empty array the list would be blank; "NULL" keeps the IN clause valid SQL,
            ' and since it matches no row, every SELECT returns zero rows.
            If GUIDShipmentList = "" Then
                GUIDShipmentList = "NULL"
            End If
            ' The table variable holds only the requested GUIDs that exist in tbShipment. Details
            ' are reached through their orders and items through their packs. The five SELECTs run
            ' in the same order as the table names passed to ReturnDataSet, and the two must stay
            ' in step.
            Dim SQL As String = " DECLARE @Shipments TABLE(GUIDShipment UNIQUEIDENTIFIER) " & _
                                " INSERT INTO @Shipments(GUIDShipment) SELECT GUIDShipment FROM tbShipment WHERE GUIDShipment IN (" + GUIDShipmentList + ") " & _
                                " SELECT * FROM tbShipment WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) " & _
                                " SELECT * FROM tbShipmentOrder WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) " & _
                                " SELECT * FROM tbShipmentOrderDetail WHERE GUIDShipmentOrder IN (SELECT GUIDShipmentOrder FROM tbShipmentOrder WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments)) " & _
                                " SELECT * FROM tbShipmentPack WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments) " & _
                                " SELECT * FROM tbShipmentItem WHERE GUIDShipmentPack IN (SELECT GUIDShipmentPack FROM tbShipmentPack WHERE GUIDShipment IN (SELECT GUIDShipment FROM @Shipments))"
            m_Session = Session
            ' These names are how Init finds the tables, so they must match the strings used
            ' there.
            m_Data = Session.Connections.ReturnDataSet(SQL, {"tbShipment", "tbShipmentOrder", "tbShipmentOrderDetail", "tbShipmentPack", "tbShipmentItem"}, False)
            Init()
        End Sub
        ''' <summary>
        ''' For callers that already hold a DataSet; it must contain tables named exactly as Init
        ''' expects.
        ''' </summary>
        Protected Friend Sub New(Session As Session, Data As DataSet)
            m_Session = Session
            m_Data = Data
            Init()
        End Sub
        ''' <summary>
        ''' Looks up tables through Data, so it must run only after m_Data has been assigned.
        ''' </summary>
        Protected Sub Init()
            ' Copy in a bunch of tables for convenience
            m_ShipmentTable = Data.Tables("tbShipment")
            m_ShipmentOrderTable = Data.Tables("tbShipmentOrder")
            m_ShipmentOrderDetailTable = Data.Tables("tbShipmentOrderDetail")
            m_ShipmentPackTable = Data.Tables("tbShipmentPack")
            m_ShipmentItemTable = Data.Tables("tbShipmentItem")

            ' Create a bunch of views for convenience
            m_ShipmentByGUIDShipment = New DataView(m_ShipmentTable, "", "GUIDShipment", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            m_ShipmentOrderByGUIDShipment = New DataView(m_ShipmentOrderTable, "", "GUIDShipment", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            m_ShipmentOrderDetailByGUIDShipmentOrder = New DataView(m_ShipmentOrderDetailTable, "", "GUIDShipmentOrder", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            m_ShipmentPackByGUIDShipment = New DataView(m_ShipmentPackTable, "", "GUIDShipment", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            m_ShipmentItemByGUIDShipmentPack = New DataView(m_ShipmentItemTable, "", "GUIDShipmentPack", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)

        End Sub
        ' Data Table Accessor Properties
        '===================================================================================================================================================================
        ReadOnly Property Data As DataSet
            Get
                Return m_Data
            End Get
        End Property
        ''' <summary>
        ''' Table properties return the same DataTable objects that the DataSet holds, so changes
        ''' made through them change the shared data.
        ''' </summary>
        ReadOnly Property ShipmentTable As DataTable
            Get
                Return m_ShipmentTable
            End Get
        End Property
        ReadOnly Property ShipmentOrderTable As DataTable
            Get
                Return m_ShipmentOrderTable
            End Get
        End Property
        ReadOnly Property ShipmentOrderDetailTable As DataTable
            Get
                Return m_ShipmentOrderDetailTable
            End Get
        End Property
        ReadOnly Property ShipmentPackTable As DataTable
            Get
                Return m_ShipmentPackTable
            End Get
        End Property
        ReadOnly Property ShipmentItemTable As DataTable
            Get
                Return m_ShipmentItemTable
            End Get
        End Property

        ' Index view accessor properties
        '===================================================================================================================================================================
        ReadOnly Property ShipmentByGUIDShipment As DataView
            Get
                ' Views stay live over their tables, so rows added or deleted later still appear
                ' in key order under the same row-state filter.
                Return m_ShipmentByGUIDShipment
            End Get
        End Property
        ReadOnly Property ShipmentOrderByGUIDShipment As DataView
            Get
                Return m_ShipmentOrderByGUIDShipment
            End Get
        End Property
        ReadOnly Property ShipmentOrderDetailByGUIDShipmentOrder As DataView
            Get
                Return m_ShipmentOrderDetailByGUIDShipmentOrder
            End Get
        End Property
        ReadOnly Property ShipmentPackByGUIDShipment As DataView
            Get
                Return m_ShipmentPackByGUIDShipment
            End Get
        End Property
        ReadOnly Property ShipmentItemByGUIDShipmentPack As DataView
            Get
                Return m_ShipmentItemByGUIDShipmentPack
            End Get
        End Property


    End Class

End Namespace
