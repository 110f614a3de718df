' Holds one ledger line's account, date, description, reference and amount for GLBatch, which
' keeps these objects by reference and changes Amount in place when merging. Deleted is a one-way
' flag: Delete sets it and nothing here clears it.
Namespace ACCTivateApp.ACCTivate
Public Class GLTransactionLine

    Private m_AccountID As String
    Private m_TransactionDate As Date
    Private m_Description As String
    Private m_Reference As String
    Private m_Amount As Decimal
    Private m_Deleted As Boolean = False

    Public Property AccountID As String
        Get
            Return m_AccountID
        End Get
        Set(ByVal value As String)
            m_AccountID = value
        End Set
    End Property

    Public Property TransactionDate As Date
        Get
            Return m_TransactionDate
        End Get
        Set(ByVal value As Date)
            m_TransactionDate = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public Property Reference As String
        Get
            Return m_Reference
        End Get
        Set(ByVal value As String)
            m_Reference = value
        End Set
    End Property

    Public Property Amount As Decimal
        Get
            Return m_Amount
        End Get
        Set(ByVal value As Decimal)
            ' Every assignment, including GLBatch's merge additions, goes through SymArithRound
            ' with 2, so the stored amount can differ from the value given.
            m_Amount = SymArithRound(value, 2)    'make sure money is money
        End Set
    End Property

    Public ReadOnly Property Deleted As Boolean
        Get
            Return m_Deleted
        End Get
    End Property

    Public Sub Delete()
        m_Deleted = True
    End Sub

End Class
End Namespace
