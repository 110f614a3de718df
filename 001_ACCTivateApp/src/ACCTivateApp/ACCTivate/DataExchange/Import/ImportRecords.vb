' Stores import records in a string-keyed dictionary and exposes them both as concrete
' ImportRecord values and through the IImportRecords interface. Both indexers share that
' dictionary and return Nothing for a missing key.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
    Public Class ImportRecords
        Implements IImportRecords

#Region " Instance Record "
        Private m_Records As New Dictionary(Of String, ImportRecord)

        Public Function Contains(ByVal Index As String) As Boolean _
         Implements IImportRecords.Contains
            Return m_Records.ContainsKey(Index)
        End Function

        <CLSCompliant(False)> _
        Default Public Property Item(ByVal Index As String) As ImportRecord
            Get
                Return If(m_Records.ContainsKey(Index), m_Records.Item(Index), Nothing)
            End Get
            Set(ByVal value As ImportRecord)
                ' Assigning to an existing key replaces its record, and a new key adds one.
                m_Records(Index) = value
            End Set
        End Property

        <CLSCompliant(False)> _
        Private Property _Item(ByVal Index As String) As IImportRecord Implements IImportRecords.Item
            Get
                Return If(m_Records.ContainsKey(Index), m_Records.Item(Index), Nothing)
            End Get
            Set(ByVal value As IImportRecord)
                ' The cast throws InvalidCastException for any other IImportRecord implementation,
                ' while Nothing is stored as is.
                m_Records(Index) = CType(value, ImportRecord)
            End Set
        End Property

        ''' <summary>
        ''' The keys are copied into a new ArrayList, so callers can add or remove records while
        ''' looping over the returned list.
        ''' </summary>
        Public Function GetKeys() As ArrayList Implements IImportRecords.GetKeys
            Dim Keys As New ArrayList()
            For Each Key As String In m_Records.Keys
                Keys.Add(Key)
            Next
            Return Keys
        End Function

#End Region

    End Class
End Namespace
