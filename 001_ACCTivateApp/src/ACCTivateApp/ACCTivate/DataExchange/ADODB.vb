' Provides a base for shopping-cart connectors and a small lookup type for codes.
' ShoppingCartConnector gets its session, template, temp directory and log from the ConnectorState
' passed to its constructor. It caches the template's culture and date format on first use, so
' every date and number it parses or formats follows the same store localization. Subclasses
' supply WebStoreType, which also goes into the import XSLT names, and may override Close, which
' the first Dispose(True) calls. Code holds a key of code, base ID and ID that is compared without
' regard to case, and its shared helpers keep a list of codes free of duplicate keys.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public MustInherit Class ShoppingCartConnector
        Implements IDisposable, IShoppingCartConnector, IConvert

        ''' <summary>
        ''' Every protected accessor below reads through this state, so it must not be Nothing when
        ''' any of them is used.
        ''' </summary>
        Protected m_State As ConnectorState
        ''' <summary>
        ''' Set by DateTimeFormat. Nothing means it has not been read yet, while an empty string
        ''' means the template gave no format.
        ''' </summary>
        Protected m_DateTimeFormat As String
        ''' <summary>
        ''' Once set, this value stays fixed, so later changes to the template culture are not seen
        ''' by this connector.
        ''' </summary>
        Protected m_CultureInfo As Globalization.CultureInfo
        ''' <summary>
        ''' Guards Dispose(Boolean) so that Close runs at most once.
        ''' </summary>
        Private disposedValue As Boolean = False
        Protected XmlRpc As XmlRpc
        Protected m_XmlRpc As XmlRpc
        Protected MonitorObject As String
        Protected m_Cancel As Boolean
        Protected CustomerDownloaded As Boolean
        Protected OrderDownloaded As Boolean

        Public MustOverride ReadOnly Property WebStoreType As String Implements IShoppingCartConnector.WebStoreType

        Public Sub New(State As ConnectorState)
            m_State = State
        End Sub

        Public ReadOnly Property State As ConnectorState
            Get
                Return m_State
            End Get
        End Property

        ''' <summary>
        ''' Returns the same object as State, typed as the interface.
        ''' </summary>
        ReadOnly Property IShoppingCartConnector_State As IConnectorState Implements IShoppingCartConnector.State
            Get
                Return m_State
            End Get
        End Property

        Protected ReadOnly Property Session As Session
            Get
                Return m_State.Session
            End Get
        End Property

        Protected ReadOnly Property Template As ShoppingCartTemplate
            Get
                Return m_State.Template
            End Get
        End Property

        Protected ReadOnly Property TempDirectory As String
            Get
                Return m_State.TempDirectory
            End Get
        End Property

        Protected ReadOnly Property Log As Log
            Get
                Return m_State.Log
            End Get
        End Property

        ''' <summary>
        ''' The store XSLTs a connector applies to its own download, named as the sync names them:
        ''' "Import", the store type, the basename and the back-end suffix.
        ''' </summary>
        Protected ReadOnly Property ImportOrdersXslt As String
            Get
                ' For example, store type "Shop" with a basename "Orders" gives
                ' "ImportShopOrdersQB.xslt" for the one back end tested here and
                ' "ImportShopOrdersVELVATRA.xslt" for any other.
                Return "Import" & WebStoreType & WebShoppingCartSync.OrdersBasename & If(GetFinancialBackend() = Common.FinancialBackend.Quickbooks, "QB", "VELVATRA") & ".xslt"
            End Get
        End Property

        Protected ReadOnly Property ImportCustomersXslt As String
            Get
                ' The back end is queried again on each read and is never cached.
                Return "Import" & WebStoreType & WebShoppingCartSync.CustomersBasename & If(GetFinancialBackend() = Common.FinancialBackend.Quickbooks, "QB", "VELVATRA") & ".xslt"
            End Get
        End Property

        Public Event Progress(Percent As Integer) Implements IShoppingCartConnector.Progress

        ''' <summary>
        ''' Empty by default, so a connector that does not override it ignores cancel requests.
        ''' </summary>
        Public Overridable Sub Cancel() Implements IShoppingCartConnector.Cancel
        End Sub

        ''' <summary>
        ''' Empty by default. Dispose(True) calls it, so a subclass releases its resources here.
        ''' </summary>
        Public Overridable Sub Close() Implements IShoppingCartConnector.Close
        End Sub

        ''' <summary>
        ''' Close runs only on the first call and only if that call passes Disposing True. A first
        ''' call with False marks the object disposed, so a later Dispose() skips Close.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(Disposing As Boolean)
            If Not disposedValue Then
                If Disposing Then Close()
            End If
            disposedValue = True
        End Sub
#Region " IDisposable Support "

        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

        Public Overridable ReadOnly Property CultureInfo As Globalization.CultureInfo Implements IConvert.CultureInfo
            Get
                ' The parse and format methods below all go through this property, so they share
                ' one culture.
                If m_CultureInfo Is Nothing Then
                    m_CultureInfo = m_State.Template.CultureInfo
                End If

                Return m_CultureInfo
            End Get
        End Property

        Public Overridable ReadOnly Property DateTimeFormat As String Implements IConvert.DateTimeFormat
            Get
                If m_DateTimeFormat Is Nothing Then
                    ' If the option comes back as Nothing, it is stored as an empty string so the
                    ' template is read only once.
                    m_DateTimeFormat = m_State.Template.GetOption("Localization", "DateTimeFormat")
                    If m_DateTimeFormat Is Nothing Then
                        m_DateTimeFormat = ""
                    End If
                End If
                Return m_DateTimeFormat
            End Get
        End Property

        Public Overridable Function FormatDate(Value As Nullable(Of Date)) As String Implements IConvert.FormatDate
            If Value.HasValue Then
                ' With an empty format string, ToString falls back to the culture's general date
                ' and time pattern.
                Return Value.Value.ToString(DateTimeFormat, CultureInfo)
            Else
                ' A missing date formats as an empty string, not Nothing.
                Return ""
            End If
        End Function

        Public Overridable Function TryParseDate(Value As String, ByRef Result As Date) As Boolean Implements IConvert.TryParseDate
            ' Passes the same format and culture that FormatDate uses.
            Return Common.TryParseDate(Value, DateTimeFormat, CultureInfo, Result)
        End Function

        Public Overridable Function TryParseDecimal(Value As String, ByRef Result As Decimal) As Boolean Implements IConvert.TryParseDecimal
            ' NumberStyles.Any accepts currency symbols, group separators, parentheses and
            ' exponents in the culture's notation. For example, "$1,234.50" under en-US parses to
            ' 1234.5.
            Return Decimal.TryParse(Value, Globalization.NumberStyles.Any, CultureInfo.NumberFormat, Result)
        End Function

        Public Overridable Function TryParseDouble(Value As String, ByRef Result As Double) As Boolean Implements IConvert.TryParseDouble
            ' Uses the same styles as TryParseDecimal, but results are binary floating point and
            ' may not be exact.
            Return Double.TryParse(Value, Globalization.NumberStyles.Any, CultureInfo.NumberFormat, Result)
        End Function

        Public Overridable Function TryParseSingle(Value As String, ByRef Result As Single) As Boolean Implements IConvert.TryParseSingle
            Return Single.TryParse(Value, Globalization.NumberStyles.Any, CultureInfo.NumberFormat, Result)
        End Function
    End Class

    ''' <summary>
    ''' Pairs a key (code, base ID, ID) with a description. The shared helpers treat a List(Of Code)
    ''' as a set on that key.
    ''' </summary>
    Public Class Code
        Protected m_Code As String
        Protected m_BaseID As String
        Protected m_ID As String
        Protected m_Description As String

        Public Sub New(Code As String, BaseID As String, ID As String, Description As String)
            ' Each value goes through CStr2, and Equals passes its arguments through CStr2 as
            ' well, so stored and compared values are normalized the same way.
            m_Code = CStr2(Code)
            m_BaseID = CStr2(BaseID)
            m_ID = CStr2(ID)
            m_Description = CStr2(Description)
        End Sub

        ReadOnly Property CodeValue As String
            Get
                Return m_Code
            End Get
        End Property

        ReadOnly Property BaseID As String
            Get
                Return m_BaseID
            End Get
        End Property

        ReadOnly Property ID As String
            Get
                Return m_ID
            End Get
        End Property

        ReadOnly Property Description As String
            Get
                Return m_Description
            End Get
        End Property

        ''' <summary>
        ''' Compares only the three key parts, ignoring case under invariant rules; Description
        ''' plays no part. This is an overload, not an override of Object.Equals, so List methods
        ''' such as Contains or IndexOf do not use it.
        ''' </summary>
        Public Function Equals(Code As String, BaseID As String, ID As String) As Boolean
            Return String.Equals(m_Code, CStr2(Code), StringComparison.InvariantCultureIgnoreCase) AndAlso _
                String.Equals(m_BaseID, CStr2(BaseID), StringComparison.InvariantCultureIgnoreCase) AndAlso _
                String.Equals(m_ID, CStr2(ID), StringComparison.InvariantCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' If the key is already present, the existing entry is returned with its first
        ''' description. For example, adding ("a","1","2","New") after ("A","1","2","Old") returns
        ''' the "Old" entry and the list keeps one item. Codes must not be Nothing when the key is
        ''' new, because Codes.Add is then called on it.
        ''' </summary>
        Public Shared Function Add(Codes As List(Of Code), Code As String, BaseID As String, ID As String, Description As String) As Code
            Dim objCode = Find(Codes, Code, BaseID, ID)
            If objCode Is Nothing Then
                objCode = New Code(Code, BaseID, ID, Description)
                Codes.Add(objCode)
            End If
            Return objCode
        End Function

        ''' <summary>
        ''' Scans the list in order and returns the first match. A Nothing list gives Nothing.
        ''' </summary>
        Public Shared Function Find(Codes As List(Of Code), Code As String, BaseID As String, ID As String) As Code
            If Codes IsNot Nothing Then
                For Each objCode In Codes
                    If objCode.Equals(Code, BaseID, ID) Then Return objCode
                Next
            End If
            Return Nothing
        End Function

        Public Shared Function Contains(Codes As List(Of Code), Code As String, BaseID As String, ID As String) As Boolean
            Return Find(Codes, Code, BaseID, ID) IsNot Nothing
        End Function
    End Class
End Namespace
