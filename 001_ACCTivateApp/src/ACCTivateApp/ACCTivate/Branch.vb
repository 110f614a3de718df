' Reads branch rows from tbBranch and the default branch preference for a session. Rows come back
' as a DataSet table named "Branch" through the session's connections; the default branch comes
' from the company's CustomerInfo options.
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate
Public Class Branch

#Region " Branch Member Functions "

  Public Shared Function GetBranchDataSet(ByVal Session As Session, ByVal ColumnNames As String, ByVal BranchID As String) As DataSet
    Dim BranchCommand As New SqlCommand

    ' An empty column list selects every column. The names go into the SQL text as given, while
    ' BranchID is sent as a parameter.
    If ColumnNames = "" Then ColumnNames = "*"

    With BranchCommand
      .CommandType = CommandType.Text
      .CommandText = "SELECT " & ColumnNames & " FROM tbBranch"
      ' An empty BranchID leaves out the WHERE clause, so every branch is returned.
      If BranchID <> "" Then
        .CommandText = .CommandText & " WHERE BranchID=@BranchID"
        BranchCommand.Parameters.Add("@BranchID", SqlDbType.VarChar, 15)
        BranchCommand.Parameters("@BranchID").Value = BranchID
      End If
    End With

    Return Session.Connections.ReturnDataSet(BranchCommand, "Branch", False)
  End Function

#End Region

#Region " Preference Member Functions "

  Public Shared Function GetDefaultBranch(ByVal Session As Session) As String
    Dim BranchID As String = ""
    ' GetOptionStr fills BranchID by reference; when it returns False, the caller gets Nothing
    ' rather than an empty string.
    If Session.Company.GetOptionStr("CustomerInfo", "DefaultBranchID", BranchID) Then Return BranchID
    Return Nothing
  End Function

#End Region

End Class
End Namespace
