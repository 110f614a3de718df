Imports System.IO
Imports System.Text
Imports System.Xml
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.Optimization

Namespace ACCTivateApp.ACCTivate
Public Class WarehouseLayout
    Public Boundaries As New List(Of BoundaryCanvasItem)
    Public Arrows As New List(Of ArrowCanvasItem)
    Public Locations As New List(Of WHLocationCanvasItem)

    Public WithEvents WorkspaceTransform As New WorkspaceTransform
    Public ScaleValue As Decimal = 1                                    'for future use
    Public ScaleUnit As String = ""                                     'for future use
    Public SnapSize As Decimal = 1                                      'for future use

    Friend m_Company As Company
    Friend m_GUIDWarehouse As System.Guid
    Friend m_WHLocationRecords As New List(Of WHLocationRecord)         'a list of WarehouseLocationRecords, including those for invalid locations
    Friend m_Groups As New Dictionary(Of String, WHLocationGroup)       'locations that have been assigned Groups, keyed by lcase(Group)
    Friend m_GUIDWHLocationToRecord As New Dictionary(Of Guid, WHLocationRecord)    'locations that have been assigned valid GUIDWHLocations
    Friend m_DescriptionToRecord As New Dictionary(Of String, WHLocationRecord)     'locations that have not received a valid GUIDWHLocation, keyed by lcase(Location Description)

    Private m_Font As New Font("Segoe UI", 9.0!)
    Private m_HasPointsOnPath As Boolean = False
    Private m_ShortestAllowableLengthInPixels As Single = 0
    Private m_Dirty As Boolean

    Private Encoding As New UTF8Encoding(False)

    Public Shared Packing_GUIDWHLocation As New System.Guid("{BB1CF983-5E27-4578-AF86-3FE4B55434AD}")
    Public Shared Receiving_GUIDWHLocation As New System.Guid("{EEB1D8A1-21E6-48C3-93E6-96151C30AD47}")

    Public Class WHLocationRecord
        Implements IComparable(Of WHLocationRecord)

        Public Description As String
        Public Group As String
        Public Zone As String
        Public GUIDWHLocation As System.Guid
        Public BuiltIn As Boolean                                       'indicates if the location is built-in like Receiving and Packing, or user defined under Settings | Company | Locations
        Public Temporary As Boolean                                     'indicates if the location is temporary, like old locations in a Warehouse Layout
        Public Sequence As Int32

        Public Sub New(Description As String, Group As String, Zone As String, GUIDWHLocation As System.Guid, BuiltIn As Boolean, Temporary As Boolean, Optional Sequence As Int32? = Nothing)
            Me.Description = Description
            Me.Group = Group
            Me.Zone = Zone
            Me.GUIDWHLocation = GUIDWHLocation
            Me.BuiltIn = BuiltIn
            Me.Temporary = Temporary
            ' A missing Sequence is stored as -1.
            Me.Sequence = If(Sequence, -1)
        End Sub

        ''' <summary>
        ''' Order: built-in records first, then ascending Sequence, then natural description order.
        ''' Records without a Sequence hold -1, so they sort before every sequenced record.
        ''' </summary>
        Public Function CompareTo(Other As WarehouseLayout.WHLocationRecord) As Integer Implements IComparable(Of WarehouseLayout.WHLocationRecord).CompareTo
            If Me.BuiltIn <> Other.BuiltIn Then
                Return If(Me.BuiltIn, -1, 1)            'if one is built-in and the other is not, the built-in one wins
            ElseIf Me.Sequence <> Other.Sequence Then
                Return Me.Sequence.CompareTo(Other.Sequence)
            End If

            Return NaturalStringComparison(Me.Description, Other.Description)
        End Function
    End Class

    Public Class WHLocationGroup
        Public Name As String
        Public Locations As New List(Of WHLocationRecord)

        Public Sub New(Name As String)
            Me.Name = Name
        End Sub
    End Class

#Region "Events"
    Public Event Added(Item As List(Of CanvasItem))
    Public Event InvalidateAll()
    Public Event Invalidated(Rect As Rectangle)
    Public Event Cleared()
    Public Event Removed(Item As List(Of CanvasItem))
    Public Event TransformModified()
