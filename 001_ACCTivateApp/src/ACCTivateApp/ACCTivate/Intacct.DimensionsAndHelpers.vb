Imports System.Reflection
Imports System.Xml.Serialization
Imports ACCTivateApp.ACCTivate.IntacctXML
Imports ACCTivateApp.ACCTivate.IntacctXML.Response
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Data.SqlClient
Imports System.Threading

Namespace ACCTivateApp.ACCTivate
Partial Public Class Intacct
    Implements IIntacct

#Region "Private member variables"
    ''' <summary>
    ''' Credentials and company and entity identifiers for Intacct. CopyCompanyInfo writes all four
    ''' into the company's Intacct options, passing the password through Common.EncryptPassword
    ''' first.
    ''' </summary>
    Private m_UserID As String
    Private m_Password As String
    Private m_CompanyID As String
    Private m_EntityID As String
    ''' <summary>
    ''' Header that LogSyncWarning hands to ErrorLog.MsgLog with every warning message.
    ''' </summary>
    Private m_LogHeader As ILogHeader
    ''' <summary>
    ''' LogSyncWarning sets this to True each time a warning is logged.
    ''' </summary>
    Private m_bHaveWarnings As Boolean
#End Region


#Region "Private helper functions"
    ''' <summary>
    ''' Inserts one tbJournal header row on m_cn inside Transaction and returns its new GUID. The
    ''' reference number comes from the "Journal" counter through Common.GetNextNumber. The memo is
    ''' chosen from the one-letter SessionType.
    ''' </summary>
    Private Function CreateJournal(ByVal TransactionDate As Date, ByVal SessionType As String) As Guid
        Dim RefNumber As String = Common.GetNextNumber(m_cn, Nothing, "Journal", True)
        ' Cut to at most 11 characters to fit the VarChar(11) @RefNumber parameter. A 13-character
        ' number keeps its first 11; a shorter one is left whole.
        RefNumber = Left(RefNumber, 11)

        Dim GuidJournal As Guid = Guid.NewGuid

        ' Each known session code appends its description to this prefix, so "R" gives "Acctivate
        ' Inventory Receipt".
        Dim Memo As String = "Acctivate "

        Select Case SessionType
            Case "A"
                Memo &= "Inventory Adjustment"

            Case "I"
                Memo &= "Inventory Issue"

            Case "N"
                Memo &= "Inventory Count"

            Case "P"
                Memo &= "Inventory Assembly"

            Case "R"
                Memo &= "Inventory Receipt"

            Case "L"
                Memo &= "Landed Cost"

            Case "S"
                Memo &= "Cost of Goods Sold"

            Case "V"
                Memo &= "Inventory Balance Adjustment"

            Case "X"
                Memo &= "Inventory Transfer"

            ' Case Else assigns rather than appends, so an unrecognised code such as "Z" gives
            ' just "Acctivate Transaction".
            Case Else
                Memo = "Acctivate Transaction"

        End Select

        ' TimeCreated and TimeModified come from the server clock through GetDate(). The command
        ' is enlisted in Transaction, so the row shares that transaction's outcome.
        Dim cmd As New SqlClient.SqlCommand("INSERT INTO tbJournal (GUIDJournal,TxnDate,RefNumber,Memo,TimeCreated,TimeModified) VALUES (@GUIDJournal,@TxnDate,@RefNumber,@Memo,GetDate(),GetDate())", m_cn, Transaction)

        With cmd.Parameters
            .Add("@GUIDJournal", SqlDbType.UniqueIdentifier).Value = GuidJournal
            .Add("@TxnDate", SqlDbType.DateTime).Value = TransactionDate
            .Add("@RefNumber", SqlDbType.VarChar, 11).Value = RefNumber
            .Add("@Memo", SqlDbType.VarChar, 4000).Value = Memo
        End With

        cmd.ExecuteNonQuery()
        Return GuidJournal
    End Function

    ''' <summary>
    ''' Captures the insert, update and delete commands the builder generates, assigns them to the
    ''' adapter, then disposes the builder. From then on the adapter keeps these fixed commands, so
    ''' SyncDimension can edit InsertCommand's text and parameters without the builder regenerating
    ''' them.
    ''' </summary>
    Private Sub DisconnectCommandBuilder(ByVal da As System.Data.Common.DbDataAdapter, ByVal builder As System.Data.Common.DbCommandBuilder)
        ' All three Get*Command calls run before Dispose, while the builder is still tied to the
        ' adapter's SelectCommand it generates from.
        Dim UpdateCommand As System.Data.Common.DbCommand = builder.GetUpdateCommand
        Dim DeleteCommand As System.Data.Common.DbCommand = builder.GetDeleteCommand
        Dim InsertCommand As System.Data.Common.DbCommand = builder.GetInsertCommand
        builder.Dispose()
        da.UpdateCommand = UpdateCommand
        da.DeleteCommand = DeleteCommand
        da.InsertCommand = InsertCommand
    End Sub
