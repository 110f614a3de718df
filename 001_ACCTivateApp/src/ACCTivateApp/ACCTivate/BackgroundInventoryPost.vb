' Posts one inventory transaction on a background thread through the inherited reporter.
' StartPostInventoryTransaction stores the register number and the rollback flag in fields, then
' passes PostInventoryTransactionSubroutine to Start. That subroutine later runs on the worker
' thread, opens a session, and hands the stored number and the reporter to
' Inventory.PostInventoryTransaction.
Option Explicit On

Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate
Public Class BackgroundInventoryPost
    Inherits BackgroundProcessReporter
    Implements ACCTivateAppInterfaces.IBackgroundInventoryPost

    Private Parameters As Object()

    Public Sub New(User As User)
        MyBase.New(User)
    End Sub

#Region "Start Methods"
    Public Sub StartPostInventoryTransaction(RegNumber As Integer, RollbackOnWarnings As Boolean)
        ' The base ThreadProcess reads this after the post returns. When True, any new warning
        ' keeps the run from being marked completed.
        m_RollbackOnWarnings = RollbackOnWarnings
        ' Must be set before Start, because the worker thread reads Parameters(0) when it runs.
        Parameters = {RegNumber}
        Start(AddressOf PostInventoryTransactionSubroutine)
    End Sub

    <CLSCompliant(False)>
    Public Sub StartPostInventoryTransaction_ComInterop(RegNumber As Integer, Optional RollbackOnWarnings As Boolean = False)
        StartPostInventoryTransaction(RegNumber, RollbackOnWarnings)
    End Sub

    Private Sub IBackgroundInventoryPost_StartPostInventoryTransaction(RegNumber As Integer, RollbackOnWarnings As Boolean) Implements ACCTivateAppInterfaces.IBackgroundInventoryPost.StartPostInventoryTransaction
        Me.StartPostInventoryTransaction_ComInterop(RegNumber, RollbackOnWarnings)
    End Sub

#End Region

#Region "Subroutines"
    Private Sub PostInventoryTransactionSubroutine(Process As BackgroundProcessReporter)

        Using Session = Me.User.OpenSession(15)
            Inventory.PostInventoryTransaction(Session, Parameters(0), Process)
        End Using
    End Sub

#End Region


End Class
End Namespace
