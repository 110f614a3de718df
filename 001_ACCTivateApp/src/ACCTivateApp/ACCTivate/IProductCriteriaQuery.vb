' Contracts that return ADODB recordsets of products matching a Hashtable of qualifiers. The
' finder keeps the customer key as a property instead of taking it as an argument. Its Search
' method can report, through a ByRef flag, whether several products matched.
Option Strict On
Imports System.Collections
Imports ADODB

Namespace ACCTivateApp.ACCTivate
    <System.CLSCompliant(False)> _
    Public Interface IProductCriteriaQuery
        Function GetProductRS(ByVal Qualifiers As Hashtable, ByVal IDCustomer As String) As Recordset
    End Interface

    <System.CLSCompliant(False)> _
    Public Interface IProductFinder
        Property CustomerPK() As String
        Function GetProductRS(ByVal Qualifiers As Hashtable) As Recordset
        Function Search(ByVal Qualifiers As Hashtable, Optional ByRef HasMultipleMatches As Boolean = False) As Recordset
    End Interface

End Namespace
