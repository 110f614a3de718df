Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.DataAccess.DbSelect

Namespace ACCTivateApp.ACCTivate.DataPresentation
''' <summary>
''' A class used to represent a filter in a filter list control such as a combobox or a dropdown.
''' </summary>
''' <remarks></remarks>
Public Class FilterDefinition
    Public Property GUID As Guid
    Public Property Description As String
    ''' <summary>
    ''' An SQL statement which which to filter.
    ''' </summary>
    ''' <remarks>
    ''' Currently we are only supporting very simple "WHERE" clauses.
    ''' </remarks>
    Public Property Definition As String
    Public Property Attributes As FilterAttributes
    Public Sub New(GUID As Guid, Description As String, Definition As String, Attributes As FilterAttributes)
        Me.GUID = GUID
        Me.Description = Description
        Me.Definition = Definition
        Me.Attributes = Attributes
    End Sub
    ''' <summary>
    ''' A fixed GUID, so it is the same on every run and can be compared with a filter's GUID.
    ''' </summary>
    Public Shared ReadOnly Property CustomFilterGUID As Guid = New Guid("c20e7e10-63fe-4fbb-b6ee-9f4c037bb57c")

End Class
''' <summary>
''' Class used to work with one price for a specific product, warehouse, currency, etc.
''' </summary>
''' <remarks></remarks>
Public Class PriceInfo
    ''' <summary>
    ''' THe warehouse ID (if any) for which this price applies.
    ''' </summary>
    ''' <remarks>
    ''' Nullable. If null this price applies to ALL warehouses
    ''' </remarks>
    Public ReadOnly Property GUIDWarehouse As Guid?
    ''' <summary>
    ''' THe dispayable ID of the warehouse (if any) for which this price applies.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property WarehouseID As String
    ''' <summary>
    ''' The descriptionof the warehouse (if any) for which this price applies.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property WarehouseDesc As String

    ''' <summary>
    ''' The curency (if any) for which this price applies.
    ''' </summary>
    ''' <remarks>
    ''' Nullable. If null this price applies to ALL currencies.
    ''' </remarks>
    Public ReadOnly Property GUIDCurrency As Guid?
    ''' <summary>
    ''' The code of the currency (if any) for which this price applies.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrencyCode As String
    ''' <summary>
    ''' A description of the type of pricing represented.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property PriceDesc As String
    Public ReadOnly Property EffectivePrice As String
    Public ReadOnly Property QuantityBreaks As String
    Public ReadOnly Property EffectiveDates As String
    Public ReadOnly Property PriceIsComputed As Boolean
    Public ReadOnly Property PriceInfo As Product.PriceInfo
    ''' <summary>
    ''' PriceInfo must not be Nothing, because its members are read without a check. All display
    ''' strings are built once here and are not refreshed if the source object changes later.
    ''' </summary>
    Public Sub New(GUIDWarehouse As Guid?, WarehouseID As String, WarehouseDesc As String, GUIDCurrency As Guid?, CurrencyCode As String, PriceInfo As Product.PriceInfo)
        Me._GUIDWarehouse = GUIDWarehouse
        ' With no warehouse GUID, the WarehouseID and WarehouseDesc arguments are ignored and the
        ' price reads as applying to all warehouses.
        If GUIDWarehouse Is Nothing Then
            _WarehouseID = Nothing
            Me._WarehouseDesc = "All warehouses"
        Else
            Me._WarehouseID = WarehouseID
            Me._WarehouseDesc = WarehouseDesc
        End If
        Me._GUIDCurrency = GUIDCurrency
        Me._CurrencyCode = CurrencyCode
        Me._PriceInfo = PriceInfo
        ' Every rule is treated as computed except a plain price; only the "" and "P" branch
        ' clears this flag.
        _PriceIsComputed = True
        'Price Type Data    Description
        '--------------     -----------
        'P                  Actual price for iamount 1
        'C%                 Cost plus a percent
        'C$                 Cost plus an amount
        'M%                 Most recent cost plus a percent
        'M$                 Most recent cost plus amonunt
        'L%                 List price minus a percent
        'L$                 List price plus an amount
        'S$                 Standard Cost plus an amount
        'S%                 Standard cost plus a percent

        Select Case PriceInfo.PriceType
            Case "", "P"
                ' "{0:c}" uses the current culture's currency format, not CurrencyCode, so a
                ' foreign-currency price is shown with the local symbol.
                _PriceDesc = String.Format("{0:c}/{1}", Me.PriceInfo.Price, Me.PriceInfo.PriceUnit)
                _PriceIsComputed = False

            Case "C%"
                ' For the rule types, RawPrice holds the percent or amount itself, not the final
                ' price; "#,0.##" turns 1234.5 into "1,234.5" and 10 into "10".
                _PriceDesc = String.Format("Cost + {0:#,0.##}%/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "C$"
                _PriceDesc = String.Format("Cost + {0:c}/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "M%"
                _PriceDesc = String.Format("Last Cost + {0:#,0.##}%/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "M$"
                _PriceDesc = String.Format("Last Cost + {0:c}/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "L%"
                _PriceDesc = String.Format("List - {0:#,0.##}%/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "L$"
                _PriceDesc = String.Format("List + {0:c}/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "S%"
                _PriceDesc = String.Format("Management Cost + {0:#,0.##}%/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
            Case "S$"
                _PriceDesc = String.Format("Management Cost + {0:c}/{1}", Me.PriceInfo.RawPrice, Me.PriceInfo.PriceUnit)
        End Select
        ' This always shows Price, whatever the rule, so a computed price shows both its rule and
        ' its result.
        _EffectivePrice = String.Format("{0:c}/{1}", Me.PriceInfo.Price, Me.PriceInfo.PriceUnit)
        ' For example, LowQty 10 and HighQty 49 give "10 to 49". With neither bound set,
        ' QuantityBreaks stays Nothing.
        If PriceInfo.LowQty.HasValue AndAlso PriceInfo.HighQty.HasValue Then
            _QuantityBreaks = String.Format("{0:#,0.##} to {1:#,0.##}", PriceInfo.LowQty, PriceInfo.HighQty)
        ElseIf PriceInfo.LowQty.HasValue Then
            _QuantityBreaks = String.Format("{0:#,0.##} or more", PriceInfo.LowQty)
        ElseIf PriceInfo.HighQty.HasValue Then
            _QuantityBreaks = String.Format("{0:#,0.##} or less", PriceInfo.HighQty)
        End If

        _EffectiveDates = Queries.FormatEffectiveDate(PriceInfo.EffectiveDate, PriceInfo.ExpirationDate)
    End Sub
End Class

End Namespace