#End Region

#Region "Intacct Master Data Entities to Synchronize"

    'Classes: Custom Segments
    Public Function SyncClasses_Full() As Boolean
        ' Every Intacct class, reshaped into the shared seven-column dimension layout, is
        ' reconciled against tbDimension rows of type "Class".
        Dim dt As DataTable = GetClassListDT()

        ' "Class" is the DimensionType value filtered and written in tbDimension; "Classes" is the
        ' table name passed on to SyncDT.
        Return SyncDimension(dt, "Class", "Classes")
    End Function

    Public Function GetClassList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.[class]) Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct.GetClassList
        ' Builds an unfiltered query (Nothing criteria), submits it, and casts every returned item
        ' to the class type.
        Dim cmd As IntacctRequest = GetIntacctRequest(False)

        cmd.AppendClassListQuery(Nothing)

        Dim result As ACCTivateApp.ACCTivate.IntacctXML.Response.result = cmd.Submit(True)
        ' A response with no data element gives an empty list instead of Nothing, so
        ' GetClassListDT can loop without a null check.
        If (result.data Is Nothing) Then
            Return New List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.[class])
        Else
            Return GetResultData(result).Items.Cast(Of ACCTivateApp.ACCTivate.IntacctXML.Response.[class]).ToList
        End If
    End Function

    Public Function GetClassListDT() As DataTable
        Dim ClassList As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.[class]) = GetClassList()

        Dim dt As New DataTable
        With dt.Columns
            ' Same seven columns, lengths and order as the location, department and project
            ' tables, because SyncDimension treats each one alike as dtIntacct. _Status and
            ' _GUIDDimension are left DBNull by the loop below.
            .Add("DimensionID", GetType(String)).MaxLength = 80
            .Add("Description", GetType(String)).MaxLength = 200
            .Add("ParentID", GetType(String)).MaxLength = 80
            .Add("Active", GetType(Boolean))
            .Add("TimeModified", GetType(Date))
            .Add("_Status", GetType(Integer))
            .Add("_GUIDDimension", GetType(Guid))
        End With

        For Each c As ACCTivateApp.ACCTivate.IntacctXML.Response.[class] In ClassList
            Dim dr As DataRow = dt.NewRow
            With c
                ' Classes use key as DimensionID and description as Description.
                dr("DimensionID") = .key
                dr("Description") = .description
                ' Comparing Nothing with "" is True in VB, so both empty and missing parentid
                ' become DBNull; "100" stays "100".
                dr("ParentID") = If(.parentid <> "", .parentid, DBNull.Value)
                ' Active is True only for the exact lowercase "active"; "inactive", "Active" or an
                ' empty status all give False.
                dr("Active") = .status = "active"
                ' ToDate(String) returns DBNull when whenmodified doesn't parse, so the row still
                ' loads, just without a timestamp.
                dr("TimeModified") = ToDate(.whenmodified)
            End With
            dt.Rows.Add(dr)
        Next

        Return dt
    End Function

    'Locations: Custom Segments
    Public Function SyncLocations_Full() As Boolean
        Dim dt As DataTable = GetLocationListDT()

        ' Same flow as SyncClasses_Full, with DimensionType "Location".
        Return SyncDimension(dt, "Location", "Locations")
    End Function

    Public Function GetLocationList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.location) Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct.GetLocationList
        Dim cmd As IntacctRequest = GetIntacctRequest(False)

        ' Unfiltered location query; a response with no data element gives an empty list.
        cmd.AppendLocationListQuery(Nothing)

        Dim result As ACCTivateApp.ACCTivate.IntacctXML.Response.result = cmd.Submit(True)
        If (result.data Is Nothing) Then
            Return New List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.location)
        Else
            Return GetResultData(result).Items.Cast(Of ACCTivateApp.ACCTivate.IntacctXML.Response.location).ToList
        End If
    End Function

    Public Function GetLocationListDT() As DataTable
        Dim LocationList As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.location) = GetLocationList()

        Dim dt As New DataTable
        With dt.Columns
            .Add("DimensionID", GetType(String)).MaxLength = 80
            .Add("Description", GetType(String)).MaxLength = 200
            .Add("ParentID", GetType(String)).MaxLength = 80
            .Add("Active", GetType(Boolean))
            .Add("TimeModified", GetType(Date))
            .Add("_Status", GetType(Integer))
            .Add("_GUIDDimension", GetType(Guid))
        End With

        For Each l As ACCTivateApp.ACCTivate.IntacctXML.Response.location In LocationList
            Dim dr As DataRow = dt.NewRow
            With l
                ' Locations take DimensionID from locationid and Description from name.
                dr("DimensionID") = .locationid
                dr("Description") = .name
                dr("ParentID") = If(.parentid <> "", .parentid, DBNull.Value)
                dr("Active") = .status = "active"
                dr("TimeModified") = ToDate(.whenmodified)
            End With
            dt.Rows.Add(dr)
        Next

        Return dt
    End Function

    'Departments: Custom Segments
    Public Function SyncDepartments_Full() As Boolean
        Dim dt As DataTable = GetDepartmentListDT()

        ' Same flow as SyncClasses_Full, with DimensionType "Department".
        Return SyncDimension(dt, "Department", "Departments")
    End Function

    Public Function GetDepartmentList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.department) Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct.GetDepartmentList
        Dim cmd As IntacctRequest = GetIntacctRequest(False)

        ' Unfiltered department query; a response with no data element gives an empty list.
        cmd.AppendDepartmentListQuery(Nothing)

        Dim result As ACCTivateApp.ACCTivate.IntacctXML.Response.result = cmd.Submit(True)
        If result.data Is Nothing Then
            Return New List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.department)
        Else
            Return GetResultData(result).Items.Cast(Of ACCTivateApp.ACCTivate.IntacctXML.Response.department).ToList
        End If
    End Function

    Public Function GetDepartmentListDT() As DataTable
        Dim DepartmentList As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.department) = GetDepartmentList()

        Dim dt As New DataTable
        With dt.Columns
            .Add("DimensionID", GetType(String)).MaxLength = 80
            .Add("Description", GetType(String)).MaxLength = 200
            .Add("ParentID", GetType(String)).MaxLength = 80
            .Add("Active", GetType(Boolean))
            .Add("TimeModified", GetType(Date))
            .Add("_Status", GetType(Integer))
            .Add("_GUIDDimension", GetType(Guid))
        End With

        For Each d As ACCTivateApp.ACCTivate.IntacctXML.Response.department In DepartmentList
            Dim dr As DataRow = dt.NewRow
            With d
                ' Departments take DimensionID from departmentid and Description from title.
                dr("DimensionID") = .departmentid
                dr("Description") = .title
                dr("ParentID") = If(.parentid <> "", .parentid, DBNull.Value)
                dr("Active") = .status = "active"
                dr("TimeModified") = ToDate(.whenmodified)
            End With
            dt.Rows.Add(dr)
        Next

        Return dt
    End Function

    'Projects: Custom Segments
    Public Function SyncProjects_Full() As Boolean
        Dim dt As DataTable = GetProjectListDT()

        ' Same flow as SyncClasses_Full, with DimensionType "Project".
        Return SyncDimension(dt, "Project", "Projects")
    End Function

    Public Function GetProjectList() As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.project) Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct.GetProjectList
        Dim cmd As IntacctRequest = GetIntacctRequest(False)

        ' Unfiltered project query; a response with no data element gives an empty list.
        cmd.AppendProjectListQuery(Nothing)

        Dim result As ACCTivateApp.ACCTivate.IntacctXML.Response.result = cmd.Submit(True)
        If result.data Is Nothing Then
            Return New List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.project)
        Else
            Return GetResultData(result).Items.Cast(Of ACCTivateApp.ACCTivate.IntacctXML.Response.project).ToList
        End If
    End Function


    Public Function GetProjectListDT() As DataTable
        Dim ProjectList As List(Of ACCTivateApp.ACCTivate.IntacctXML.Response.project) = GetProjectList()

        Dim dt As New DataTable
        With dt.Columns
            .Add("DimensionID", GetType(String)).MaxLength = 80
            .Add("Description", GetType(String)).MaxLength = 200
            .Add("ParentID", GetType(String)).MaxLength = 80
            .Add("Active", GetType(Boolean))
            .Add("TimeModified", GetType(Date))
            .Add("_Status", GetType(Integer))
            .Add("_GUIDDimension", GetType(Guid))
        End With

        For Each p As ACCTivateApp.ACCTivate.IntacctXML.Response.project In ProjectList
            Dim dr As DataRow = dt.NewRow
            With p
                ' Projects take DimensionID from key and Description from name.
                dr("DimensionID") = .key
                dr("Description") = .name
                dr("ParentID") = If(.parentid <> "", .parentid, DBNull.Value)
                dr("Active") = .status = "active"
                dr("TimeModified") = ToDate(.whenmodified)
            End With
            dt.Rows.Add(dr)
        Next

        Return dt
    End Function


    ''' <summary>
    ''' Loads the tbDimension rows of one DimensionType into dt, passes dt and dtIntacct to SyncDT,
    ''' then writes dt's pending row changes back through the adapter. It returns True on every path
    ''' that finishes; failures surface as exceptions.
    ''' </summary>
    Private Function SyncDimension(ByVal dtIntacct As DataTable, ByVal DimensionType As String, ByVal TableName As String) As Boolean
        Dim dt As DataTable
        Dim da As SqlClient.SqlDataAdapter
        Dim cmd As SqlClient.SqlCommand
        Dim builder As SqlClient.SqlCommandBuilder
        Dim sql As String
        Dim InsertCommand As String

        ' The Using block disposes sd even if any step inside throws.
        Dim sd As New SyncDT(m_Session)

        Using sd
            ' DimensionType is filtered on but not selected, so the insert the builder generates
            ' lacks it until it is patched below.
            sql = "SELECT GUIDDimension,DimensionID,Description,ParentID,Active,TimeModified FROM tbDimension WHERE DimensionType=@DimensionType"
            cmd = New SqlClient.SqlCommand(sql, m_cn, Transaction)
            cmd.Parameters.Add("@DimensionType", SqlDbType.VarChar).Value = DimensionType

            dt = New DataTable
            da = New SqlClient.SqlDataAdapter(cmd)
            builder = New SqlClient.SqlCommandBuilder(da)
            ' FillSchema copies the source key and column constraints onto dt before the rows
            ' load.
            da.FillSchema(dt, SchemaType.Source)
            da.Fill(dt)
            DisconnectCommandBuilder(da, builder)

            InsertCommand = da.InsertCommand.CommandText
            ' Text patch that adds DimensionType in front of the first column and first value. For
            ' example, "([GUIDDimension], [DimensionID]...) VALUES (@p1, @p2..." becomes
            ' "([DimensionType],[GUIDDimension], [DimensionID]...) VALUES (@DimensionType,@p1,
            ' @p2...". If either pattern is absent, Replace leaves the text unchanged.
            InsertCommand = InsertCommand.Replace("([GUIDDimension]", "([DimensionType],[GUIDDimension]").Replace("VALUES (", "VALUES (@DimensionType,")
            da.InsertCommand.CommandText = InsertCommand
            ' A fixed value with no SourceColumn, so every row inserted by this call gets this
            ' DimensionType.
            da.InsertCommand.Parameters.Add("@DimensionType", SqlDbType.VarChar).Value = DimensionType

            ' Receives dt, dtIntacct, table names, GUIDDimension as the GUID column, DimensionID
            ' as the match column and TimeModified as the time column. Whatever row states dt
            ' holds afterwards are what da.Update sends.
            sd.nn(Of String)(dt, dtIntacct, TableName, "tbDimension", "GUIDDimension", "DimensionID", "", "TimeModified", SyncDT.SyncDirection.FromOther, True, "", SyncDT.SyncOptions.None, Nothing, Nothing)

            ' Sends each Added, Modified or Deleted row in dt through the captured commands, which
            ' inherit m_cn and Transaction from the select command.
            da.Update(dt)
        End Using

        Return True
    End Function

    ''' <summary>
    ''' Builds a fixed list of eight core dimension types and passes it to SyncDT with the current
    ''' tbDimensionType rows, then saves dt. It returns True on every path that finishes.
    ''' </summary>
    Public Function SyncDimensionTypes() As Boolean
        Using sd As New SyncDT(m_Session)
            Dim cmd As New SqlClient.SqlCommand("SELECT * FROM tbDimensionType", m_cn, Transaction)
            Dim dt As New DataTable
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            ' This builder stays attached to da for the whole block, so da.Update uses the
            ' commands it generates.
            Dim builder As New SqlClient.SqlCommandBuilder(da)

            da.Fill(dt)
            ' Clone copies only the columns, giving an empty table with tbDimensionType's shape to
            ' hold the core list.
            Dim dtIntacct As DataTable = dt.Clone
            Dim CoreDimensions() As String = {"Department", "Location", "Customer", "Vendor", "Employee", "Item", "Class", "Project"}
            For i As Integer = 0 To CoreDimensions.Length - 1
                Dim dr As DataRow = dtIntacct.NewRow
                dr("DimensionType") = CoreDimensions(i)
                dr("DimensionName") = CoreDimensions(i)
                ' Sequence is the array index, so "Department" gets 0 and "Project" gets 7.
                dr("Sequence") = i
                dtIntacct.Rows.Add(dr)
                ' AcceptChanges leaves each built row in the Unchanged state rather than Added.
                dr.AcceptChanges()
            Next

            ' DimensionType serves as both the key column and the match column, and no time column
            ' is given.
            sd.nn(Of String)(dt, dtIntacct, "DimensionType", "tbDimensionType", "DimensionType", "DimensionType", "", "", SyncDT.SyncDirection.FromOther, True, "", SyncDT.SyncOptions.None, Nothing, Nothing)

            da.Update(dt)
        End Using

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Loads the dimension configuration into m_DimensionConfig once; any later call returns at
    ''' once while the field is set.
    ''' </summary>
    Private Sub GetDimensionConfig()
        If m_DimensionConfig IsNot Nothing Then
            Return
        End If
        m_DimensionConfig = New DataTable
        ' The LEFT JOIN keeps every configured row. DimensionID is filled only when Required=1 and
        ' GUIDDefaultValue matches a tbDimension row of the same type; otherwise it is DBNull, and
        ' SetDimensions then falls back to ListType.
        Dim cmd As New SqlClient.SqlCommand("SELECT dtt.TransactionType,dtt.ListType,dtt.DimensionType,d.DimensionID FROM tbDimensionTransactionType AS dtt LEFT JOIN tbDimension AS d ON d.DimensionType=dtt.DimensionType AND d.GUIDDimension=dtt.GUIDDefaultValue AND dtt.Required=1", m_cn, Transaction)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(m_DimensionConfig)
    End Sub

    ''' <summary>
    ''' For each view row whose DimensionType is a key in Map, sets the property of IntacctObject
    ''' named by Map to a dimension code by reflection. The code is DimensionID when present.
    ''' Otherwise it is the ACCTivateDimensions field named by the row's ListType, or "" when no
    ''' such field exists.
    ''' </summary>
    Private Sub SetDimensions(ByVal IntacctObject As Object, ByVal DimensionView As DataView, ByVal ACCTivateDimensions As ACCTivateDimensions, ByVal Map As Dictionary(Of String, String))
        Dim tcObject As Type = IntacctObject.GetType
        Dim tcSession As Type = ACCTivateDimensions.GetType
        For Each dr As DataRowView In DimensionView
            Dim DimensionType As String = CStr(dr("DimensionType"))
            If Map.ContainsKey(DimensionType) Then
                ' Map values are property names on the object's runtime type; a name with no
                ' matching property skips the row.
                Dim FoundProperty As PropertyInfo = tcObject.GetProperty(Map(DimensionType))
                If FoundProperty IsNot Nothing Then
                    Dim DimensionCode As String
                    If (IsDBNull(dr("DimensionID"))) Then
                        Dim DefaultListType As String = CStr(dr("ListType"))
                        ' GetField with default binding finds only public fields, and the name
                        ' must match ListType exactly, case included; a ListType of X reads field
                        ' X.
                        Dim SessionDimensionList As FieldInfo = tcSession.GetField(DefaultListType)
                        If SessionDimensionList IsNot Nothing Then
                            DimensionCode = CStr(SessionDimensionList.GetValue(ACCTivateDimensions))
                        Else
                            DimensionCode = ""
                        End If
                    Else
                        DimensionCode = CStr(dr("DimensionID"))
                    End If
                    ' The value passed is a String, so the target property must accept a String or
                    ' SetValue throws.
                    FoundProperty.SetValue(IntacctObject, DimensionCode, Nothing)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Present-participle verb for log messages, so eloInsert gives "creating". Any other value
    ''' gives "unknown " followed by its enum name.
    ''' </summary>
    Private Function GetOperationTypeDesc(ByVal Operation As EventLogOperation) As String
        Select Case Operation
            Case EventLogOperation.eloDelete
                Return "deleting"
            Case EventLogOperation.eloInsert
                Return "creating"
            Case EventLogOperation.eloUpdate
                Return "updating"
            Case Else
                Return "unknown " & Operation.ToString
        End Select
    End Function

    Public Sub CopyCompanyInfo() Implements ACCTivateApp.ACCTivateAppInterfaces.IIntacct.CopyCompanyInfo
        ' Fetched before any SQL runs, so if GetCompanyInfo throws nothing is deleted; a failed
        ' query returns "Unknown" as the name.
        Dim CompanyName As String = GetCompanyInfo()
        ' One command runs three statements: the DELETE and INSERT leave a single tbSystem row
        ' holding the company name, and a "Non" non-taxable tax code row is inserted.
        Dim cmd As New SqlClient.SqlCommand("DELETE FROM tbSystem " & _
                                            "INSERT INTO tbSystem (GUID,Name,FirstMonthFiscalYear) VALUES(NEWID(),@Name,0) " & _
                                            "INSERT INTO tbTaxCode (GUIDTaxCode,Name,Active,Taxable,Description) " & _
                                            "VALUES(NEWID(),'Non',1,0,'Non-taxable')", m_cn, Transaction)
        With cmd.Parameters
            ' Declared as VarChar(59), so ADO.NET truncates longer company names to 59 characters.
            .Add("@Name", SqlDbType.VarChar, 59).Value = CompanyName
        End With
        cmd.ExecuteNonQuery()
        With m_Session.Company
            ' Store the Intacct specific configuration into the database
            .SetOption("Intacct", "Company", m_CompanyID)
            .SetOption("Intacct", "User", m_UserID)
            ' The stored option holds the output of Common.EncryptPassword, not the password text.
            .SetOption("Intacct", "Password", Common.EncryptPassword(m_Password, "<PASSWORD_ENCRYPTION_KEY>"))
            .SetOption("Intacct", "EntityID", m_EntityID)

            'new for JIT user insert -- defaults to turning on JIT user insert for an Intacct sync
            .SetOption("Intacct", "JITSync", "1")
        End With
    End Sub

    Public Function GetCompanyInfo() As String
        ' Cleared first so m_LastException reflects only this call.
        m_LastException = Nothing
        Try
            Dim cmdIC As IntacctRequest = GetIntacctRequest(False)
            cmdIC.AppendCompanyInfoQuery()
            Dim result As ACCTivate.IntacctXML.Response.result = cmdIC.Submit(False)
            If result.status = "success" Then
                ' Takes the first data item as company_info.
                Dim ci As ACCTivate.IntacctXML.Response.company_info = CType(GetResultData(result).Items(0), ACCTivate.IntacctXML.Response.company_info)
                Return ci.name
            End If
            ' Only the first error message goes into the warning, and the call then returns
            ' "Unknown" instead of throwing.
            LogSyncWarning("GetCompanyInfo error: " & IntacctException.GetIntacctErrorText(result.errormessage(0)))
            Return "Unknown"


        Catch ex As Exception
            m_LastException = ex
            ' A bare Throw rethrows the original exception with its stack trace, after saving it
            ' in m_LastException.
            Throw
        End Try
    End Function
    
    ''' <summary>
    ''' Loads every tax category's GUID and TaxCatID so codes can be looked up locally.
    ''' </summary>
    Private Function GetTaxCategoryMapping() As DataTable
        Dim dt As New DataTable
        Dim cmd As New SqlClient.SqlCommand("SELECT GUIDTaxCategory,TaxCatID FROM tbTaxCategory", m_cn, Transaction)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    ''' <summary>
    ''' Loads every AR terms GUID with its TermsCode.
    ''' </summary>
    Private Function GetARTermsMapping() As DataTable
        Dim dt As New DataTable
        Dim cmd As New SqlClient.SqlCommand("SELECT GUIDTerms,TermsCode FROM tbTermsCode", m_cn, Transaction)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    ''' <summary>
    ''' Same shape as GetARTermsMapping but read from the AP terms table.
    ''' </summary>
    Private Function GetAPTermsMapping() As DataTable
        Dim dt As New DataTable
        Dim cmd As New SqlClient.SqlCommand("SELECT GUIDTerms,TermsCode FROM tbAPTermsCode", m_cn, Transaction)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Function GetSalesRepMapping() As DataTable
        Dim dt As New DataTable
        ' The inner join and LinkType 'E' keep only salespeople linked to an employee, each paired
        ' with that employee's EmployeeID.
        Dim cmd As New SqlClient.SqlCommand("SELECT GUIDSalesperson,EmployeeID FROM tbSalespersonInfo AS s INNER JOIN tbEmployee AS e ON e.GUIDEmployee=s.GUIDLink AND s.LinkType='E'", m_cn, Transaction)
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function
    Private Shared Function GetResultData(ByVal result As ACCTivate.IntacctXML.Response.result) As ACCTivate.IntacctXML.Response.data
        Return result.data
    End Function

    ''' <summary>
    ''' Parses with the current culture. Unparseable text or Nothing gives DBNull, so the result can
    ''' go straight into a DataRow.
    ''' </summary>
    Private Shared Function ToDate(ByVal d As String) As Object
        Dim parsed As Date
        If Date.TryParse(d, parsed) Then
            Return parsed
        End If
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' Nothing gives an empty Date?. Two-digit years are windowed: 0–49 becomes 2000–2049 and 50–99
    ''' becomes 1950–1999, so "07" gives 2007 and "85" gives 1985. Four-digit years pass through
    ''' unchanged.
    ''' </summary>
    Private Shared Function ToDate(ByVal d As IntacctXML.Response.DATE) As Date?
        If d Is Nothing Then
            Return New Date?
        End If
        Dim yr As Integer = CInt(d.year)
        If yr < 50 Then
            yr += 2000
        ElseIf yr < 100 Then
            yr += 1900
        End If
        ' CInt throws on non-numeric parts, and the Date constructor throws on an out-of-range
        ' month or day.
        Return New Date(yr, CInt(d.month), CInt(d.day))
    End Function

    ''' <summary>
    ''' Unwraps ToDate's result into a boxed Date or DBNull, usable directly as a parameter value.
    ''' </summary>
    Private Shared Function ToDateParam(ByVal d As IntacctXML.Response.DATE) As Object
        Dim dt As Date? = ToDate(d)
        Return If(dt.HasValue, CObj(dt.GetValueOrDefault), DBNull.Value)
    End Function

    ''' <summary>
    ''' Replaces the ByRef target with a new request DATE. The parts are unpadded numbers, so day 5
    ''' becomes "5", not "05".
    ''' </summary>
    Private Shared Sub MakeIntacctDate(ByRef IntacctDate As IntacctXML.Request.DATE, ByVal value As Date)
        IntacctDate = New IntacctXML.Request.DATE()
        With IntacctDate
            .day = value.Day.ToString
            .month = value.Month.ToString
            .year = value.Year.ToString
        End With
    End Sub

    ''' <summary>
    ''' Upsert keyed on Table: an existing row gets the current UTC time and FullSync=0, otherwise a
    ''' new row with those values is inserted.
    ''' </summary>
    Private Sub UpdateSyncTime(ByVal Table As String)
        Using cmd As New SqlClient.SqlCommand("IF EXISTS(SELECT * FROM tbSyncTime WHERE TableName=@TableName) " & _
                                              "UPDATE tbSyncTime SET SyncTime=GETUTCDATE(),FullSync=0 WHERE TableName=@TableName " & _
                                              "ELSE " & _
                                              "INSERT INTO tbSyncTime (TableName,SyncTime,FullSync) VALUES(@TableName,GETUTCDATE(),0)", _
                                              m_cn, Transaction)
            cmd.Parameters.Add("@TableName", SqlDbType.VarChar, 50).Value = Table
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Adds one parameter, "@" plus the column name, for each column in order, typed through
    ''' TypeToSqlType. SourceColumn binds each parameter to its column, so adapter updates fill it
    ''' from row values.
    ''' </summary>
    Private Shared Sub GenerateParameters(ByVal cmd As SqlClient.SqlCommand, ByVal dt As DataTable)
        For i As Integer = 0 To dt.Columns.Count - 1
            Dim c As DataColumn = dt.Columns(i)
            Dim ColumnSqlType As SqlDbType = TypeToSqlType(c.DataType)
            Dim p As SqlClient.SqlParameter
            Select Case ColumnSqlType
                Case SqlDbType.VarBinary, SqlDbType.VarChar
                    ' Only VarChar and VarBinary get a size, taken from MaxLength; MaxLength is -1
                    ' when no limit was set.
                    p = cmd.Parameters.Add("@" & c.ColumnName, ColumnSqlType, c.MaxLength)
                Case Else
                    p = cmd.Parameters.Add("@" & c.ColumnName, ColumnSqlType)
            End Select
            p.SourceColumn = c.ColumnName
        Next
    End Sub

    ''' <summary>
    ''' Creates a default value of t and lets SqlMetaData.InferFromValue choose its SqlDbType, so
    ''' Integer maps to Int and Boolean to Bit. String is special-cased with "" because it has no
    ''' parameterless constructor.
    ''' </summary>
    Private Shared Function TypeToSqlType(ByVal t As Type) As SqlDbType
        Dim o As Object
        If t.Equals(GetType(String)) Then
            o = ""
        Else
            o = Activator.CreateInstance(t)
        End If
        Return Microsoft.SqlServer.Server.SqlMetaData.InferFromValue(o, "name").SqlDbType
    End Function

    ''' <summary>
    ''' Returns the text before the first "--", so "1000--Sales" gives "1000"; text without "--"
    ''' comes back unchanged.
    ''' </summary>
    Private Shared Function RemoveName(ByVal IDandName As String) As String
        Dim i As Integer = IDandName.IndexOf("--")
        If (i >= 0) Then
            Return IDandName.Substring(0, i)
        End If
        Return IDandName
    End Function

    Private Shared Function ValidSqlDate(ByVal CutoffDate As Date) As Boolean
        ' True only for dates strictly after SqlDateTime.MinValue, so Date.MinValue gives False.
        Return CutoffDate > SqlTypes.SqlDateTime.MinValue.Value
    End Function


    Private Sub LogSyncWarning(ByVal Message As String)
        ' Records that a warning occurred before logging the message under m_LogHeader.
        m_bHaveWarnings = True
        ErrorLog.MsgLog(m_LogHeader, Message, Nothing, "")
    End Sub

