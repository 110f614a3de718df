Imports System.Collections.Generic
Imports ACCTivateApp.ACCTivate.Tables

#Region "View Defintion"
#End Region

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Order-management button. Adds shared builders that produce a complete default &lt;Button&gt;
    ''' XML with a fixed grid column layout for the OrderManagementSummary data set.
    ''' </summary>
    <Serializable()>
    Public Class OrderManagementButton
        Inherits DocumentManagementButton

        ''' <summary>
        ''' Default grid sort: OrderNumber ascending, not grouped. The ButtonXml overloads repeat
        ''' the same text as their optional Sort default.
        ''' </summary>
        Const DefaultColumnSort As String = "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>"


        Sub New(Parent As DocumentManagementBar, Parser As XPathParser, Nav As Xml.XPath.XPathNavigator)
            MyBase.New(Parent, Parser, Nav)
        End Sub

        Sub New(Parent As DocumentManagementBar, Xml As String)
            MyBase.New(Parent, Xml)
        End Sub

        ''' <summary>
        ''' Builds the default XML using the parent's session company, which decides whether the
        ''' CurrencyCode column is included.
        ''' </summary>
        Sub New(Parent As DocumentManagementBar)
            MyBase.New(Parent, ButtonXml(Parent.Session.Company))
        End Sub

        Public Shared Function ButtonXml(Company As Company) As String
            ' Default button: caption "New Button", filter on scheduled or backordered orders, no
            ' amount, and no optional columns.
            Return ButtonXml(Company, GetGUID, "New Button", "[Type] = 'Order' And [OrderStatus] In ('Scheduled', 'Backordered')", "", DefaultColumnSort, "")
        End Function

        Public Shared Function ButtonXml(Company As Company, GUID As String, Description As String, Filter As String, Amount As String, Optional Sort As String = "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", Optional OptionalColumnList As String = "") As String
            ' Split does not trim, so in "WarningIcon, HoldStatus" the second entry " HoldStatus"
            ' matches no name. An empty list gives one "" entry that matches nothing.
            Return ButtonXml(Company, GUID, Description, Filter, Amount, Sort, Split(OptionalColumnList, ","))
        End Function

        Public Shared Function ButtonXml(Company As Company, GUID As String, Description As String, Filter As String, Amount As String, Optional Sort As String = "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", Optional OptionalColumns As List(Of String) = Nothing) As String
            ' A Nothing list is passed on as Nothing, which the array overload turns into an empty
            ' array.
            Return ButtonXml(Company, GUID, Description, Filter, Amount, Sort, If(OptionalColumns Is Nothing, Nothing, OptionalColumns.ToArray))
        End Function

        ''' <summary>
        ''' Assembles the XML as a fixed column sequence with optional columns inserted at set
        ''' points. GUID and Sort are inserted as given, while Description, Amount and Filter go
        ''' through EscapeHTML. The Amount element is left out entirely when Amount is empty.
        ''' </summary>
        Public Shared Function ButtonXml(Company As Company, GUID As String, Description As String, Filter As String, Amount As String, Optional Sort As String = "<Column><FieldName>OrderNumber</FieldName><IsGrouped>False</IsGrouped><SortOrder>Ascending</SortOrder></Column>", Optional OptionalColumns() As String = Nothing) As String
            If OptionalColumns Is Nothing Then OptionalColumns = New String() {}

            Dim Result = "<Button><GUID>" & GUID & "</GUID><Description>" & EscapeHTML(Description, False) & "</Description>" & If(Amount <> "", "<Amount>" & EscapeHTML(Amount, False) & "</Amount>", "")

            Result = Result & "<Query><View>Grid</View><DataSet>OrderManagementSummary</DataSet><Grid>"

            Result = Result & "<Column><FieldName>ScheduledIcon</FieldName><Width>22</Width><Visible>true</Visible></Column>"


            ' Contains here is an exact, case-sensitive match on the column name, so "warningicon"
            ' would not add the column.
            If OptionalColumns.Contains("WarningIcon") Then
                Result = Result & "<Column><FieldName>WarningIcon</FieldName><Width>22</Width><Visible>true</Visible></Column>"
            End If
            If OptionalColumns.Contains("CreditWarningIcon") Then
                Result = Result & "<Column><FieldName>CreditWarningIcon</FieldName><Width>22</Width><Visible>true</Visible></Column>"
            End If
            If OptionalColumns.Contains("ShipmentWarningIcon") Then
                Result = Result & "<Column><FieldName>ShipmentWarningIcon</FieldName><Width>22</Width><Visible>true</Visible></Column>"
            End If
            If OptionalColumns.Contains("PaymentWarningIcon") Then
                Result = Result & "<Column><FieldName>PaymentWarningIcon</FieldName><Width>22</Width><Visible>true</Visible></Column>"
            End If

            ' These key and sort columns are always present but written with Visible false.
            Result = Result & "<Column><FieldName>GUIDOrder</FieldName><Width>76</Width><Visible>false</Visible></Column>" &
"<Column><FieldName>OrderNumberSort</FieldName><Width>111</Width><Visible>false</Visible></Column>" &
"<Column><FieldName>Type</FieldName><Width>75</Width><Visible>false</Visible></Column>" &
"<Column><FieldName>GUIDOrderWorkFlowStatus</FieldName><Width>163</Width><Visible>false</Visible></Column>" &
"<Column><FieldName>OrderNumber</FieldName><Width>92</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>OrderDate</FieldName><Width>75</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>CustomerID</FieldName><Width>80</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>ContactEmailAddress</FieldName><Width>120</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>OrderStatus</FieldName><Width>82</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>WorkflowStatus</FieldName><Width>104</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>RequestedShipDate</FieldName><Width>121</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>ShipmentPromisedDate</FieldName><Width>136</Width><Visible>true</Visible></Column>"



            Result = Result & "<Column><FieldName>SubTotal</FieldName><Width>75</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>SchedSubTotal</FieldName><Width>97</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>Backordered</FieldName><Width>80</Width><Visible>true</Visible></Column>"


            ' A Nothing company is allowed. CurrencyCode is then added only when it is requested
            ' explicitly.
            If (Not Company Is Nothing AndAlso Company.IsMulticurrencyEnabled) OrElse OptionalColumns.Contains("CurrencyCode") Then
                Result = Result & "<Column><FieldName>CurrencyCode</FieldName><Width>92</Width><Visible>true</Visible></Column>"
            End If

            Result = Result & "<Column><FieldName>PO</FieldName><Width>75</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>Reference</FieldName><Width>75</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>BranchID</FieldName><Width>70</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>SoldToName</FieldName><Width>85</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>LocationID</FieldName><Width>75</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>CustomerType</FieldName><Width>93</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>SoldToAddress</FieldName><Width>97</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>ShipToAddress</FieldName><Width>97</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>OriginType</FieldName><Width>75</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>OriginID</FieldName><Width>100</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>Class</FieldName><Width>100</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>SalespersonName</FieldName><Width>110</Width><Visible>true</Visible></Column>"


            Result = Result & "<Column><FieldName>UpdatedBy</FieldName><Width>92</Width><Visible>true</Visible></Column>" &
"<Column><FieldName>UpdatedDate</FieldName><Width>110</Width><Visible>true</Visible></Column>"

            ' HoldStatus and AuthorizedAmount, when requested, come after UpdatedDate as the last
            ' columns.
            If OptionalColumns.Contains("HoldStatus") Then
                Result = Result & "<Column><FieldName>HoldStatus</FieldName><Width>80</Width><Visible>true</Visible></Column>"
            End If

            If OptionalColumns.Contains("AuthorizedAmount") Then
                Result = Result & "<Column><FieldName>AuthorizedAmount</FieldName><Width>110</Width><Visible>true</Visible></Column>"
            End If


            ' Sort goes inside Grid as raw XML, matching how the Sort property reads its inner
            ' XML. The filter text is stored as ActiveFilterString, where FullFilter later parses
            ' it.
            Result = Result & "<Sort>" & Sort & "</Sort><ActiveFilterString>" & EscapeHTML(Filter, False) & "</ActiveFilterString></Grid></Query>"

            Result = Result & "</Button>"

            Return Result
        End Function
    End Class

End Namespace
