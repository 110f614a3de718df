' Contract for a database-backed record wrapping a DataRow. Callers set values by property name,
' with an IConvert for conversions, and mark rows with Delete. Changes are saved either by Update
' or by adding statements to a caller's ArrayList.
Option Strict On
Option Explicit On

Namespace ACCTivateApp.ACCTivate.Documents
	Public Interface IBusinessLogicObject
		Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal DateTimeConverter As DataExchange.IConvert)
		ReadOnly Property Session() As Session
		ReadOnly Property Log() As DataExchange.Log
		ReadOnly Property InDatabase() As Boolean
		ReadOnly Property MarkedAsDeleted() As Boolean
		ReadOnly Property DataRow() As DataRow
		Sub Delete()
		Sub GenerateUpdateStatements(ByVal Statements As System.Collections.ArrayList)
		Sub Update()
	End Interface
End Namespace
