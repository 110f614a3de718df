Namespace ACCTivateApp.ACCTivateAppInterfaces
	Public Interface IConnections
		Function BeginTransaction() As ITransaction
		''' <summary>
		''' Cmd is Object, and cursor, lock and command settings use ADODB enums; DisconnectedSet
		''' defaults to False unless the caller passes True.
		''' </summary>
		Function ReturnRS(ByVal Cmd As Object, ByVal CursorType As ADODB.CursorTypeEnum, ByVal CursorLocation As ADODB.CursorLocationEnum, ByVal LockType As ADODB.LockTypeEnum, ByVal CommandType As ADODB.CommandTypeEnum, Optional ByVal DisconnectedSet As Boolean = False) As ADODB.Recordset
	End Interface
End Namespace