#End Region

    ''' <summary>
    ''' True only for the two built-in locations, Receiving and Packing.
    ''' </summary>
    Public Shared Function IsInternal(GUIDWHLocation As System.Guid) As Boolean
        Return (GUIDWHLocation.Equals(Receiving_GUIDWHLocation) OrElse GUIDWHLocation.Equals(Packing_GUIDWHLocation))
    End Function

    ''' <summary> Gets the transform matrix </summary>
    Public ReadOnly Property Transform As System.Drawing.Drawing2D.Matrix
        Get
            Return Me.WorkspaceTransform.Transform
        End Get
    End Property

    ''' <summary> Gets the inverse of the transform matrix </summary>
    Public ReadOnly Property InverseTransform As System.Drawing.Drawing2D.Matrix
        Get
            Return Me.WorkspaceTransform.InverseTransform
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return m_Font
        End Get
    End Property

    Public Property Dirty As Boolean
        Get
            Return m_Dirty
        End Get
        Set(value As Boolean)
            m_Dirty = value
        End Set
    End Property

    Public Function GetLocationRecord(GUIDWHLocation As System.Guid) As WHLocationRecord
        ' Returns Nothing for a GUID that is not registered.
        Return If(m_GUIDWHLocationToRecord.ContainsKey(GUIDWHLocation), m_GUIDWHLocationToRecord(GUIDWHLocation), Nothing)
    End Function

    Private Sub WriteLocationsToTextFile()
        Using Writer As New StreamWriter(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) & "\Locations.txt", False, Encoding)
            For Each Record As WHLocationRecord In m_WHLocationRecords
                Writer.WriteLine("AddWHLocationRecord(New WHLocationRecord(""" & Replace(Record.Description, """", """""") & """, New Guid(""" & Record.GUIDWHLocation.ToString() & """), False))")
            Next
        End Using
    End Sub

    '.........................................................................................................................
    ' Function: GetWHLocationRecord
    '  Purpose: If there is a valid GUIDWHLocation, the corresponding WHLocationRecord is returned.
    '           Otherwise, a WHLocationRecord matching Description is returned. If the Description is
    '           not found, a WHLocationRecord with specified properties is created and returned.
    '
    Private Function GetWHLocationRecord(Description As String, GUIDWHLocation As System.Guid) As WHLocationRecord
        ' GUID takes precedence over description, so a location renamed in the company records is
        ' still matched by its GUID. A location whose GUID is unknown matches the first
        ' non-built-in record with the same description, ignoring case.
        If m_GUIDWHLocationToRecord.ContainsKey(GUIDWHLocation) Then
            Return m_GUIDWHLocationToRecord(GUIDWHLocation)
        ElseIf m_DescriptionToRecord.ContainsKey(LCase(Description)) Then
            Return m_DescriptionToRecord(LCase(Description))
        Else
            ' The new record is temporary, with no group or zone, and its GUID is registered, so
            ' later lookups with the same GUID return it instead of creating another.
            Dim Record As New WHLocationRecord(Description, "", "", GUIDWHLocation, False, True)
            AddWHLocationRecord(Record)
            Return Record
        End If
    End Function

    '.........................................................................................................................
    ' Function: FixupWarehouseLocationRecordPointers
    '  Purpose: Environment is as follows:
    '             - A number of locations have been added to the WarehouseLayout
    '             - The locations have been added to appropriate locations and groups and assigned GUIDWHLocations.
    '           This routine walks through the collection of locations and modifies each location to point to
    '           an appropriate WarehouseLocationRecord consistent with what the company locations say.
    '
    Private Sub FixupWarehouseLocationRecordPointers()
        ' Collects the GUIDs of locations placed individually, so the group pass can leave them
        ' out of every group.
        Dim GUIDInvalidLocations As New Dictionary(Of System.Guid, Boolean)

        'first, tackle the locations
        For Each Location As WHLocationCanvasItem In Locations
            If Not Location.IsGroup Then
                'locations are straightforward - they have been assigned a unique WHLocationRecord
                Dim LocationRecord As WHLocationRecord = GetWHLocationRecord(Location.Records(0).Description, Location.Records(0).GUIDWHLocation)
                If Not GUIDInvalidLocations.ContainsKey(LocationRecord.GUIDWHLocation) Then GUIDInvalidLocations.Add(LocationRecord.GUIDWHLocation, True)
                Location.Records(0) = LocationRecord
                Location.Caption = Location.Records(0).Description
            End If
        Next

        'next, tackle the group locations
        For Each GroupLocation As WHLocationCanvasItem In Locations
            ' This pass must follow the individual pass, which fills the exclusion set. Group
            ' members are rebuilt from the company groups by caption, ignoring case; a caption
            ' with no matching group leaves the item with no records.
            If GroupLocation.IsGroup Then
                GroupLocation.Records.Clear()

                Dim sLCaption As String = LCase(GroupLocation.Caption)
                If m_Groups.ContainsKey(sLCaption) Then
                    Dim Group As WHLocationGroup = m_Groups(sLCaption)

                    'add the Group location records, except for any for locations that must be excluded
                    For Each Record As WHLocationRecord In Group.Locations
                        If Not GUIDInvalidLocations.ContainsKey(Record.GUIDWHLocation) Then
                            GroupLocation.Records.Add(Record)
                        End If
                    Next
                    GroupLocation.Caption = Group.Name
                End If
            End If
        Next
    End Sub
    '.........................................................................................................................
    Private Sub ClearWarehouseLocationRecords()
        m_WHLocationRecords.Clear()
        m_GUIDWHLocationToRecord.Clear()
        m_DescriptionToRecord.Clear()
        m_Groups.Clear()
    End Sub
    '.........................................................................................................................
    'load records for built-in locations like Receiving and Packing
    Private Sub LoadBuiltInLocationRecords()
        AddWHLocationRecord(New WHLocationRecord("Packing", "", "", Packing_GUIDWHLocation, True, False))
        AddWHLocationRecord(New WHLocationRecord("Receiving", "", "", Receiving_GUIDWHLocation, True, False))
    End Sub
    '.........................................................................................................................
    'reads the Company Locations table, and adds corresponding location records to the list
    Public Sub RefreshWarehouseLocationRecords()
        ' Nothing is cleared or reloaded unless both a company and a warehouse are set; otherwise
        ' the previous records stay in place.
        If Not m_Company Is Nothing AndAlso Not m_GUIDWarehouse.Equals(System.Guid.Empty) Then
            ClearWarehouseLocationRecords()
            If Not m_GUIDWarehouse.Equals(System.Guid.Empty) Then
                LoadBuiltInLocationRecords()
                Dim MyDataView As New DataView(m_Company.WHLocation, "GUIDWarehouse = '" & m_GUIDWarehouse.ToString() & "'", "Description", DataViewRowState.CurrentRows)
                For Each Row As DataRowView In MyDataView
                    Dim Description As String = Common.CStr2(Row("Description"))
                    Dim Group As String = Common.CStr2(Row("Group"))
                    Dim Zone As String = Common.CStr2(Row("Zone"))
                    Dim GUIDWHLocation As Guid = CType(Row("GUIDWHLocation"), Guid)
                    AddWHLocationRecord(New WHLocationRecord(Description, Group, Zone, GUIDWHLocation, False, False, Common.NothingIfNull(Row("Sequence"))))
                Next
                ' Sorting after all rows are added orders both the full list and every group's
                ' members.
                SortLocationRecords()
            End If
            ' Run last, so canvas items point at the freshly loaded records rather than the
            ' cleared ones.
            FixupWarehouseLocationRecordPointers()
        End If
    End Sub

    Private Sub SortLocationRecords()
        ' This uses WHLocationRecord.CompareTo, so built-ins come first and Sequence outranks
        ' description.
        m_WHLocationRecords.Sort()                                  'descriptions

        For Each Item As KeyValuePair(Of String, WHLocationGroup) In m_Groups
            Item.Value.Locations.Sort()                                 'sort by Sequence, then description
        Next
    End Sub

    Public Property Company As Company
        Get
            Return m_Company
        End Get
        Set(value As Company)
            ' Reloads only when the reference changes, or when set to Nothing while no records are
            ' loaded.
            If Not Object.ReferenceEquals(m_Company, value) OrElse (value Is Nothing AndAlso m_WHLocationRecords.Count = 0) Then
                m_Company = value
                RefreshWarehouseLocationRecords()
            End If
        End Set
    End Property

    Public Property GUIDWarehouse As System.Guid
        Get
            Return m_GUIDWarehouse
        End Get
        Set(value As System.Guid)
            If Not value.Equals(m_GUIDWarehouse) Then
                m_GUIDWarehouse = value
                RefreshWarehouseLocationRecords()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Registers a record in the list, in its group and in both lookup dictionaries. A GUID may be
    ''' registered only once, since Dictionary.Add throws ArgumentException on a duplicate key.
    ''' </summary>
    Private Sub AddWHLocationRecord(Record As WHLocationRecord)
        'add the new record
        m_WHLocationRecords.Add(Record)

        'add the new record's Group to the collection of Groups
        If Not Record.Group = "" Then
            Dim sLRecordGroup As String = LCase(Record.Group)
            ' Groups are keyed by lower-cased name. The displayed name is the spelling of the
            ' first record that introduced the group.
            If Not m_Groups.ContainsKey(sLRecordGroup) Then m_Groups.Add(sLRecordGroup, New WHLocationGroup(Record.Group))
            m_Groups(sLRecordGroup).Locations.Add(Record)
        End If

        'add an entry for the new record into the GUIDWHLocation/record dictionary and the Description/record dictionary
        m_GUIDWHLocationToRecord.Add(Record.GUIDWHLocation, Record)
        ' Built-in records are left out of the description lookup, so a caption such as "Packing"
        ' with an unknown GUID does not resolve to the built-in location. Only the first record
        ' per lower-cased description is kept here; later ones with the same description are
        ' reachable only by GUID.
        If Not Record.BuiltIn AndAlso Not m_DescriptionToRecord.ContainsKey(LCase(Record.Description)) Then m_DescriptionToRecord.Add(LCase(Record.Description), Record)
    End Sub
    '.........................................................................................................................
    ' Sub: Clear
    '  Purpose: Removes all items from the layout
    '
    Public Sub Clear()
        ' Only drawing items and settings are cleared; the company, warehouse and location records
        ' are kept.
        Me.WorkspaceTransform.Clear()
        Me.ScaleValue = 1
        Me.ScaleUnit = ""
        Me.SnapSize = 1

        Arrows.Clear()
        Boundaries.Clear()
        Locations.Clear()
        m_HasPointsOnPath = False
        m_Dirty = False
    End Sub
    '.........................................................................................................................
    ' Sub: AddInternal
    '  Purpose: Adds an item to the layout. Notes:
    '           - The item may or may not have been translated by the transform
    '
    Public Sub AddInternal(Item As ICanvasItem)
        ' Items of other types are ignored here, but Add still marks the layout dirty and raises
        ' Added for them.
        If TypeOf Item Is ArrowCanvasItem Then
            Arrows.Add(CType(Item, ArrowCanvasItem))
            Invalidate(Item)
        ElseIf TypeOf Item Is BoundaryCanvasItem Then
            Boundaries.Add(CType(Item, BoundaryCanvasItem))
            Invalidate(Item)
        ElseIf TypeOf Item Is WHLocationCanvasItem Then
            Locations.Add(CType(Item, WHLocationCanvasItem))
            Invalidate(Item)
        End If
    End Sub
    '.........................................................................................................................
    Public Sub Add(Item As ICanvasItem)
        AddInternal(Item)

        Dim Items As New List(Of CanvasItem)
        ' Item must be a CanvasItem, or this cast throws InvalidCastException.
        Items.Add(CType(Item, CanvasItem))
        m_Dirty = True
        RaiseEvent Added(Items)
    End Sub
    '.........................................................................................................................
    Public Sub Add(Items As List(Of CanvasItem))
        For Each Item As CanvasItem In Items
            AddInternal(Item)
        Next

        m_Dirty = True
        RaiseEvent Added(Items)
    End Sub
    '.........................................................................................................................
    Private Sub RemoveInternal(Item As ICanvasItem)
        If TypeOf Item Is ArrowCanvasItem Then
            ' List.Remove ignores an item that is not in the list, but its area is still
            ' invalidated.
            Arrows.Remove(CType(Item, ArrowCanvasItem))
            Invalidate(Item)
        ElseIf TypeOf Item Is BoundaryCanvasItem Then
            Boundaries.Remove(CType(Item, BoundaryCanvasItem))
            Invalidate(Item)
        ElseIf TypeOf Item Is WHLocationCanvasItem Then
            Locations.Remove(CType(Item, WHLocationCanvasItem))
            Invalidate(Item)
        End If
    End Sub
    '.........................................................................................................................
    Public Sub Remove(Item As ICanvasItem)
        RemoveInternal(Item)

        Dim ItemList As New List(Of CanvasItem)
        ItemList.Add(CType(Item, CanvasItem))

        m_Dirty = True
        RaiseEvent Removed(ItemList)
    End Sub
    '.........................................................................................................................
    Public Sub Remove(Items As List(Of CanvasItem))
        For Each Item As CanvasItem In Items
            RemoveInternal(Item)
        Next

        m_Dirty = True
        RaiseEvent Removed(Items)
    End Sub
    '.........................................................................................................................
    Public ReadOnly Property WHLocationRecords As List(Of WHLocationRecord)
        Get
            Return m_WHLocationRecords
        End Get
    End Property

    Public ReadOnly Property Groups As Dictionary(Of String, WHLocationGroup)
        Get
            Return m_Groups
        End Get
    End Property

    '.........................................................................................................................
    ' Property: ShortestAllowableLengthInPixels
    '           ShortestAllowableLengthInDesignUnits
    '  Purpose: Used to specify the shortest allowable length of an arrow/line. A fixed length is not very convenient when
    '           we're zoomed in, or zoomed far out.
    '
    Public Property ShortestAllowableLengthInPixels As Single
        Get
            Return m_ShortestAllowableLengthInPixels
        End Get
        Set(value As Single)
            m_ShortestAllowableLengthInPixels = value
        End Set
    End Property
    Private ReadOnly Property ShortestAllowableLengthInDesignUnits As Single
        Get
            ' Recomputed on each read, so it follows the current zoom.
            Return ToDesignUnits(m_ShortestAllowableLengthInPixels)
        End Get
    End Property
    '.........................................................................................................................
    ' Sub: ValidateItem
    '  Purpose: Many things can happen to a warehouse layout that can potentially render the layout "invalid": arrows can
    '           overlap, boundaries can overlap; can also have an effect on locations
    '
    Public Sub ValidateItem(Item As ICanvasItem)
        Dim ItemList As New List(Of CanvasItem)

        'first, make sure the item is not too short; if so, just remove it - no other checks are needed
        If TypeOf Item Is LineCanvasItem AndAlso ContainsItem(Item) Then
            Dim LineItem As LineCanvasItem = CType(Item, LineCanvasItem)
            ' The threshold is set in pixels and converted to design units at the current zoom, so
            ' the same on-screen length applies at any zoom.
            If LineItem.Length < ShortestAllowableLengthInDesignUnits Then
                'remove this item from the layout
                Remove(Item)
            Else
                'next, we must check for endpoints that are on a line, and split any lines they cross
                If TypeOf Item Is ArrowCanvasItem Then
                    Dim MyArrow As ArrowCanvasItem = CType(Item, ArrowCanvasItem)

                    ' New pieces are collected and added after the loop, because adding to Arrows
                    ' while it is enumerated with For Each throws InvalidOperationException.
                    Dim NewItems As New List(Of CanvasItem)

                    'check arrows for endpoints on other arrows
                    For Each Arrow As ArrowCanvasItem In Arrows
                        If Not Arrow Is MyArrow Then
                            ' Each other arrow is cut where this arrow begins or ends. The other
                            ' arrow is shortened in place, and the returned piece covers the rest.
                            Dim NewArrow As LineCanvasItem = SplitLineItem(Arrow, MyArrow.BeginPoint)
                            Dim FirstPiece As LineCanvasItem = NewArrow
                            If Not NewArrow Is Nothing Then
                                NewItems.Add(NewArrow)
                            End If

                            NewArrow = SplitLineItem(Arrow, MyArrow.EndPoint)
                            If NewArrow Is Nothing AndAlso Not FirstPiece Is Nothing Then NewArrow = SplitLineItem(FirstPiece, MyArrow.EndPoint)
                            If Not NewArrow Is Nothing Then
                                NewItems.Add(NewArrow)
                            End If
                        End If
                    Next
                    Add(NewItems)
                ElseIf TypeOf Item Is BoundaryCanvasItem Then
                    Dim MyBoundary As BoundaryCanvasItem = CType(Item, BoundaryCanvasItem)

                    ' New pieces are added after the loop for the same reason, since Boundaries is
                    ' being enumerated.
                    Dim NewItems As New List(Of CanvasItem)

                    'check boundaries for endpoints on other boundaries
                    For Each Boundary As BoundaryCanvasItem In Boundaries
                        If Not Boundary Is MyBoundary Then
                            Dim NewBoundary As LineCanvasItem = SplitLineItem(Boundary, MyBoundary.BeginPoint)
                            Dim FirstPiece As LineCanvasItem = NewBoundary
                            If Not NewBoundary Is Nothing Then
                                NewItems.Add(NewBoundary)
                            End If

                            NewBoundary = SplitLineItem(Boundary, MyBoundary.EndPoint)
                            If NewBoundary Is Nothing AndAlso Not FirstPiece Is Nothing Then NewBoundary = SplitLineItem(FirstPiece, MyBoundary.EndPoint)
                            If Not NewBoundary Is Nothing Then
                                NewItems.Add(NewBoundary)
                            End If
                        End If
                    Next
                    Add(NewItems)
                End If

                'now we have to check the arrows or boundaries that we just created for line items that are identical with our given line item;
                'they must be deleted so we don't have duplicate overlapping lines
                For Each ArrowItem As ArrowCanvasItem In Arrows
                    ' The duplicate check runs against arrows and boundaries whatever this item's
                    ' type. It matches either direction and uses exact point equality.
                    If Not ArrowItem Is Item AndAlso _
                        ((ArrowItem.BeginPoint = LineItem.BeginPoint AndAlso ArrowItem.EndPoint = LineItem.EndPoint) OrElse _
                         (ArrowItem.EndPoint = LineItem.BeginPoint AndAlso ArrowItem.BeginPoint = LineItem.EndPoint)) Then
                        ' Matches are collected and removed after the loop, again because the list
                        ' is being enumerated.
                        ItemList.Add(ArrowItem)
                    End If
                Next
                Remove(ItemList)
                ItemList.Clear()

                'next, we basically do the same thing with all boundaries
                For Each BoundaryItem As BoundaryCanvasItem In Boundaries
                    If Not BoundaryItem Is Item AndAlso _
                        ((BoundaryItem.BeginPoint = LineItem.BeginPoint AndAlso BoundaryItem.EndPoint = LineItem.EndPoint) OrElse _
                         (BoundaryItem.EndPoint = LineItem.BeginPoint AndAlso BoundaryItem.BeginPoint = LineItem.EndPoint)) Then
                        ItemList.Add(BoundaryItem)
                    End If
                Next
                Remove(ItemList)
            End If
        End If
    End Sub
    '.........................................................................................................................
    Public Function SplitLineItem(LineItem As LineCanvasItem, Point As PointF) As LineCanvasItem
        ' Cuts LineItem at Point when Point lies inside it: LineItem keeps Begin to Point, and the
        ' returned item runs from Point to the original End. The caller must add the returned
        ' item. Returns Nothing when no cut is made.
        Dim Length As Single = LineItem.Length
        Dim t As Single

        'see if the point lies on the line
        Dim PointOnPath As PointF = LineItem.PointClosestTo(Point, t, True, False, False)
        Dim Dist As Single = Point.DistanceTo(PointOnPath)
        If t > 0 AndAlso t < 1 AndAlso Dist < Length / 1000 Then              'if the point lies approximately on the line and is not one of the line's endpoints
            ' Invalidated before and after the change, so both the old and the new extent are
            ' repainted.
            Invalidate(LineItem)

            'save the line's original end point
            Dim EndPoint As PointF = LineItem.EndPoint

            'change the existing line item's end point and recreate the line item; we may be reducing the line item to zero length, but that OK - it will be removed from the layout
            LineItem.EndPoint = Point
            Invalidate(LineItem)

            'add a new line that begins at the cutting point and ends at the original endpoint
            If TypeOf LineItem Is ArrowCanvasItem Then
                Dim Arrow As New ArrowCanvasItem(Me)
                Arrow.BeginPoint = Point
                ' The new piece keeps the original arrow's direction and two-way setting.
                Arrow.TwoWay = CType(LineItem, ArrowCanvasItem).TwoWay
                Arrow.EndPoint = EndPoint
                Return Arrow
            Else
                Dim Boundary As New BoundaryCanvasItem(Me)
                Boundary.BeginPoint = Point
                Boundary.EndPoint = EndPoint
                Return Boundary
            End If
        Else
            Return Nothing
        End If
    End Function
    '.........................................................................................................................
    ' Function: ContainsItem
    '  Purpose: Indicates if the item is contained in the current layout
    '
    Public Function ContainsItem(Item As ICanvasItem) As Boolean
        If TypeOf Item Is ArrowCanvasItem Then
            Return Arrows.Contains(CType(Item, ArrowCanvasItem))
        ElseIf TypeOf Item Is BoundaryCanvasItem Then
            Return Boundaries.Contains(CType(Item, BoundaryCanvasItem))
        ElseIf TypeOf Item Is WHLocationCanvasItem Then
            Return Locations.Contains(CType(Item, WHLocationCanvasItem))
        Else
            Return False
        End If
    End Function
    '.........................................................................................................................
    Public Sub Invalidate(Bounds As RectangleF)
        Bounds = Transform.TransformRectangle(Bounds)
        ' The 5-unit margin is added after the transform, so it does not scale with zoom; a single
        ' point becomes a 10 by 10 area.
        Bounds.Inflate(5, 5)
        RaiseEvent Invalidated(Bounds.ToRectangle())
    End Sub
    '.........................................................................................................................
    Public Sub Invalidate(Point As PointF)
        Invalidate(New RectangleF(Point.X, Point.Y, 0, 0))
    End Sub
    '.........................................................................................................................
    Public Sub Invalidate(Item As ICanvasItem)
        Invalidate(Item.GetInvalidationBounds())
    End Sub
    '.........................................................................................................................
    Public Function ToDesignUnits(PixelLength As Single) As Single
        ' Example: at ZoomFactor 2, 10 pixels are 5 design units.
        Return PixelLength / WorkspaceTransform.ZoomFactor
    End Function
    '.........................................................................................................................
    Public Function ToPixels(DesignUnitLength As Single) As Single
        Return DesignUnitLength * WorkspaceTransform.ZoomFactor
    End Function
    '.........................................................................................................................
    Public Sub FindPathPoints()
        For Each Location As WHLocationCanvasItem In Locations
            Location.FindPointOnPath()
        Next
        ' Cleanup must run before validation. It spreads apart locations that share a T, and
        ' validation then flags only those still sitting on the same point.
        CleanupPathPoints()
        ValidatePathPoints()
        RaiseEvent InvalidateAll()
        m_HasPointsOnPath = True
    End Sub
    '.........................................................................................................................
    Public Sub ClearPathPoints()
        For Each Location As WHLocationCanvasItem In Locations
            Location.ClearPointOnPath()
        Next
        m_HasPointsOnPath = False
    End Sub
    '.........................................................................................................................
    Protected Sub CleanupPathPoints()
        'Note: This routine will tweak points on arrows to correct the "left-right" index situation described below
        'Consider the more such as that shown below:

        '          /   \                     /   \
        '         /     \                   /     \
        '        /       \                 /       \
        '   A         D                A           D
        '      \         \               /             \
        '       \         \             /               \
        '    B   \         \                 C          \
        '         \         \           /                 \
        '          \         E         /                   E
        '           \                 /
        '            \               /   Left
        '   Left      F             F    (C < B)
        '             (C < A)       A    (H = F)
        '    (H = E)                B    A --> P > $50
        ' A --> P > $50
        ' B --> P < $50

        'If $50 goes to the points P on arrows A and B, the algorithm would normally assign C to arrow A, and H to arrow E
        '(E because it is on arrow A and is closest to H). That causes a problem because:
        ' 1) The distance from arrow B to C is less than the distance from arrow A to C, so arrows A and B end up crossing each other
        ' 2) The distance from arrow A to H is less than the distance from arrow F to H, so arrows E and F end up touching each other
        'To fix this, we have to detect these anomalies. To do so, we take the dot product of vectors AC and AB, and the dot product
        'of vectors FH and FE. The sign of the quantity after adding the two dot products gives us an indication of what is the 
        'state of affairs:
        ' +    : C is indisputably closer to A than B, and H is indisputably closer to F than E (in the picture above)
        ' 0    : C is same distance from A as B, and H is same distance from E as F
        ' -    : C is indisputably closer to B than A, and H is indisputably closer to E than F
        'Once we calculate these signs (and detect any sign conflicts), we know if we have the index order backwards. If we do,
        'we just alter t slightly in both locations C and H (we do need to alter both locations or there will be a discrepancy).

        'Visualization:
        '           /   \                     /   \
        '          /     \                   /     \
        '         /       \                 /       \
        ' H = t1 A         B           T1  A           B
        '          \         \         t3  /            /
        '           \         \        --  /            /
        '    t4---->\  t3--->\  \     T3   \         /  T4   \
        '     --     \        E    T2  --    E      /         \
        '     t2      \        \         /     \    /           \
        '             \          C      /       \  /             \
        '              \        t5  \              C   T5         \
        '               \        --  \            /t6             E
        '                \        t6  \          /--  (Left)
        '                 F       --   F        F     (C < B)
        '                 (Left)    H       A     B
        '                 (C < A)         
        '
        'to do this in a general way, we will consider a "sine" - the sign of the dot product of the arrow directions and the
        'vector from the reference points (A or F) to the query points (C or H)
        'we will sort the points on the path from small to big, then if we find two adjacent points having opposite
        'signs in the way they encroach on other arrows, we will alter their T values and repeat the process until we have
        'eliminated any mis-ordering of the T values and the corresponding signs of their encroachment

        '......................................
        'first, let's organize all points on paths according to which arrows they are on
        Dim ArrowToLocations As New Dictionary(Of ArrowCanvasItem, List(Of WHLocationCanvasItem))

        ' Only locations with a path point take part; the others are not realigned.
        For Each Location As WHLocationCanvasItem In Locations
            If Not Location.NearestPointOnPath Is Nothing Then
                Dim Arrow As ArrowCanvasItem = Location.NearestPointOnPath.Arrow

                If Not ArrowToLocations.ContainsKey(Arrow) Then ArrowToLocations.Add(Arrow, New List(Of WHLocationCanvasItem))
                ArrowToLocations(Arrow).Add(Location)
            End If
        Next

        'locations that are located on the same arrow and bordering another arrow
        Dim IndexOrderFilter As Func(Of WHLocationCanvasItem.PointOnArrow, Single) = _
            Function(PtOnArrow As WHLocationCanvasItem.PointOnArrow) As Single
                Dim Arrow As ArrowCanvasItem = PtOnArrow.Arrow
                Dim T As Single = PtOnArrow.T
                Dim Pt As PointF = PtOnArrow.Point
                Dim Dist As Single = PtOnArrow.Dist

                Dim line As New LineF(Arrow.BeginPoint, Arrow.EndPoint)
                Dim Neighbor As PointF = line.PointAlongLine(T + 0.01)                  'pick a neighbor location along the line (must use same scale as T)
                Dim Dist2 As Single = Pt.DistanceTo(Neighbor)
                Return (Dist2 - Dist) * 100
            End Function

        'sort the locations on each arrow by their position along the arrow
        For Each Arrow As ArrowCanvasItem In ArrowToLocations.Keys
            ArrowToLocations(Arrow).Sort(Function(X As WHLocationCanvasItem, Y As WHLocationCanvasItem) As Integer
                                             Dim TX As Single = X.NearestPointOnPath.T
                                             Dim TY As Single = Y.NearestPointOnPath.T
                                             ' As in SplitLineItem, t is an output of
                                             ' PointClosestTo, so the ordering uses each
                                             ' location's projection onto this arrow rather than
                                             ' the stored T.
                                             Arrow.PointClosestTo(X.Location, TX, False, False, False)
                                             Arrow.PointClosestTo(Y.Location, TY, False, False, False)
                                             ' Locations whose T values are near-equal are ordered
                                             ' by IndexOrderFilter instead, so coincident
                                             ' projections still get a definite order before they
                                             ' are spread apart.
                                             Dim NearEqual As Boolean = TX.IsNearEqual(TY)
                                             If NearEqual Then
                                                 Dim FilterX As Single = IndexOrderFilter(X.NearestPointOnPath)
                                                 Dim FilterY As Single = IndexOrderFilter(Y.NearestPointOnPath)
                                                 Return FilterX.CompareTo(FilterY)
                                             Else
                                                 Return TX.CompareTo(TY)
                                             End If
                                         End Function)
        Next

        Dim RealignPointsOnPath As Action(Of ArrowCanvasItem, List(Of WHLocationCanvasItem), Int32, Int32) = _
            Sub(Arrow As ArrowCanvasItem, Locations As List(Of WHLocationCanvasItem), FromIndex As Int32, ToIndex As Int32)
                If FromIndex >= ToIndex Then Return         'nothing to do with 0 or 1 point

                Dim NumLocsOnArrow As Int32 = (ToIndex - FromIndex + 1)        'temporary field 
                Dim MinT As Single = Locations(FromIndex).NearestPointOnPath.T
                ' The left neighbour may already have been moved by the previous run, because runs
                ' are processed left to right along the arrow.
                Dim MinArrowT As Single = If(FromIndex > 0, Locations(FromIndex - 1).NearestPointOnPath.T, 0)            'minimum allowed T is neighbor to the left
                Dim MaxArrowT As Single = If(ToIndex < Locations.Count - 1, Locations(ToIndex + 1).NearestPointOnPath.T, 1)    'maximum allowed T is neighbor to the right

                ' The window reaches at most 0.005 per location on either side of the run's first
                ' T, and never past the neighbouring T values (0 and 1 at the arrow's ends), so
                ' each run stays between its neighbours.
                MinArrowT = Math.Max(MinArrowT, MinT - 0.005 * NumLocsOnArrow)
                MaxArrowT = Math.Min(MaxArrowT, MinT + 0.005 * NumLocsOnArrow)

                For L As Int32 = FromIndex To ToIndex
                    ' Run members are spread evenly inside the open window. Example: three
                    ' locations at T = 0.5, with neighbours at 0.2 and 0.9, give a window of 0.485
                    ' to 0.515 and new T values of 0.4925, 0.5 and 0.5075. The point is moved to
                    ' match each new T.
                    Locations(L).NearestPointOnPath.T = MinArrowT + (MaxArrowT - MinArrowT) * (L - FromIndex + 1) / (ToIndex - FromIndex + 2)
                    Locations(L).NearestPointOnPath.Point = New LineF(Arrow.BeginPoint, Arrow.EndPoint).PointAlongLine(Locations(L).NearestPointOnPath.T)
                Next
            End Sub

        For Each Arrow As ArrowCanvasItem In ArrowToLocations.Keys
            Dim Locations As List(Of WHLocationCanvasItem) = ArrowToLocations(Arrow)
            If (Locations.Count > 1) Then
                Dim MinT As Single = Locations(0).NearestPointOnPath.T
                Dim FromIndex As Int32 = 0
                ' L is declared outside the loop because the last run is realigned after it. A VB
                ' For leaves L at Locations.Count, so L - 1 is the last index.
                Dim L As Int32
                ' Each T is compared with the one just before it, not with the first of the run. A
                ' chain of near-equal neighbours therefore forms one run even when its ends differ
                ' by more than the tolerance.
                For L = 0 To Locations.Count - 1
                    Dim Location As WHLocationCanvasItem = Locations(L)
                    Dim T As Single = Location.NearestPointOnPath.T

                    If Not T.IsNearEqual(MinT) Then
                        RealignPointsOnPath(Arrow, Locations, FromIndex, L - 1)
                        FromIndex = L
                    End If
                    MinT = T
                Next

                'now realign the last piece
                RealignPointsOnPath(Arrow, Locations, FromIndex, L - 1)
            End If
        Next
    End Sub
    '.........................................................................................................................
    Protected Sub ValidatePathPoints()
        '......................................
        'first, let's organize all points on paths according to which arrows they are on
        Dim ArrowToLocations As New Dictionary(Of ArrowCanvasItem, Dictionary(Of PointF, Int32))
        For Each Location As WHLocationCanvasItem In Locations
            ' Every flag is reset first, so a location without a path point never keeps a stale
            ' clash.
            Location.PointOnPathClash = False
            If Not Location.NearestPointOnPath Is Nothing Then
                If Not ArrowToLocations.ContainsKey(Location.NearestPointOnPath.Arrow) Then ArrowToLocations.Add(Location.NearestPointOnPath.Arrow, New Dictionary(Of PointF, Int32))
                Dim LocationsDictionary As Dictionary(Of PointF, Int32) = ArrowToLocations(Location.NearestPointOnPath.Arrow)
                Dim Pt As PointF = Location.NearestPointOnPath.Point
                ' Points are grouped per arrow by exact PointF equality, so points that are merely
                ' very close do not count as a clash.
                If LocationsDictionary.ContainsKey(Pt) Then
                    LocationsDictionary(Pt) += 1                'increment the number of locations having the same point (x,y)
                Else
                    LocationsDictionary.Add(Pt, 1)
                End If
            End If
        Next

        'next, we will consider all points on each arrow; if they happen to have the same coordinates, we will set their clash bit
        For Each Location As WHLocationCanvasItem In Locations
            If Not Location.NearestPointOnPath Is Nothing Then
                Dim LocationsDictionary As Dictionary(Of PointF, Int32) = ArrowToLocations(Location.NearestPointOnPath.Arrow)
                Dim Pt As PointF = Location.NearestPointOnPath.Point
                If LocationsDictionary(Pt) > 1 Then
                    Location.PointOnPathClash = True
                End If
            End If
        Next
    End Sub
    '.........................................................................................................................
	' Function: ToXml
	'  Purpose: Generates an XML string to represent the warehouse layout
	'
    Public Function ToXml(Optional Indent As Boolean = False, Optional ComputePathPoints As Boolean = True) As String
        Dim Settings As New XmlWriterSettings
        Dim XmlStringBuilder As New StringBuilder()

        ' Saving changes the layout: arrow coordinates are cleaned and, by default, path points
        ' are recomputed before anything is written.
        CleanArrowVertices()                                            'clean up vertices
        If ComputePathPoints Then FindPathPoints()

        Dim WriteLocationAttributes As Action(Of XmlWriter, WHLocationCanvasItem) = _
            Sub(XmlWriter As XmlWriter, WHLocation As WHLocationCanvasItem)
                ' Only items with exactly one record are saved as WHLocation. Any other count,
                ' including zero, is saved as a group.
                If WHLocation.Records.Count = 1 Then
                    'write a single location
                    XmlWriter.WriteStartElement("WHLocation")
                    XmlWriter.WriteStartAttribute("GUIDWHLocation")
                    ' Saved in braced upper-case form, which New Guid accepts when the layout is
                    ' loaded.
                    XmlWriter.WriteValue(WHLocation.Records(0).GUIDWHLocation.ToString("B").ToUpper())
                    XmlWriter.WriteStartAttribute("Location")
                    XmlWriter.WriteValue(WHLocation.Location.ToBase64())
                    XmlWriter.WriteStartAttribute("Caption")
                    XmlWriter.WriteValue(WHLocation.Records(0).Description)
                    If Not WHLocation.NearestPointOnPath Is Nothing Then
                        XmlWriter.WriteStartAttribute("T")
                        ' T is written only for locations on a path, and it is read back only when
                        ' the element sits inside an Arrow.
                        XmlWriter.WriteValue(WHLocation.NearestPointOnPath.T.ToBase64())
                    End If
                    XmlWriter.WriteEndElement()
                Else
                    'write a group of locations
                    XmlWriter.WriteStartElement("WHLocationGroup")
                    ' Groups are saved by caption only; their members are rebuilt from the company
                    ' groups when the layout is loaded.
                    XmlWriter.WriteStartAttribute("Location")
                    XmlWriter.WriteValue(WHLocation.Location.ToBase64())
                    XmlWriter.WriteStartAttribute("Caption")
                    XmlWriter.WriteValue(WHLocation.Caption)
                    If Not WHLocation.NearestPointOnPath Is Nothing Then
                        XmlWriter.WriteStartAttribute("T")
                        XmlWriter.WriteValue(WHLocation.NearestPointOnPath.T.ToBase64())
                    End If
                    XmlWriter.WriteEndElement()
                End If
            End Sub

        Settings.OmitXmlDeclaration = True
        Settings.Indent = Indent

        Using Writer As XmlWriter = XmlWriter.Create(XmlStringBuilder, Settings)
            'organize the locations according to the arrows they are on
            Dim ArrowToLocations As New Dictionary(Of ArrowCanvasItem, List(Of WHLocationCanvasItem))
            For Each Location As WHLocationCanvasItem In Locations
                If Not Location.NearestPointOnPath Is Nothing Then
                    If Not ArrowToLocations.ContainsKey(Location.NearestPointOnPath.Arrow) Then ArrowToLocations.Add(Location.NearestPointOnPath.Arrow, New List(Of WHLocationCanvasItem))
                    ArrowToLocations(Location.NearestPointOnPath.Arrow).Add(Location)
                End If
            Next

            'for each arrow, sort the locations on it by order of increasing T
            For Each ArrowEntry As KeyValuePair(Of ArrowCanvasItem, List(Of WHLocationCanvasItem)) In ArrowToLocations
                Dim Locations As List(Of WHLocationCanvasItem) = ArrowEntry.Value
                ' Locations are written in increasing T, that is, from the arrow's begin point
                ' toward its end point.
                Locations.Sort(Function(X, Y) X.NearestPointOnPath.T.CompareTo(Y.NearestPointOnPath.T))
            Next

            Writer.WriteStartElement("WarehouseLayout")
            Writer.WriteStartAttribute("Scale")
            ' Values are stored as Base64 of their raw Single bytes. ScaleValue and SnapSize are
            ' Decimal, so they are rounded to Single precision here.
            Writer.WriteValue(Convert.ToBase64String(BitConverter.GetBytes(Convert.ToSingle(ScaleValue))))
            Writer.WriteStartAttribute("ScaleUnit")
            Writer.WriteValue(ScaleUnit)
            Writer.WriteStartAttribute("Snap")
            Writer.WriteValue(Convert.ToBase64String(BitConverter.GetBytes(Convert.ToSingle(SnapSize))))

            'write arrows ...... start
            'for each arrow, go through each location and write it out
            For Each Arrow As ArrowCanvasItem In Arrows
                Writer.WriteStartElement("Arrow")
                Writer.WriteStartAttribute("Begin")
                Writer.WriteValue(Arrow.BeginPoint.ToBase64())
                Writer.WriteStartAttribute("End")
                Writer.WriteValue(Arrow.EndPoint.ToBase64())
                If Arrow.TwoWay Then
                    Writer.WriteStartAttribute("TwoWay")
                    Writer.WriteValue("True")
                End If

                If ArrowToLocations.ContainsKey(Arrow) Then
                    For Each Location As WHLocationCanvasItem In ArrowToLocations(Arrow)
                        WriteLocationAttributes(Writer, Location)
                    Next
                End If

                Writer.WriteEndElement()                'arrow
            Next
            'write arrows ...... end

            'write boundaries
            For Each Boundary As BoundaryCanvasItem In Boundaries
                Writer.WriteStartElement("Boundary")                                'write a boundary start element
                Writer.WriteStartAttribute("Begin")                                 'begin attribute
                Writer.WriteValue(Boundary.BeginPoint.ToBase64())
                Writer.WriteStartAttribute("End")                                   'end attribute
                Writer.WriteValue(Boundary.EndPoint.ToBase64())
                Writer.WriteEndElement()
            Next

            'Write all locations that are not attached to an arrow
            For Each Location As WHLocationCanvasItem In Locations
                ' Locations with no path point are written directly under the root, after all
                ' arrows and boundaries.
                If Location.NearestPointOnPath Is Nothing Then
                    WriteLocationAttributes(Writer, Location)
                End If
            Next
            Writer.WriteEndElement()                'warehouse layout
            Writer.Close()
        End Using

        Return XmlStringBuilder.ToString()
    End Function
    '.........................................................................................................................
    Public Sub CleanArrowVertices()
        'whenever an arrow is replaced by two arrows, the circular arc representation may be slightly altered if the new arrow
        'is relocated slightly; that is, the new arrows at there endpoints are not joining compatible so we just make them so

        '......................................
        'first, move all point coordinates into a common list, clean it up, and return it to the points
        Dim XList As New List(Of Single)
        Dim YList As New List(Of Single)

        For I As Int32 = 0 To Arrows.Count - 1
            XList.Add(Arrows(I).BeginPoint.X)
            XList.Add(Arrows(I).EndPoint.X)

            YList.Add(Arrows(I).BeginPoint.Y)
            YList.Add(Arrows(I).EndPoint.Y)
        Next

        FloatBits.CleanFloats(XList)
        FloatBits.CleanFloats(YList)

        For I As Int32 = 0 To Arrows.Count - 1
            Arrows(I).BeginPoint = New PointF(XList(I * 2), YList(I * 2))
            Arrows(I).EndPoint = New PointF(XList(I * 2 + 1), YList(I * 2 + 1))
        Next
    End Sub
    '.........................................................................................................................
    Public ReadOnly Property HasPointsOnPath As Boolean
        Get
            Return m_HasPointsOnPath
        End Get
    End Property
    '.........................................................................................................................
    Public Sub FromXml(Company As Company, GUIDWarehouse As System.Guid, Xml As String)
        Me.Company = Company
        Me.GUIDWarehouse = GUIDWarehouse
        ' The two setters reload only on change; this call keeps the records current even when
        ' company and warehouse are unchanged.
        RefreshWarehouseLocationRecords()                                       'refresh records potentially available to this layout
        FromXml(Xml)
    End Sub
    '.........................................................................................................................
    Public Sub FromWarehouse(Company As Company, GUIDWarehouse As System.Guid)
        Dim Row As DataRow = Company.GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse)
        ' An unknown warehouse leaves the layout untouched.
        If Not Row Is Nothing Then
            FromXml(Company, GUIDWarehouse, CStr2(Row("Layout")))
        End If
    End Sub
    '.........................................................................................................................
    Public Sub FromWarehouse(Company As Company, WarehouseID As String)
        Dim Row As DataRow = Company.GetWarehouseRowFromWarehouseID(WarehouseID)
        If Not Row Is Nothing Then
            FromXml(Company, CType(Row("GUIDWarehouse"), Guid), CStr2(Row("Layout")))
        End If
    End Sub
    '.........................................................................................................................
    Public Sub FromXml(Xml As String)
        Dim FoundPointsOnPath As Boolean = False

        'attempt to initialize object from XML
        Clear()                                                                         'clear the control before we attempt to load it with XML

        ' Clear has already emptied the layout, so an empty string loads a blank layout.
        If Xml = "" Then
            RaiseEvent InvalidateAll()
            Exit Sub
        End If

        Dim XPathParser As New XPathParser(Xml)
        Dim Items As New List(Of CanvasItem)
        Dim AddLocationCanvasItem As Action(Of XPath.XPathNavigator, ArrowCanvasItem) = _
            Sub(LocNav As XPath.XPathNavigator, Arrow As ArrowCanvasItem)
                Dim Location As WHLocationCanvasItem = Nothing

                'load location properties
                Dim Location2D As PointF = XPathParser.GetXPathValue(LocNav, "@Location").Base64ToPointF
                Dim Caption As String = XPathParser.GetXPathValue(LocNav, "@Caption")

                If LocNav.Name = "WHLocation" Then
                    ' New Guid throws FormatException if the attribute is not a valid GUID.
                    Dim LocationRecord As WHLocationRecord = GetWHLocationRecord(Caption, New Guid(XPathParser.GetXPathValue(LocNav, "@GUIDWHLocation")))
                    Location = New WHLocationCanvasItem(Me, Location2D, m_Font, LocationRecord)
                ElseIf LocNav.Name = "WHLocationGroup" Then
                    Dim Records As New List(Of WHLocationRecord)
                    ' Member records are looked up here, which can register temporary records.
                    ' FixupWarehouseLocationRecordPointers later replaces a group's records with
                    ' the company group's members.
                    Dim RecordsIterator As XPath.XPathNodeIterator = XPathParser.Select(LocNav, "WHLocation")
                    While RecordsIterator.MoveNext()
                        Dim RecordNav As XPath.XPathNavigator = RecordsIterator.Current.CreateNavigator()
                        If RecordNav.Name = "WHLocation" Then
                            Dim LocationRecord As WHLocationRecord = GetWHLocationRecord(XPathParser.GetXPathValue(RecordNav, "@Caption"), New Guid(XPathParser.GetXPathValue(RecordNav, "@GUIDWHLocation")))
                            If Not LocationRecord Is Nothing Then Records.Add(LocationRecord)
                        End If
                    End While
                    Location = New WHLocationCanvasItem(Me, Caption, Location2D, m_Font, Records)
                End If

                'add the location to the list
                If Not Location Is Nothing Then
                    If Not Arrow Is Nothing AndAlso XPathParser.XPathElementExists(LocNav, "@T") Then
                        Location.NearestPointOnPath = New WHLocationCanvasItem.PointOnArrow(Arrow, Location, XPathParser.GetXPathValue(LocNav, "@T").Base64ToSingle())
                        FoundPointsOnPath = True
                    End If
                    Items.Add(Location)
                End If
            End Sub

        Dim LayoutNodes As XPath.XPathNodeIterator = XPathParser.Select("/WarehouseLayout")
        ' Without a WarehouseLayout root, the layout stays cleared and InvalidateAll is not
        ' raised.
        If Not LayoutNodes.MoveNext() Then Exit Sub
        Dim XPathNavigator As XPath.XPathNavigator = LayoutNodes.Current.CreateNavigator()

        'get global values
        Me.ScaleValue = XPathParser.GetXPathValue(XPathNavigator, "@Scale").Base64ToSingle(1)
        Me.ScaleUnit = XPathParser.GetXPathValue(XPathNavigator, "@ScaleUnit")
        Me.SnapSize = XPathParser.GetXPathValue(XPathNavigator, "@Snap").Base64ToSingle(1)

        'read arrows and any locations on them
        Dim ArrowNodes As XPath.XPathNodeIterator = XPathParser.Select(XPathNavigator, "Arrow")
        While ArrowNodes.MoveNext()
            Dim Item As XPath.XPathNavigator = ArrowNodes.Current.CreateNavigator

            Dim Arrow As New ArrowCanvasItem(Me)
            Arrow.BeginPoint = XPathParser.GetXPathValue(Item, "@Begin").Base64ToPointF
            Arrow.EndPoint = XPathParser.GetXPathValue(Item, "@End").Base64ToPointF
            Arrow.TwoWay = CBoolean(XPathParser.GetXPathValue(Item, "@TwoWay"), False, False)
            ' Each arrow is added on its own, raising Added once per arrow. Locations are
            ' collected and added together at the end.
            Add(Arrow)

            Dim LocationNodes As XPath.XPathNodeIterator = XPathParser.Select(Item, "WHLocation|WHLocationGroup")
            While LocationNodes.MoveNext()
                Dim LocNav As XPath.XPathNavigator = LocationNodes.Current.CreateNavigator()
                AddLocationCanvasItem(LocNav, Arrow)
            End While
        End While

        'read boundaries
        Dim BoundaryNodes As XPath.XPathNodeIterator = XPathParser.Select(XPathNavigator, "Boundary")
        While BoundaryNodes.MoveNext()
            Dim Item As XPath.XPathNavigator = BoundaryNodes.Current.CreateNavigator
            Dim Boundary As New BoundaryCanvasItem(Me)
            Boundary.BeginPoint = XPathParser.GetXPathValue(Item, "@Begin").Base64ToPointF
            Boundary.EndPoint = XPathParser.GetXPathValue(Item, "@End").Base64ToPointF
            Add(Boundary)
        End While

        'read locations that aren't on arrows 
        Dim LocationNodes2 As XPath.XPathNodeIterator = XPathParser.Select(XPathNavigator, "WHLocation|WHLocationGroup")
        While LocationNodes2.MoveNext()
            Dim LocNav As XPath.XPathNavigator = LocationNodes2.Current.CreateNavigator()
            AddLocationCanvasItem(LocNav, Nothing)
        End While

        ' Locations are added after every arrow and boundary.
        Add(Items)
        m_HasPointsOnPath = FoundPointsOnPath
        ' Saved T values are used as stored: CleanupPathPoints is not run on load, only the clash
        ' check.
        If m_HasPointsOnPath Then ValidatePathPoints()
        ' Reset after loading because every Add above marks the layout dirty.
        m_Dirty = False

        ' Runs after the items are added, since it walks Locations.
        FixupWarehouseLocationRecordPointers()

        RaiseEvent InvalidateAll()
    End Sub
    '.........................................................................................................................
    Private Sub WorkspaceTransform_Modified() Handles WorkspaceTransform.Modified
        RaiseEvent TransformModified()
    End Sub

End Class
End Namespace
