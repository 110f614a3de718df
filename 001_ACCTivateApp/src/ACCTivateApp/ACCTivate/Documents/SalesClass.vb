Option Explicit On

Namespace ACCTivateApp.ACCTivate.Documents

    ''' <summary>
    ''' Shared helpers that pick a class GUID from one of several sources and return it through the
    ''' ByRef GUIDClass argument.
    ''' </summary>
    Friend Class SalesClass

        ''' <summary>
        ''' SelectType picks the source: P product class, B branch, T customer type, S salesperson,
        ''' L sales category. "" returns True and leaves GUIDClass alone; any other code returns
        ''' False and leaves it alone.
        ''' </summary>
        Public Shared Function SetClass(ByVal Session As Session, ByVal SelectType As String, ByRef GUIDClass As String, ByVal GUIDProductClass As String, _
                          ByVal GUIDBranch As String, ByVal CustomerType As String, _
                          ByVal GUIDSalesperson As String, ByVal SalesCategory As String) As Boolean

            'route to the function for getting the class
            Select Case SelectType
                ' Example: "P" with GUIDProductClass "" goes to GetClassByGUIDProductClass, which
                ' clears GUIDClass and returns True.
                Case "P"
                    Return GetClassByGUIDProductClass(Session, GUIDProductClass, GUIDClass)


                Case "B"
                    Return GetClassByGUIDBranch(Session, GUIDBranch, GUIDClass)


                Case "T"
                    Return GetClassByCustomerType(Session, CustomerType, GUIDClass)


                Case "S"
                    Return GetClassBySalesperson(Session, GUIDSalesperson, GUIDClass)


                Case "L"
                    Return GetClassBySalesCategory(Session, SalesCategory, GUIDClass)


                ' An empty code returns True without touching GUIDClass. The lookups, by contrast,
                ' clear it when their key is empty.
                Case ""
                    Return True

                ' An unrecognized code returns False and never throws, unlike a lookup that
                ' misses.
                Case Else

                    Return False

            End Select

        End Function

        ''' <summary>
        ''' An empty key clears GUIDClass. A miss either throws or returns False, and both leave
        ''' GUIDClass unchanged.
        ''' </summary>
        Private Shared Function GetClassByCustomerType(ByVal Session As Session, ByVal GUIDCustomerType As String, ByRef GUIDClass As String) As Boolean
            ' Only a non-empty key is looked up. For example, CustomerType "" sets GUIDClass to ""
            ' and returns True.
            If GUIDCustomerType <> "" Then
                ' An ADO recordset that is at EOF right after opening holds no matching row.
                Dim CT As ADODB.Recordset = Common.GetCustomerType(Session, False, GUIDCustomerType, "")
                If CT.EOF Then
                    If GUIDCustomerType <> "{00000000-0000-0000-0000-000000000000}" Then
                        Throw New ACCTivateWarningException("Cannot find Customer Type")
                    End If
                    ' This path returns False with GUIDClass unchanged, so the caller sees a
                    ' failure without an exception.
                    Return False
                Else
                    ' Appending "" turns a DBNull field into an empty string, so a customer type
                    ' with no class gives "" instead of an error.
                    GUIDClass = CT.Fields("GUIDClass").Value & ""
                End If
            Else
                GUIDClass = ""
            End If
            Return True
        End Function

        ''' <summary>
        ''' An empty key clears GUIDClass, a miss throws, and a hit copies the record's class (blank
        ''' if it has none). The other lookups below follow the same rules.
        ''' </summary>
        Private Shared Function GetClassBySalesperson(ByVal Session As Session, ByVal GUIDSalesperson As String, ByRef GUIDClass As String) As Boolean
            If GUIDSalesperson <> "" Then

                Dim SalesRow As ADODB.Recordset = Common.GetSalesperson(Session, False, GUIDSalesperson, "", True)
                If SalesRow.EOF Then
                    Throw New ACCTivateWarningException("Invalid Salesperson")
                Else
                    GUIDClass = SalesRow.Fields("GUIDClass").Value & ""
                End If
            Else
                GUIDClass = ""
            End If

            Return True

        End Function

        Private Shared Function GetClassBySalesCategory(ByVal Session As Session, ByVal SalesCategoryID As String, ByRef GUIDClass As String) As Boolean
            If SalesCategoryID <> "" Then
                ' This lookup is keyed by the sales category ID rather than by a GUID, and it
                ' returns Nothing when no row matches.
                Dim SalesCatRow As DataRow = Common.GetProductSalesCategoryBySalesCategory(Session, SalesCategoryID)
                If SalesCatRow Is Nothing Then
                    Throw New ACCTivateWarningException("Cannot find Sales Category " & SalesCategoryID)
                Else
                    ' The appended "" makes a Nothing result from DBGUIDToString an empty string,
                    ' so GUIDClass never comes back as Nothing.
                    GUIDClass = Common.DBGUIDToString(SalesCatRow("GUIDClass")) & ""
                End If
            Else
                GUIDClass = ""
            End If

            Return True
        End Function

        Private Shared Function GetClassByGUIDProductClass(ByVal Session As Session, ByVal GUIDProductClass As String, ByRef GUIDClass As String) As Boolean
            If GUIDProductClass <> "" Then
                ' A product class row returned as Nothing counts as a miss and throws below.
                Dim ProdClassRow As DataRow = Common.GetProductClassByGUIDProductClass(Session, GUIDProductClass)
                If ProdClassRow Is Nothing Then
                    Throw New ACCTivateWarningException("Cannot find Product Class")
                Else
                    GUIDClass = Common.DBGUIDToString(ProdClassRow("GUIDClass")) & ""
                End If
            Else
                GUIDClass = ""
            End If

            Return True

        End Function

        Private Shared Function GetClassByGUIDBranch(ByVal Session As Session, ByVal GUIDBranch As String, ByRef GUIDClass As String) As Boolean
            If GUIDBranch <> "" Then
                ' The branch row comes from Session.Company rather than from Common, but a miss is
                ' handled the same way.
                Dim BranchRow As DataRow = Session.Company.GetBranchRowFromGUIDBranch(GUIDBranch)
                If BranchRow Is Nothing Then
                    ' The key is put into the message so the warning shows which branch was not
                    ' found.
                    Throw New ACCTivateWarningException("Cannot find Branch " & GUIDBranch)
                Else
                    GUIDClass = Common.DBGUIDToString(BranchRow("GUIDClass")) & ""
                End If
            Else
                GUIDClass = ""
            End If

            Return True
        End Function



    End Class


End Namespace
