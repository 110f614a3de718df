Namespace ACCTivateApp.ACCTivateAppInterfaces
	''' <summary>
	''' The Start calls return nothing. Running, ImportComplete, Exception, ProgressMessage,
	''' ProgressPercent and the log rows are read back through separate members.
	''' </summary>
	Public Interface IWebShoppingCartSync
		Sub StartSync()
		Sub StartValidation()
		Sub StartGetSchema(ByVal OrdersXmlSchemaFilepath As String, ByVal CustomersXmlSchemaFilepath As String, ByVal OrderNumber As String, ByVal CustomerID As String)
		ReadOnly Property Exception As Exception
		''' <summary>
		''' GetLockStatus and LockIfUnlocked hand back LogonID and Timestamp through ByRef
		''' parameters instead of a return value. Lock and Unlock take only the user.
		''' </summary>
		Sub GetLockStatus(ByVal User As IUser, ByRef LogonID As String, ByRef Timestamp As String)
		Sub LockIfUnlocked(ByVal User As IUser, ByRef LogonID As String, ByRef Timestamp As String)
		''' <summary>
		''' RecordsetUtilities is read-write, and its type IRecordsetUtilities declares no members.
		''' </summary>
		Property RecordsetUtilities As IRecordsetUtilities
		Sub Lock(ByVal User As IUser)
		Sub Unlock(ByVal User As IUser)
		Sub CancelImport()
		ReadOnly Property Running As Boolean
		ReadOnly Property ImportComplete As Boolean
		ReadOnly Property ProgressMessage As String
		ReadOnly Property ProgressPercent As Integer
		ReadOnly Property LogRowCount As Integer
		''' <summary>
		''' GetLogRow returns every column of one row through ByRef parameters, including an
		''' Exception, while GetLogRowValue returns a single named column as Object.
		''' </summary>
		Sub GetLogRow(ByVal RowIndex As Integer, ByRef Time As Date, ByRef Line As String, ByRef Note As String, ByRef Type As Integer, ByRef Ex As System.Exception)
		Function GetLogRowValue(ByVal RowIndex As Integer, ByVal ColumnName As String) As Object
		''' <summary>
		''' GetXPaths returns an untyped ArrayList and takes the namespaces as an ADODB.Recordset.
		''' </summary>
		Function GetXPaths(ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset) As ArrayList
		Sub UpdateNamespaces(ByVal Session As ISession, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset)
		''' <summary>
		''' UpdateSourceValues takes the same arguments as UpdateNamespaces plus an rsSourceFields
		''' recordset.
		''' </summary>
		Sub UpdateSourceValues(ByVal Session As ISession, ByVal SubdocumentID As String, ByVal SchemaXmlFilepath As String, ByVal rsNamespaces As ADODB.Recordset, ByVal rsSourceFields As ADODB.Recordset)
	End Interface
End Namespace
