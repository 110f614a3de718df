' Handle for one nesting level of a Connections transaction. BeginTransaction creates it closed,
' raises the depth and then calls Open. Commit passes the level to CommitTransaction, while Close
' or Dispose without Commit passes it to RollbackTransaction. Closed keeps a committed level from
' also being rolled back.
Namespace ACCTivateApp.ACCTivate
  Public Class Transaction
    Implements IDisposable, ACCTivateApp.ACCTivateAppInterfaces.ITransaction

#Region "Connection Lifetime..."
    Private Connections As Connections
    Private Closed As Boolean

    Friend Sub New(ByVal Connections As Connections)
      Me.Connections = Connections
      ' Starts closed, so a Transaction whose BeginTransaction failed rolls nothing back when
      ' disposed.
      Me.Closed = True
    End Sub

    Public Sub Commit()
      Me.Connections.CommitTransaction()
      Me.Closed = True
    End Sub

    Friend Sub Open()
      Me.Closed = False
    End Sub

    Public Sub Close()
      If Not Closed Then
        Me.Connections.RollbackTransaction()
        Me.Closed = True
      End If
    End Sub
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Me.Close()
        End If
      End If
      Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class
End Namespace
