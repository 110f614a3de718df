Imports ADODB

Namespace ACCTivateApp.ACCTivate
Partial Public Class RecordsetAddress 
  Inherits AddressBase

  ''' <summary>
  ''' Presents the current row of an ADODB recordset as an address, mapping each address part to a
  ''' column whose name the caller supplies. Getters read that column and setters write it, always
  ''' on whichever row the recordset is positioned at, so moving the recordset changes what these
  ''' properties return. No row data is copied or cached here.
  ''' </summary>
  <CLSCompliant(False)>
  Public Sub New(ByVal User As User, ByVal rs As ADODB.Recordset, ByVal Address1Field As String, ByVal Address2Field As String, ByVal Address3Field As String, ByVal Address4Field As String, ByVal CityField As String, ByVal StateField As String, ByVal CountryField As String, ByVal ZipField As String)
    ' Column names are stored unchecked, so a name the recordset lacks only fails when a property
    ' later reads or writes it.
    m_User = User
    m_rs = rs
    m_Address1Field = Address1Field
    m_Address2Field = Address2Field
    m_Address3Field = Address3Field
    m_Address4Field = Address4Field
    m_CityField = CityField
    m_StateField = StateField
    m_CountryField = CountryField
    m_ZipField = ZipField
  End Sub

  Public Overrides Property Address1 As String
    Get
      ' Each getter passes the raw field value and an empty-string fallback to
      ' Common.DefaultIfNull, so the property does not hand back the field object itself.
      Return Common.DefaultIfNull(m_rs.Fields(m_Address1Field).Value, "")
    End Get

    Set(ByVal value As String)
      ' Assigning Value edits the current row's buffer. The change stays pending until the
      ' recordset is updated.
      m_rs.Fields(m_Address1Field).Value = value
    End Set
  End Property

  Public Overrides Property Address2 As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_Address2Field).Value, "")
    End Get

    Set(ByVal value As String)
      m_rs.Fields(m_Address2Field).Value = value
    End Set
  End Property

  Public Overrides Property Address3 As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_Address3Field).Value, "")
    End Get

    Set(ByVal value As String)
      m_rs.Fields(m_Address3Field).Value = value
    End Set
  End Property

  Public Overrides Property City As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_CityField).Value, "")
    End Get

    Set(ByVal value As String)
      ' Setters write the value as given, with no trimming or length check against the column.
      m_rs.Fields(m_CityField).Value = value
    End Set
  End Property

  Public Overrides Property Country As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_CountryField).Value, "")
    End Get

    Set(ByVal value As String)
      m_rs.Fields(m_CountryField).Value = value
    End Set
  End Property

  Public Overrides ReadOnly Property User As User
    Get
      ' The user comes only from the constructor and is never read from the recordset.
      Return m_User
    End Get
  End Property

  Public Overrides Property State As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_StateField).Value, "")
    End Get

    Set(ByVal value As String)
      m_rs.Fields(m_StateField).Value = value
    End Set
  End Property

  Public Overrides Property Zip As String
    Get
      Return Common.DefaultIfNull(m_rs.Fields(m_ZipField).Value, "")
    End Get

    Set(ByVal value As String)
      m_rs.Fields(m_ZipField).Value = value
    End Set
  End Property

End Class
End Namespace
