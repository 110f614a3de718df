' Maps each address element onto a named column of an ADO recordset, so the current record can be
' handled like any other AddressBase. The constructor only stores the recordset and the column
' names. Every read and write is resolved when the property is used, against whichever record the
' recordset is positioned on at that moment. Reads pass "" as the fallback to
' Common.DefaultIfNull, and writes set the field value directly, so saving or cancelling the edit
' is up to whoever owns the recordset.
Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Provides a wrapper to expose an ADO recordset as an AddressBase object.
    ''' </summary>
    Partial Public Class RecordsetAddress
        Inherits AddressBase
        Private m_User As User
        Private m_rs As ADODB.Recordset
        ''' <summary>
        ''' One column name per element. A wrong name is not caught here; it fails only when that
        ''' property is first read or written.
        ''' </summary>
        Private m_Address1Field, m_Address2Field, m_Address3Field, m_Address4Field, m_CityField, m_StateField, m_CountryField, m_ZipField As String

        ''' <summary>
        ''' Country's column name comes before Zip's in this parameter list, the reverse of the
        ''' stand-alone Address constructor. For example, passing "ShipState", "ShipCountry",
        ''' "ShipZip" in those last three positions ties State to ShipState, Country to ShipCountry
        ''' and Zip to ShipZip.
        ''' </summary>
        <CLSCompliant(False)>
        Public Sub New(ByVal User As User, ByVal rs As ADODB.Recordset, ByVal Address1Field As String, ByVal Address2Field As String, ByVal Address3Field As String, ByVal Address4Field As String, ByVal CityField As String, ByVal StateField As String, ByVal CountryField As String, ByVal ZipField As String)
            MyBase.new()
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
        Public Overrides Property Address1() As String
            Get
                ' The field value arrives as an Object and is passed with "" as the fallback to
                ' Common.DefaultIfNull, then returned as a String.
                Return Common.DefaultIfNull(m_rs.Fields(m_Address1Field).Value, "")
            End Get
            Set(ByVal value As String)
                ' Assigning Value edits the current record in place. If the cursor moves
                ' afterwards, every property refers to the new record instead.
                m_rs.Fields(m_Address1Field).Value = value
            End Set
        End Property
        Public Overrides Property Address2() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_Address2Field).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_Address2Field).Value = value
            End Set
        End Property
        Public Overrides Property Address3() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_Address3Field).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_Address3Field).Value = value
            End Set
        End Property
        Public Overrides Property Address4() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_Address4Field).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_Address4Field).Value = value
            End Set
        End Property
        Public Overrides Property City() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_CityField).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_CityField).Value = value
            End Set
        End Property
        Public Overrides Property Country() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_CountryField).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_CountryField).Value = value
            End Set
        End Property
        Public Overrides ReadOnly Property User() As User
            Get
                ' Unlike the element properties, User comes from the constructor argument and does
                ' not depend on the recordset.
                Return m_User
            End Get
        End Property
        Public Overrides Property State() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_StateField).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_StateField).Value = value
            End Set
        End Property
        Public Overrides Property Zip() As String
            Get
                Return Common.DefaultIfNull(m_rs.Fields(m_ZipField).Value, "")
            End Get
            Set(ByVal value As String)
                m_rs.Fields(m_ZipField).Value = value
            End Set
        End Property
    End Class
End Namespace
