Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Finds products from an EDI line's qualifiers. The search order is a comma list such as
''' "CustomerProductID=@EDI_BP,ProductID=@EDI_VP": each entry whose qualifier (BP, VP, UP...) the
''' line carries is tried in turn, and the first that matches gives the result. p is the product with
''' its alternate ID and UPC (the Product view).
''' </summary>
<CLSCompliant(False)>
Public Class ProductFinder
    Implements IProductFinder

    Private m_Connection As ADODB.Connection
    Private m_SearchOrder As String
    Private m_SelectClause As String

    Sub New(Session As Session, SearchOrder As String, SelectClause As String)
        m_Connection = Session.Connections.ConnectionADODB
        m_SearchOrder = SearchOrder
        m_SelectClause = SelectClause
    End Sub

    ''' <summary>
    ''' The customer whose own product IDs (tbProductCustomer) the CustomerProductID column reads.
    ''' </summary>
    Public Property CustomerPK As String = "" Implements IProductFinder.CustomerPK

    ''' <summary>
    ''' Returns the rows of the first search that finds any, or Nothing when none does.
    ''' </summary>
    Public Function GetProductRS(Qualifiers As Hashtable) As ADODB.Recordset Implements IProductFinder.GetProductRS
        For Each Entry As String In m_SearchOrder.Split(","c)
            Dim Pair() As String = Entry.Split("="c)
            If Pair.Length < 2 Then Continue For
            Dim Column As String = Pair(0).Trim
            Dim Qualifier As String = Pair(1).Trim.Replace("@EDI_", "")
            If Not Qualifiers.ContainsKey(Qualifier) OrElse CStr(Qualifiers(Qualifier)).Trim = "" Then Continue For

            Dim CMD As New ADODB.Command
            With CMD
                .CommandText = "SELECT " & m_SelectClause &
                    " FROM [dbo].[Product] p LEFT JOIN [dbo].[tbProductCustomer] pc ON pc.[GUIDProduct]=p.[GUIDProduct] AND pc.[GUIDCustomer]=?" &
                    " WHERE " & If(Column.Equals("CustomerProductID", StringComparison.OrdinalIgnoreCase), "pc", "p") & ".[" & Column.Replace("]", "]]") & "]=?"
                .Parameters.Append(.CreateParameter("GUIDCustomer", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 38, If(CustomerPK = "", CObj(DBNull.Value), CustomerPK)))
                .Parameters.Append(.CreateParameter("Value", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, CStr(Qualifiers(Qualifier)).Trim))
                .ActiveConnection = m_Connection
            End With
            Dim RS As New ADODB.Recordset
            RS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            RS.Open(CMD, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)
            If Not RS.EOF Then Return RS
            RS.Close()
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Like GetProductRS, but a search that finds more than one product gives no result and sets
    ''' HasMultipleMatches.
    ''' </summary>
    Public Function Search(Qualifiers As Hashtable, Optional ByRef HasMultipleMatches As Boolean = False) As ADODB.Recordset Implements IProductFinder.Search
        Dim RS As ADODB.Recordset = GetProductRS(Qualifiers)
        HasMultipleMatches = RS IsNot Nothing AndAlso RS.RecordCount > 1
        If HasMultipleMatches Then Return Nothing
        Return RS
    End Function

End Class
End Namespace
