' Wraps report criteria, selection criteria, parameters and tables behind the application's report
' interfaces, and adds Crystal Reports helpers for table logon details and parameter values.
' RptCriteria is an ordered list of RptCriterion entries that can be found by field name or by
' position, and its private members serve the IRptCriteria interface. RptParameters reads every
' parameter field of a ReportDocument into RptParameter snapshots that remember their starting
' value, and indexes them by report name and parameter name. The logon helpers edit a table's
' LogOnInfo and then apply that LogOnInfo back to the table.
Imports System.Runtime.CompilerServices
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' One criterion: a field name, a relation and up to two values, where ToString shows Value2
    ''' after Value1 as a second bound.
    ''' </summary>
    Public Class RptCriterion
        Implements IRptCriterion
        Public Property Field As String
        Public Property Relation As String
        Public Property Value1 As Object
        Public Property Value2 As Object

        ''' <summary>
        ''' Builds a new criterion with the same four properties, so reassigning a property on the
        ''' copy leaves the original as it was.
        ''' </summary>
        Public Function Clone() As RptCriterion
            Return New RptCriterion With {
                .Field = Field,
                .Relation = Relation,
                .Value1 = Value1,
                .Value2 = Value2
            }
        End Function

        Public Sub SetValue1(Value As Object)
            Value1 = Value
        End Sub

        Public Sub SetValue2(Value As Object)
            Value2 = Value
        End Sub

        Public Overrides Function ToString() As String
            ' Values are written only when at least one is set, and Value2 is added after " .. "
            ' only when present. For example, Field "Date", Relation "=" and Value2 Nothing give
            ' "Date = " followed by Value1's text, while no values at all give just "Date =".
            Return Field & " " & Relation & If(Value1 IsNot Nothing OrElse Value2 IsNot Nothing, " " & CStr2(Value1) & If(Value2 Is Nothing, "", " .. " & CStr2(Value2)), "")
        End Function

    End Class

    ''' <summary>
    ''' Lookups by field name scan in list order and stop at the first match, so with duplicate
    ''' field names only the earliest entry is found.
    ''' </summary>
    Public Class RptCriteria
        Inherits List(Of RptCriterion)
        Implements IRptCriteria

        ''' <summary>
        ''' Builds and appends a criterion without checking for an existing entry for the same
        ''' field, so repeated calls for one field produce duplicates.
        ''' </summary>
        Public Overloads Sub Add(Key As String, Relation As String, Optional Value1 As Object = Nothing, Optional Value2 As Object = Nothing)
            MyBase.Add(New RptCriterion With {
                                    .Field = Key,
                                    .Relation = Relation,
                                    .Value1 = Value1,
                                    .Value2 = Value2
                                })
        End Sub

        ''' <summary>
        ''' Copies the list entry by entry through RptCriterion.Clone, keeping the original order.
        ''' </summary>
        Public Function Clone() As RptCriteria
            Dim Criteria As New RptCriteria
            For Each Item As RptCriterion In Me
                Criteria.Add(Item.Clone)
            Next
            Return Criteria
        End Function

        ''' <summary>
        ''' Gives interface callers the same new copy, typed as IRptCriteria.
        ''' </summary>
        Private Function IRptCriteria_Clone() As IRptCriteria Implements IRptCriteria.Clone
            Return Clone()
        End Function

        ''' <summary>
        ''' Returns True as soon as any criterion's Field equals the given name.
        ''' </summary>
        Public Function ContainsCriterion(Field As String) As Boolean
            For Each crit As RptCriterion In Me
                If crit.Field = Field Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the first criterion for the field, or Nothing when none matches, so callers must
        ''' check the result before using it.
        ''' </summary>
        Public Function GetCriterion(Field As String) As RptCriterion
            For Each crit As RptCriterion In Me
                If crit.Field = Field Then Return crit
            Next
            Return Nothing
        End Function

        Private Sub AddCriterion(Criterion As RptCriterion)
            MyBase.Add(Criterion)
        End Sub

        ''' <summary>
        ''' The interface criterion is converted to RptCriterion on the way in, so only RptCriterion
        ''' instances can be added this way.
        ''' </summary>
        Private Sub IRptCriteria_AddCriterion(Criterion As IRptCriterion) Implements IRptCriteria.AddCriterion
            AddCriterion(Criterion)
        End Sub

        Private ReadOnly Property IRptCriteria_Count As Integer Implements IRptCriteria.Count
            Get
                Return MyBase.Count
            End Get
        End Property

        ''' <summary>
        ''' Same first-match scan as ContainsCriterion, exposed under the interface name.
        ''' </summary>
        Private Function IRptCriteria_Exists(Key As String) As Boolean Implements IRptCriteria.Exists
            For Each crit As RptCriterion In Me
                If crit.Field = Key Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' A String index finds the first criterion with that field name; an Integer or Short index
        ''' is a position in the list; any other index type, or a name with no match, gives Nothing.
        ''' A position outside the list throws from the list.
        ''' </summary>
        Private ReadOnly Property IRptCriteria_Item(Index As Object) As IRptCriterion Implements IRptCriteria.Item
            Get
                If TypeOf Index Is String Then
                    For Each crit As RptCriterion In Me
                        If crit.Field = CStr2(Index) Then Return crit
                    Next
                ElseIf TypeOf Index Is Integer OrElse TypeOf Index Is Short Then
                    Return MyBase.Item(Index)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' RptCriterion does not override Equals, so only that same instance is removed, and
        ''' nothing happens when it is absent.
        ''' </summary>
        Private Sub IRptCriteria_Remove(Criterion As IRptCriterion) Implements IRptCriteria.Remove
            MyBase.Remove(Criterion)
        End Sub

        Private Sub IRptCriteria_RemoveAll() Implements IRptCriteria.RemoveAll
            MyBase.Clear()
        End Sub

        Private Sub IRptCriteria_RemoveAt(Index As Integer) Implements IRptCriteria.RemoveAt
            MyBase.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' Joins the ToString text of each criterion with ", " in list order.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Strings.Join(Me.Map(Function(A) A.ToString), ", ")
        End Function
    End Class

    ''' <summary>
    ''' Extension helpers for pointing a report table at a database and for reading or writing
    ''' connection attributes and parameter values.
    ''' </summary>
    Friend Module ReportExtensions
        <Extension()>
        Public Function DllName(Table As CrystalDecisions.CrystalReports.Engine.Table) As String

            ' Reads the "Database DLL" connection attribute; a missing attribute passes Nothing to
            ' CStr2.
            Return CStr2(GetValue(Table.LogOnInfo, "Database DLL"))
        End Function

        ''' <summary>
        ''' Rewrites the table's connection in its LogOnInfo and applies it. With ChangeProvider,
        ''' the QE_LogonProperties attribute collection is checked and a SQLOLEDB provider, matched
        ''' ignoring case, is replaced by MSOLEDBSQL; any other provider, or no provider entry, is
        ''' left alone.
        ''' </summary>
        <Extension()>
        Public Sub SetLogOnInfo(Table As CrystalDecisions.CrystalReports.Engine.Table, ServerName As String, DatabaseName As String, UserID As String, Password As String, IntegratedSecurity As Boolean, ChangeProvider As Boolean)
            If ChangeProvider Then
                Dim attr = CType(GetValue(Table.LogOnInfo, "QE_LogonProperties"), CrystalDecisions.Shared.DbConnectionAttributes)
                If attr IsNot Nothing Then
                    Dim prov As String = CStr(GetValue(attr.Collection, "Provider"))
                    If prov IsNot Nothing AndAlso prov.Equals("SQLOLEDB", StringComparison.InvariantCultureIgnoreCase) Then
                        SetValue(attr.Collection, "Provider", "MSOLEDBSQL")
                    End If
                End If
            End If
            Table.LogOnInfo.ConnectionInfo.ServerName = ServerName
            ' An empty database name keeps the database already stored in the report. The VELVATRA
            ' connection relies on this.
            If DatabaseName <> "" Then Table.LogOnInfo.ConnectionInfo.DatabaseName = DatabaseName
            Table.LogOnInfo.ConnectionInfo.IntegratedSecurity = IntegratedSecurity
            ' With integrated security, the user ID and password already stored in the report are
            ' left as they are.
            If Not IntegratedSecurity Then
                Table.LogOnInfo.ConnectionInfo.UserID = UserID
                Table.LogOnInfo.ConnectionInfo.Password = Password
            End If
            ' This step comes after every field above is set, so the table receives the complete
            ' connection at once.
            ApplyLogOnInfo(Table)
        End Sub

        <Extension()>
        Public Sub SetVELVATRAConnection(Table As CrystalDecisions.CrystalReports.Engine.Table, Info As CompanyIniInfo)
            ' VELVATRA always uses SQL authentication, keeps the report's database and never changes
            ' the provider.
            SetLogOnInfo(Table, Info.VELVATRADatasourceName, "", Info.VELVATRAUserID, Info.VELVATRAPassword, False, False)
        End Sub

        ''' <summary>
        ''' Connects the table to the ACCTivate database from the company settings, and an empty
        ''' user ID selects integrated security. For example, a user ID of "" passes True, so no
        ''' credentials are written; any non-empty ID passes False and both the ID and the password
        ''' are set.
        ''' </summary>
        <Extension()>
        Public Sub SetConnection(Table As CrystalDecisions.CrystalReports.Engine.Table, Info As CompanyIniInfo, ChangeProvider As Boolean)
            SetLogOnInfo(Table, Info.ACCTivateDatasource.DatabaseServer, Info.ACCTivateDatabaseName, Info.ACCTivateDatabaseUserID, Info.ACCTivateDatabasePassword, Info.ACCTivateDatabaseUserID = "", ChangeProvider)
        End Sub

        ''' <summary>
        ''' Hands the table its own edited LogOnInfo, so the changes made through the properties
        ''' take effect.
        ''' </summary>
        <Extension()>
        Public Sub ApplyLogOnInfo(Table As CrystalDecisions.CrystalReports.Engine.Table)
            Table.ApplyLogOnInfo(Table.LogOnInfo)
        End Sub

        ''' <summary>
        ''' Writes a named attribute of the connection, replacing its value or adding a new pair.
        ''' </summary>
        <Extension()>
        Public Sub SetValue(Info As CrystalDecisions.Shared.TableLogOnInfo, KeyName As String, Value As Object)
            SetValue(Info.ConnectionInfo.Attributes.Collection, KeyName, Value)
        End Sub

        ''' <summary>
        ''' Reads a named attribute of the connection, giving Nothing when it does not exist.
        ''' </summary>
        <Extension()>
        Public Function GetValue(Info As CrystalDecisions.Shared.TableLogOnInfo, KeyName As String) As Object
            Return GetValue(Info.ConnectionInfo.Attributes.Collection, KeyName)
        End Function

        ''' <summary>
        ''' Scans the pairs in order and updates the first one whose name matches; only when none
        ''' matches is a new pair appended, so this method adds a key only when it is absent.
        ''' </summary>
        <Extension()>
        Public Sub SetValue(Pairs As CrystalDecisions.Shared.NameValuePairs2, KeyName As String, Value As Object)
            For Each pair As CrystalDecisions.Shared.NameValuePair2 In Pairs
                If CStr2(pair.Name) = KeyName Then
                    pair.Value = Value
                    Exit Sub
                End If
            Next
            Pairs.Add(New CrystalDecisions.Shared.NameValuePair2(KeyName, Value))
        End Sub

        ''' <summary>
        ''' Uses the collection's own lookup and returns the pair's value, or Nothing when the key
        ''' is missing.
        ''' </summary>
        <Extension()>
        Public Function GetValue(Pairs As CrystalDecisions.Shared.NameValuePairs2, KeyName As String) As Object
            Dim pair As CrystalDecisions.Shared.NameValuePair2 = Pairs.LookupNameValuePair(KeyName)
            Return If(pair Is Nothing, Nothing, pair.Value)
        End Function

        ''' <summary>
        ''' Removes all current values of the parameter; its default values are left untouched.
        ''' </summary>
        <Extension()>
        Public Sub ClearCurrentValueAndRange(Param As CrystalDecisions.Shared.ParameterField)
            Param.CurrentValues.Clear()
        End Sub

        ''' <summary>
        ''' Appends one discrete value, so several calls build up a multi-value parameter.
        ''' </summary>
        <Extension()>
        Public Sub AddCurrentValue(Param As CrystalDecisions.Shared.ParameterField, Value As Object)
            Param.CurrentValues.Add(New CrystalDecisions.Shared.ParameterDiscreteValue With {.Value = Value})
        End Sub

        ''' <summary>
        ''' Returns the first current value only when it is discrete; no values, or a range as the
        ''' first value, give Nothing.
        ''' </summary>
        <Extension()>
        Public Function GetValue(Param As CrystalDecisions.Shared.ParameterField) As Object
            If Param.CurrentValues.Count > 0 Then
                If TypeOf Param.CurrentValues(0) Is CrystalDecisions.Shared.ParameterDiscreteValue Then Return CType(Param.CurrentValues(0), CrystalDecisions.Shared.ParameterDiscreteValue).Value
            End If
            Return Nothing
        End Function

    End Module

    ''' <summary>
    ''' Describes one selection criterion with its database field, type, required and parameter
    ''' flags and owning report name. The interface sees Value1 and Value2 as read-only and changes
    ''' them through Let_Value1 and Let_Value2, while this class also exposes them as ordinary
    ''' properties.
    ''' </summary>
    Public Class RptSelectionCriterion
        Implements IRptSelectionCriterion
        Public Property Field As String Implements IRptSelectionCriterion.Field
        Public Property Relation As String Implements IRptSelectionCriterion.Relation
        Public Property Value1 As Object
        Private ReadOnly Property Value1_ As Object Implements IRptSelectionCriterion.Value1
            Get
                Return Value1
            End Get
        End Property
        Public Property Value2 As Object
        Private ReadOnly Property Value2_ As Object Implements IRptSelectionCriterion.Value2
            Get
                Return Value2
            End Get
        End Property
        Public Property Type As String Implements IRptSelectionCriterion.Type
        Public Property DBField As String Implements IRptSelectionCriterion.DBField
        Public Property Required As Boolean Implements IRptSelectionCriterion.Required
        Public Property Parameter As Boolean Implements IRptSelectionCriterion.Parameter
        Public Property ReportName As String Implements IRptSelectionCriterion.ReportName

        Private Sub Let_Value1(Value As Object) Implements IRptSelectionCriterion.Let_Value1
            Value1 = Value
        End Sub

        Private Sub Let_Value2(Value As Object) Implements IRptSelectionCriterion.Let_Value2
            Value2 = Value
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot of one Crystal parameter field: its discrete defaults, names, value type and the
    ''' current value at creation, which is kept as OriginalValue so Reset can return to it.
    ''' </summary>
    Public Class RptParameter
        Implements ACCTivateApp.ACCTivateAppInterfaces.IRptParameter
        Private m_DefaultValues As Object()
        Private m_ReportName As String
        Private m_Name As String
        Private m_Value As Object
        Private m_OriginalValue As Object
        Private m_ValueType As String

        Public Function Clone() As RptParameter
            Return New RptParameter(Me)
        End Function

        Public ReadOnly Property ReportName As String Implements ACCTivateAppInterfaces.IRptParameter.ReportName
            Get
                Return m_ReportName
            End Get
        End Property

        Public ReadOnly Property Name As String Implements ACCTivateAppInterfaces.IRptParameter.Name
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Value As Object Implements ACCTivateAppInterfaces.IRptParameter.Value
            Get
                Return m_Value
            End Get
        End Property

        Public ReadOnly Property OriginalValue As Object Implements ACCTivateAppInterfaces.IRptParameter.OriginalValue
            Get
                Return m_OriginalValue
            End Get
        End Property

        Public ReadOnly Property ValueType As String Implements ACCTivateAppInterfaces.IRptParameter.ValueType
            Get
                Return m_ValueType
            End Get
        End Property

        Public ReadOnly Property DefaultValues As Object Implements ACCTivateAppInterfaces.IRptParameter.DefaultValues
            Get
                Return Me.m_DefaultValues
            End Get
        End Property

        ''' <summary>
        ''' Counts the discrete defaults first so the array can be sized exactly, then fills it in
        ''' order while skipping range values. For example, defaults of discrete A, a range, then
        ''' discrete B give a count of 2 and the array {A, B}. With no discrete defaults,
        ''' DefaultValues stays Nothing rather than an empty array.
        ''' </summary>
        Public Sub New(ParameterField As CrystalDecisions.Shared.ParameterField)
            ' Get the list of default values.

            Dim DefaultValues As Object() = Nothing
            Dim DiscreteCount, DiscreteIndex As Integer
            For n = 0 To ParameterField.DefaultValues.Count - 1
                If TypeOf ParameterField.DefaultValues(n) Is CrystalDecisions.Shared.ParameterDiscreteValue Then
                    DiscreteCount += 1
                End If
            Next
            If DiscreteCount > 0 Then
                ReDim DefaultValues(DiscreteCount - 1)
                For n As Integer = 0 To ParameterField.DefaultValues.Count - 1
                    If TypeOf ParameterField.DefaultValues(n) Is CrystalDecisions.Shared.ParameterDiscreteValue Then
                        DefaultValues(DiscreteIndex) = CType(ParameterField.DefaultValues(n), CrystalDecisions.Shared.ParameterDiscreteValue).Value
                        DiscreteIndex += 1
                    End If
                Next
            End If

            ' Set members.

            m_DefaultValues = DefaultValues
            m_ReportName = ParameterField.ReportName
            m_Name = ParameterField.Name
            m_ValueType = Report.ParameterValueKindToString(ParameterField.ParameterValueType)
            ' The starting value is the first discrete current value, or Nothing, and Value begins
            ' equal to it.
            m_OriginalValue = GetValue(ParameterField)
            m_Value = m_OriginalValue
        End Sub

        ''' <summary>
        ''' Copy used by Clone; the copy shares the same default-values array and takes the source's
        ''' working value as well as its original value.
        ''' </summary>
        Private Sub New(Param As RptParameter)
            m_DefaultValues = Param.m_DefaultValues
            m_ReportName = Param.m_ReportName
            m_Name = Param.m_Name
            m_OriginalValue = Param.m_OriginalValue
            m_Value = Param.m_Value
            m_ValueType = Param.m_ValueType
        End Sub

        ''' <summary>
        ''' Changes only the working value; OriginalValue stays fixed so that Reset can restore it.
        ''' </summary>
        Public Sub Let_Value(Value As Object) Implements ACCTivateAppInterfaces.IRptParameter.Let_Value
            m_Value = Value
        End Sub

        Public Sub Reset() Implements ACCTivateAppInterfaces.IRptParameter.Reset
            m_Value = m_OriginalValue
        End Sub
    End Class

    ''' <summary>
    ''' Holds every parameter of a report in field order, plus a two-level index from report name to
    ''' parameter name for lookups.
    ''' </summary>
    Public Class RptParameters
        Private m_Parameters As RptParameter()
        Private m_ParamDict As New Dictionary(Of String, Dictionary(Of String, RptParameter))

        Public Sub New(CrystalRep As CrystalDecisions.CrystalReports.Engine.ReportDocument)
            ' A report with no parameters gives an empty array with upper bound -1, and the loop
            ' does not run.
            ReDim m_Parameters(CrystalRep.ParameterFields.Count - 1)
            For n As Integer = 0 To CrystalRep.ParameterFields.Count - 1
                m_Parameters(n) = New RptParameter(CrystalRep.ParameterFields(n))
                AddToIndex(m_Parameters(n))
            Next
        End Sub

        ''' <summary>
        ''' Every parameter is cloned and indexed again, so setting a value in the copy leaves this
        ''' set unchanged. UBound of an empty array is -1, so a set with no parameters copies to
        ''' another empty set.
        ''' </summary>
        Private Sub New(Params As RptParameters)
            ReDim m_Parameters(UBound(Params.m_Parameters))
            For n As Integer = 0 To UBound(Params.m_Parameters)
                m_Parameters(n) = Params.m_Parameters(n).Clone
                AddToIndex(m_Parameters(n))
            Next
        End Sub

        Public Function Clone() As RptParameters
            Return New RptParameters(Me)
        End Function

        ''' <summary>
        ''' Creates the per-report dictionary on first use. If one report has two parameters with
        ''' the same name, only the first is indexed, while both stay in the array and are both
        ''' reset.
        ''' </summary>
        Private Sub AddToIndex(Param As RptParameter)
            Dim ParamDict As Dictionary(Of String, RptParameter)
            If Not m_ParamDict.ContainsKey(Param.ReportName) Then
                ParamDict = New Dictionary(Of String, RptParameter)
                m_ParamDict.Add(Param.ReportName, ParamDict)
            Else
                ParamDict = m_ParamDict(Param.ReportName)
            End If
            If Not ParamDict.ContainsKey(Param.Name) Then ParamDict.Add(Param.Name, Param)
        End Sub

        ''' <summary>
        ''' Index is a position in report field order; a value outside 0 to Count - 1 throws.
        ''' </summary>
        Public Function GetParameter(Index As Integer) As RptParameter
            Return m_Parameters(Index)
        End Function

        ''' <summary>
        ''' Returns Nothing when either the report name or the parameter name is unknown. The same
        ''' parameter name under two report names is kept separately.
        ''' </summary>
        Public Function GetParameterByName(ReportName As String, Name As String) As RptParameter
            If m_ParamDict.ContainsKey(ReportName) Then
                Dim ParamDict As Dictionary(Of String, RptParameter) = m_ParamDict(ReportName)
                If ParamDict.ContainsKey(Name) Then Return ParamDict(Name)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Puts every parameter back to the value it had when it was read.
        ''' </summary>
        Public Sub Reset()
            For Each Param In m_Parameters
                Param.Reset()
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Keeps only the table's name, read once at construction, so later changes to the Crystal
    ''' table are not seen here.
    ''' </summary>
    Public Class RptTable
        Implements IRptTable
        Private m_Name As String

        Public Sub New(Table As CrystalDecisions.CrystalReports.Engine.Table)
            m_Name = Table.Name
        End Sub

        Public ReadOnly Property Name As String Implements ACCTivateAppInterfaces.IRptTable.Name
            Get
                Return m_Name
            End Get
        End Property
    End Class
End Namespace
