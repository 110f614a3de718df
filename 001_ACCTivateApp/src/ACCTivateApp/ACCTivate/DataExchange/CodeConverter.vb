' Translates code values, such as carriers and carrier services, between ACCTivate and a
' template's own values, using per-template conversion rows held in one shared DataTable.
' Templates become known through AddTemplate or the LoadTemplates overloads, which fill the table
' and record each template in two dictionaries, one keyed by GUID and one by lowercased
' TemplateID. The ToAcctivate and ToOther overloads load an unknown template on first use, search
' one of two sorted views over the table, and otherwise fall back to the plain overloads. For
' carrier and carrier service, the plain ToAcctivate asks the user's company to convert; the plain
' ToOther returns the value unchanged.
Imports ACCTivate.Core.Extensions

Namespace ACCTivateApp.ACCTivate.DataExchange

  ''' <summary>
  ''' Translates code values such as carrier and carrier service between ACCTivate and store
  ''' templates. Each template's conversion rows are loaded into one shared table the first time
  ''' they are needed.
  ''' </summary>
  Public Class CodeConverter

    ''' <summary>
    ''' Supplies the company used for carrier conversions and the database session used by
    ''' LoadTemplates.
    ''' </summary>
    Protected m_User As User

    ''' <summary>
    ''' m_TemplateIDs maps a template GUID to the TemplateID as first given. m_GUIDTemplates maps
    ''' the lowercased TemplateID to its GUID, so "WEB1" and "web1" count as one template, and it
    ''' alone decides whether a template is already known.
    ''' </summary>
    Protected m_TemplateIDs As New Dictionary(Of Guid, String)
    Protected m_GUIDTemplates As New Dictionary(Of String, Guid)

    ''' <summary>
    ''' Rows for every template share this table, and each row carries its own TemplateID, so every
    ''' search must give TemplateID as its first key.
    ''' </summary>
    Protected m_Conversions As DataTable

    ''' <summary>
    ''' The sort columns fix the key order for FindDataRows: this view is searched by (TemplateID,
    ''' Code, AcctivateBaseID, WebID) to yield AcctivateID. The view below is searched by
    ''' (TemplateID, Code, AcctivateBaseID, AcctivateID) to yield WebID. Changing a sort string
    ''' means changing the key arrays in the lookups to match.
    ''' </summary>
    Protected m_ToAcctivateView As DataView
    Protected m_ToOtherView As DataView

    Protected m_MemoizedConvertCarrier As Func(Of Tuple(Of String, String), String)
    Protected m_MemoizedConvertCarrierService As Func(Of Tuple(Of String, String, String), String)

    Public Sub New(ByVal User As User)
      ' Create the base User object for using functions that require it:
      m_User = User

      ' Create the base DataTable object:
      m_Conversions = New DataTable()
      ' The lookups and the DBNull clean-up in LoadConversions address these column names.
      m_Conversions.Columns.Add("TemplateID", GetType(String))
      m_Conversions.Columns.Add("Code", GetType(String))
      m_Conversions.Columns.Add("AcctivateBaseID", GetType(String))
      m_Conversions.Columns.Add("AcctivateID", GetType(String))
      m_Conversions.Columns.Add("WebBaseID", GetType(String))
      m_Conversions.Columns.Add("WebID", GetType(String))

      ' Create the base DataViews to search for row pieces:
      m_ToAcctivateView = New DataView(m_Conversions, "", "TemplateID, Code, AcctivateBaseID, WebID", DataViewRowState.CurrentRows)
      m_ToOtherView = New DataView(m_Conversions, "", "TemplateID, Code, AcctivateBaseID, AcctivateID", DataViewRowState.CurrentRows)

      ' Each tuple packs a call's arguments into one value, and each call goes straight to the
      ' company's conversion.
      m_MemoizedConvertCarrier = Function(Args) m_User.Company.ConvertCarrier(Args.Item1, Args.Item2)
      m_MemoizedConvertCarrierService = Function(Args) m_User.Company.ConvertCarrierService(Args.Item1, Args.Item2, Args.Item3)
    End Sub

    Public Sub AddTemplate(ByVal Template As ShoppingCartTemplate)
      AddTemplate(Template.TemplateID, Common.ToGuid(Template.GUIDTemplate), Template.CodeConversionTable)
    End Sub

    ''' <summary>
    ''' A template already known by TemplateID is skipped, so passing the same template twice does
    ''' not duplicate its rows.
    ''' </summary>
    Public Sub AddTemplate(TemplateID As String, GUIDTemplate As Guid, ByVal CodeConversionTable As DataTable)
      ' AddIDs returns False for a known template, so its rows are appended only once.
      If (AddIDs(TemplateID, GUIDTemplate)) Then
        LoadConversions(CodeConversionTable)
      End If
    End Sub

    ''' <summary>
    ''' Records both mappings and returns True only when the lowercased TemplateID is new. A GUID
    ''' already present keeps its first TemplateID. For example, after ("Web1", g), a second call
    ''' with ("WEB1", g2) returns False but still maps g2 to "WEB1".
    ''' </summary>
    Protected Function AddIDs(TemplateID As String, GUIDTemplate As Guid) As Boolean
      If (Not m_TemplateIDs.ContainsKey(GUIDTemplate)) Then
        m_TemplateIDs.Add(GUIDTemplate, TemplateID)
      End If
      If (Not m_GUIDTemplates.ContainsKey(LCase(TemplateID))) Then
        m_GUIDTemplates.Add(LCase(TemplateID), GUIDTemplate)
        Return True
      Else
        Return False
      End If
    End Function

    Protected Function AddIDs(ByVal Row As DataRow) As Boolean
      ' A DBNull GUIDTemplate is recorded as the empty Guid. LoadConversions ignores the result.
      AddIDs(Row("TemplateID"), If(IsDBNull(Row("GUIDTemplate")), New Guid(), Row("GUIDTemplate")))
    End Function

    Private Sub LoadConversions(ByVal Conversions As DataTable)
      ' BeginLoadData suspends notifications, index upkeep and constraints while rows are added.
      ' The Finally ensures EndLoadData runs even if an import throws.
      m_Conversions.BeginLoadData()
      Try
        ' Only tables that have both id columns register their templates row by row, as the query
        ' in LoadTemplates does by joining in i.GUIDTemplate. AddTemplate registers its template
        ' before calling here.
        Dim HasGUID = Conversions.Columns.Contains("TemplateID") AndAlso Conversions.Columns.Contains("GUIDTemplate")
        For Each fromRow As DataRow In Conversions.Rows
          Dim toRow As DataRow = m_Conversions.ImportRowEx(fromRow)

          ' Nulls become "" so an empty AcctivateBaseID or value can still match these rows. Callers
          ' then get a string rather than DBNull.
          If (IsDBNull(toRow("AcctivateID"))) Then toRow("AcctivateID") = ""
          If (IsDBNull(toRow("AcctivateBaseID"))) Then toRow("AcctivateBaseID") = ""
          If (IsDBNull(toRow("WebID"))) Then toRow("WebID") = ""
          If (IsDBNull(toRow("WebBaseID"))) Then toRow("WebBaseID") = ""

          If (HasGUID) Then
            AddIDs(fromRow)
          End If
        Next
      Finally
        m_Conversions.EndLoadData()
      End Try
    End Sub

    Public Sub LoadTemplate(ByVal GUIDTemplate As Guid)
      LoadTemplates(New Guid() {GUIDTemplate})
    End Sub

    Public Sub LoadTemplate(ByVal TemplateID As String)
      LoadTemplates(New String() {TemplateID})
    End Sub

    Public Sub LoadTemplates(ByVal Expression As String)
      ' Expression is placed verbatim after WHERE. The overloads below build it from values passed
      ' through DBQuote. Rows for every matching template are loaded in one query.
      Dim SQL = "SELECT icc.*, i.GUIDTemplate FROM tbImportCodeConversion icc INNER JOIN tbImport i ON i.TemplateID = icc.TemplateID WHERE " & Expression
      Using SS As Session = m_User.OpenSession(15)
        LoadConversions(SS.Connections.ReturnDataTable(SQL, "tbImportCodeConversion", False))
      End Using
    End Sub

    Public Sub LoadTemplates(ByVal GUIDTemplates As IEnumerable(Of Guid))
      Dim GUIDArray = GUIDTemplates.ToArray
      ' Each GUID is formatted with ToStringGuid, quoted, and joined with ", ". An empty sequence
      ' gives "", and then no query runs.
      Dim GUIDStr = Join(GUIDArray.Map(Function(X) DBQuote(ToStringGuid(X), False)), ", ")
      If (GUIDStr <> "") Then
        LoadTemplates("i.GUIDTemplate IN (" & GUIDStr & ")")
      End If
    End Sub

    Public Sub LoadTemplates(ByVal TemplateIDs As IEnumerable(Of String))
      Dim TemplateIDArray = TemplateIDs.ToArray
      Dim TemplateIDStr = Join(TemplateIDArray.Map(Function(X) DBQuote(X, True)), ", ")
      If (TemplateIDStr <> "") Then
        LoadTemplates("i.TemplateID IN (" & TemplateIDStr & ")")
      End If
    End Sub

    ''' <summary>
    ''' For an empty Value, and for any code other than carrier or carrierservice (matched
    ''' case-insensitively), RetVal stays "", so DefaultValue is returned. For example, ("Terms",
    ''' "NET30", "X", "") returns "X".
    ''' </summary>
    Public Function ToAcctivate(Code As String, Value As String, DefaultValue As String, AcctivateBaseID As String) As String
      Dim RetVal = ""
      If (Value <> "") Then
        Select Case LCase(Code)
          Case "carrier"
            RetVal = m_MemoizedConvertCarrier(New Tuple(Of String, String)(Value, AcctivateBaseID))
          Case "carrierservice"
            ' Argument order differs from the carrier call: AcctivateBaseID comes first here.
            RetVal = m_MemoizedConvertCarrierService(New Tuple(Of String, String, String)(AcctivateBaseID, Value, DefaultValue))
          Case Else
            ' Data is already in ACCTivate Format:
        End Select
      End If
      ' A company conversion that returns "" also yields DefaultValue.
      Return If(RetVal = "", DefaultValue, RetVal)
    End Function

    Public Function ToAcctivate(ByVal TemplateID As String, ByVal Code As String, ByVal Value As String, ByVal DefaultValue As String, ByVal AcctivateBaseID As String) As String
      If (TemplateID <> "") Then
        Dim TemplateIDLc = LCase(TemplateID)
        ' A template is registered only through its conversion rows, so a template with no rows
        ' stays unknown, and the query runs again on each such call.
        If Not m_GUIDTemplates.ContainsKey(TemplateIDLc) Then
          LoadTemplate(TemplateID)
        End If
        If (m_GUIDTemplates.ContainsKey(TemplateIDLc)) Then
          ' The key uses TemplateID as passed rather than lowercased. Where several rows match,
          ' the first in the view's sort order gives the answer.
          Dim Rows As DataRow() = m_ToAcctivateView.FindDataRows(New Object() {TemplateID, Code, AcctivateBaseID, Value})
          If (Not Rows Is Nothing AndAlso Rows.Length > 0) Then
            Return Rows(0)("AcctivateID")
          End If
        End If
      End If
      Return ToAcctivate(Code, Value, DefaultValue, AcctivateBaseID)
    End Function

    ''' <summary>
    ''' Same as the TemplateID overload, except that the GUID is first resolved to the stored
    ''' TemplateID through m_TemplateIDs.
    ''' </summary>
    Public Function ToAcctivate(ByVal GUIDTemplate As Nullable(Of Guid), ByVal Code As String, ByVal Value As String, ByVal DefaultValue As String, ByVal AcctivateBaseID As String) As String
      If (GUIDTemplate.HasValue) Then
        If Not m_TemplateIDs.ContainsKey(GUIDTemplate.Value) Then
          LoadTemplate(GUIDTemplate.Value)
        End If
        If (m_TemplateIDs.ContainsKey(GUIDTemplate.Value)) Then
          Dim TemplateID As String = m_TemplateIDs(GUIDTemplate.Value)
          Dim Rows As DataRow() = m_ToAcctivateView.FindDataRows(New Object() {TemplateID, Code, AcctivateBaseID, Value})
          If (Not Rows Is Nothing AndAlso Rows.Length > 0) Then
            Return Rows(0)("AcctivateID")
          End If
        End If
      End If
      Return ToAcctivate(Code, Value, DefaultValue, AcctivateBaseID)
    End Function

    ''' <summary>
    ''' With no template row to use, the value is returned unchanged for every code.
    ''' </summary>
    Public Function ToOther(ByVal Code As String, ByVal Value As String) As String
      Return Value
    End Function

    ''' <summary>
    ''' Mirrors the TemplateID form of ToAcctivate, but it returns WebID and takes no default value.
    ''' </summary>
    Public Function ToOther(ByVal TemplateID As String, ByVal Code As String, ByVal Value As String, ByVal AcctivateBaseID As String) As String
      If (TemplateID <> "") Then
        Dim TemplateIDLc = LCase(TemplateID)
        If Not m_GUIDTemplates.ContainsKey(TemplateIDLc) Then
          LoadTemplate(TemplateID)
        End If
        If (m_GUIDTemplates.ContainsKey(TemplateIDLc)) Then
          Dim Rows As DataRow() = m_ToOtherView.FindDataRows(New Object() {TemplateID, Code, AcctivateBaseID, Value})
          If (Not Rows Is Nothing AndAlso Rows.Length > 0) Then
            Return Rows(0)("WebID")
          End If
        End If
      End If
      Return ToOther(Code, Value)
    End Function

    Public Function ToOther(ByVal GUIDTemplate As Nullable(Of Guid), ByVal Code As String, ByVal Value As String, ByVal AcctivateBaseID As String) As String
      If (GUIDTemplate.HasValue) Then
        If Not m_TemplateIDs.ContainsKey(GUIDTemplate.Value) Then
          LoadTemplate(GUIDTemplate.Value)
        End If
        If (m_TemplateIDs.ContainsKey(GUIDTemplate.Value)) Then
          Dim TemplateID = m_TemplateIDs(GUIDTemplate.Value)
          Dim Rows As DataRow() = m_ToOtherView.FindDataRows(New Object() {TemplateID, Code, AcctivateBaseID, Value})
          If (Not Rows Is Nothing AndAlso Rows.Length > 0) Then
            Return Rows(0)("WebID")
          End If
        End If
      End If
      Return ToOther(Code, Value)
    End Function
  End Class

End Namespace