#Region "Class IntacctSyncProgressUpdater"
    Private Partial Class IntacctSyncProgressUpdater
        Implements IDisposable

        Public Const UpdateFrequency As Integer = 10

        Private m_Thread As Thread
        Private m_CutoffDate As DateTime
        Private m_ui As UpdaterInfo
        ''' <summary>
        ''' CutoffDate checks this flag and refuses reads until it is True.
        ''' </summary>
        Private m_bStarted As Boolean
        Private disposedValue As Boolean

        Public ReadOnly Property CutoffDate() As DateTime
            Get
                ' Callers must start the updater before reading the cutoff, or this throws
                ' InvalidOperationException.
                If Not m_bStarted Then
                    Throw New InvalidOperationException("Can't get sync cutoff date until updater has been started")
                End If
                Return m_CutoffDate
            End Get
        End Property

        Public Sub New(ByVal User As User, ByVal TableName As String)
            m_ui.User = User
            m_ui.TableName = TableName

            ' The thread is created but not started here; it will run UpdaterProc with one object
            ' argument.
            m_Thread = New Thread(New ParameterizedThreadStart(AddressOf UpdaterProc))
            ' As a background thread, it doesn't keep the process alive once foreground threads
            ' end.
            m_Thread.IsBackground = True
            m_Thread.Name = "IntacctSyncProgressThread"
        End Sub

    End Class

#End Region


End Class
End Namespace
