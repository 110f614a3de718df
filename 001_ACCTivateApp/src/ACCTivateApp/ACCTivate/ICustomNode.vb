' Contract for a custom filter-editor node built on DevExpress filtering types. It exposes its
' clause operation, extra criteria operands, editable elements and focus state, and has methods to
' rebuild value elements and signal changes.
Imports System
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.XtraEditors.Filtering
Imports Microsoft.Win32


Namespace ACCTivateApp.ACCTivate
	Public Interface ICustomNode
		Property Operation() As ClauseType
		ReadOnly Property AdditionalOperands() As IList(Of CriteriaOperator)

		Sub NodeChanged()
		Property FocusInfo() As FilterControlFocusInfo

		Sub BaseChangeElement(Element As NodeEditableElement, Value As Object)
		Function AddEditableElement(Operation As ElementType, Text As String) As NodeEditableElement
		Sub BuildValueElements()

		ReadOnly Property CanAddCollectionItem() As Boolean
	End Interface
End Namespace
