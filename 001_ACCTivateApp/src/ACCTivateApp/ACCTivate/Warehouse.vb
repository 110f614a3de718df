' Finds the default order, special-order and purchase-order warehouse of the session's default
' branch. Each function returns an empty string when no default branch is set. Each throws when
' the branch row cannot be found, and otherwise reads one GUID column from that row. Three of them
' turn the GUID into a warehouse ID through Company; GetDefaultPOGUIDWarehouse returns the GUID as
' text.
Namespace ACCTivateApp.ACCTivate

Public Class Warehouse

	Public Shared Function GetDefaultOrderWarehouseID(Session As Session) As String
		Dim DefBranch As String = Branch.GetDefaultBranch(Session)

		' An unset default branch is not an error: callers get an empty ID and must handle it.
		If DefBranch <> "" Then
			Dim branchRow As DataRow = Session.Company.GetBranchRowFromGUIDBranch(DefBranch)

			If branchRow IsNot Nothing Then
				Return Session.Company.GetWarehouseIDFromGUIDWarehouse(branchRow("GUIDOrderDefaultWarehouse"))
			Else
				' A branch that is set but missing from the company's branch rows throws a plain
				' System.Exception rather than an ACCTivate exception type.
				Throw New System.Exception("Branch " & DefBranch & " not found.  Open Configuration Management in Desktop ACCTivate, open Configuration Management, go to Customer Options, and set a default branch.")
			End If
		Else
			Return ""
		End If

	End Function

	Public Shared Function GetDefaultSpecialOrderWarehouseID(Session As Session) As String
		Dim DefBranch As String = Branch.GetDefaultBranch(Session)

		If DefBranch <> "" Then
			Dim branchRow As DataRow = Session.Company.GetBranchRowFromGUIDBranch(DefBranch)

			If branchRow IsNot Nothing Then
				' Same steps as the order default, reading the special-order column of the branch
				' row.
				Return Session.Company.GetWarehouseIDFromGUIDWarehouse(branchRow("GUIDSpecialOrderDefaultWarehouse"))
			Else
				Throw New System.Exception("Branch " & DefBranch & " not found.  Open Configuration Management in Desktop ACCTivate, open Configuration Management, go to Customer Options, and set a default branch.")
			End If
		Else
			Return ""
		End If

	End Function


	Public Shared Function GetDefaultPOWarehouseID(Session As Session) As String
		Dim DefBranch As String = Branch.GetDefaultBranch(Session)

		If DefBranch <> "" Then
			Dim branchRow As DataRow = Session.Company.GetBranchRowFromGUIDBranch(DefBranch)

			If branchRow IsNot Nothing Then
				Return Session.Company.GetWarehouseIDFromGUIDWarehouse(branchRow("GUIDPODefaultWarehouse"))
			Else
				Throw New System.Exception("Branch " & DefBranch & " not found.  Open Configuration Management in Desktop ACCTivate, open Configuration Management, go to Customer Options, and set a default branch.")
			End If
		Else
			Return ""
		End If

	End Function


	Public Shared Function GetDefaultPOGUIDWarehouse(Session As Session) As String
		Dim DefBranch As String = Branch.GetDefaultBranch(Session)

		If DefBranch <> "" Then
			Dim branchRow As DataRow = Session.Company.GetBranchRowFromGUIDBranch(DefBranch)

			If branchRow IsNot Nothing Then
				' Returns the GUID itself as text instead of a warehouse ID, with an empty string
				' when the converted value is null.
				Return DefaultIfNull(DBGUIDToString(branchRow("GUIDPODefaultWarehouse")), "")
			Else
				Throw New System.Exception("Branch " & DefBranch & " not found.  Open Configuration Management in Desktop ACCTivate, open Configuration Management, go to Customer Options, and set a default branch.")
			End If
		Else
			Return ""
		End If

	End Function

End Class

End Namespace
