' Three separate helpers live here. RptTableField reduces a Crystal Reports database field
' definition to its name plus a simple type label. ExcelDataOnlyFormatOptionsWrapper exposes one
' Crystal ExcelDataOnlyFormatOptions instance through an interface, passing each property straight
' to it. WorkspaceTransform keeps a zoom factor, a pan offset and a workspace size, and rebuilds a
' canvas-to-work-panel matrix and its inverse after each change. Listeners repaint on Modified,
' and they may clamp a proposed zoom by handling ConstrainZoom.
Imports System.Drawing.Drawing2D
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace ACCTivateApp.ACCTivate


    ''' <summary>
    ''' The type label is worked out once, in the constructor, and cannot change afterwards.
    ''' </summary>
    Public Class RptTableField
        Implements ACCTivateApp.ACCTivateAppInterfaces.IRptTableField

        Private m_Name As [String]
        Private m_Type As [String]

        ''' <summary>
        ''' Date, DateTime and Time fields all become "Date", Currency and Number become "Single",
        ''' and every signed or unsigned integer width becomes "Integer". Unknown and unlisted kinds
        ''' become "Text". Only string fields are checked by name, so a NumberField named
        ''' "productid" still gets "Single".
        ''' </summary>
        Public Sub New(ByVal fld As DatabaseFieldDefinition)
            m_Name = fld.Name
            Select Case fld.ValueType
                Case CrystalDecisions.Shared.FieldValueType.BooleanField
                    m_Type = "Boolean"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.DateField
                    m_Type = "Date"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.DateTimeField
                    m_Type = "Date"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.TimeField
                    m_Type = "Date"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.CurrencyField
                    m_Type = "Single"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.NumberField
                    m_Type = "Single"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.Int8sField, CrystalDecisions.Shared.FieldValueType.Int8uField, CrystalDecisions.Shared.FieldValueType.Int16sField, CrystalDecisions.Shared.FieldValueType.Int16uField, CrystalDecisions.Shared.FieldValueType.Int32sField, CrystalDecisions.Shared.FieldValueType.Int32uField
                    m_Type = "Integer"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.UnknownField
                    m_Type = "Text"
                    Exit Select
                Case CrystalDecisions.Shared.FieldValueType.StringField
                    ' The name match ignores case but must be exact. For example, "CustID"
                    ' lowercases to "custid" and gets "Customer ID", while "CustIDOld" falls
                    ' through to "Text".
                    Select Case m_Name.ToLower()
                        Case "vendorid"
                            m_Type = "Vendor ID"
                            Exit Select
                        Case "custid", "customerid"
                            m_Type = "Customer ID"
                            Exit Select
                        Case "guidcustomertype", "customertype"
                            m_Type = "Customer Type"
                            Exit Select
                        Case "productid"
                            m_Type = "Product ID"
                            Exit Select
                        Case "ordernumber"
                            m_Type = "Order Number"
                            Exit Select
                        Case "picklistid"
                            m_Type = "Picklist ID"
                            Exit Select
                        Case "productclass", "productclassid"
                            m_Type = "Product Class"
                            Exit Select
                        Case "producttype"
                            m_Type = "Product Type"
                            Exit Select
                        Case "warehouse", "warehouseid"
                            m_Type = "Warehouse"
                            Exit Select
                        Case "jobid", "jobnumber"
                            m_Type = "Job ID"
                            Exit Select
                        Case "guidsalesperson", "salespersonid"
                            m_Type = "Salesperson ID"
                            Exit Select
                        Case "issueid"
                            m_Type = "Issue ID"
                            Exit Select
                        Case "shipmentnumber"
                            m_Type = "Shipment Number"
                            Exit Select
                        Case Else
                            m_Type = "Text"
                            Exit Select
                    End Select
                    ' The Exit Select inside the nested block only leaves the inner Select, so
                    ' this one leaves the outer Select.
                    Exit Select
                Case Else
                    m_Type = "Text"
                    Exit Select
            End Select
        End Sub

        Public ReadOnly Property Name() As [String] Implements ACCTivateApp.ACCTivateAppInterfaces.IRptTableField.Name
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property ValueType() As [String] Implements ACCTivateApp.ACCTivateAppInterfaces.IRptTableField.ValueType
            Get
                Return m_Type
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The options object is created with the wrapper, and every property reads or writes that same
    ''' instance. Changes made through the wrapper therefore show up in the object returned by
    ''' FormatOptions.
    ''' </summary>
    Public Class ExcelDataOnlyFormatOptionsWrapper
        Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper

        Private m_Opts As New ExcelDataOnlyFormatOptions

        Public ReadOnly Property FormatOptions() As ExcelDataOnlyFormatOptions
            Get
                Return m_Opts
            End Get
        End Property

        ''' <summary>
        ''' This returns the same instance as FormatOptions, but typed as Object, so callers going
        ''' through the interface must cast it back to ExcelDataOnlyFormatOptions.
        ''' </summary>
        Private ReadOnly Property IExcelDataOnlyFormatOptionsWrapper_FormatOptions() As [Object] Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.FormatOptions
            Get
                Return m_Opts
            End Get
        End Property

        ''' <summary>
        ''' Like the properties below it, this holds no state of its own and only forwards to
        ''' m_Opts.
        ''' </summary>
        Public Property ExportObjectFormatting() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.ExportObjectFormatting
            Get
                Return m_Opts.ExportObjectFormatting
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.ExportObjectFormatting = Value
            End Set
        End Property

        Public Property ExportImages() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.ExportImages
            Get
                Return m_Opts.ExportImages
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.ExportImages = Value
            End Set
        End Property

        Public Property UseWorksheetFunctionsForSummaries() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.UseWorksheetFunctionsForSummaries
            Get
                Return m_Opts.UseWorksheetFunctionsForSummaries
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.UseWorksheetFunctionsForSummaries = Value
            End Set
        End Property

        Public Property MaintainRelativeObjectPosition() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.MaintainRelativeObjectPosition
            Get
                Return m_Opts.MaintainRelativeObjectPosition
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.MaintainRelativeObjectPosition = Value
            End Set
        End Property

        Public Property MaintainColumnAlignment() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.MaintainColumnAlignment
            Get
                Return m_Opts.MaintainColumnAlignment
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.MaintainColumnAlignment = Value
            End Set
        End Property

        Public Property ExportPageHeaderAndPageFooter() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.ExportPageHeaderAndPageFooter
            Get
                Return m_Opts.ExportPageHeaderAndPageFooter
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.ExportPageHeaderAndPageFooter = Value
            End Set
        End Property

        Public Property SimplifyPageHeaders() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.SimplifyPageHeaders
            Get
                Return m_Opts.SimplifyPageHeaders
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.SimplifyPageHeaders = Value
            End Set
        End Property

        Public Property ShowGroupOutlines() As Boolean Implements ACCTivateApp.ACCTivateAppInterfaces.IExcelDataOnlyFormatOptionsWrapper.ShowGroupOutlines
            Get
                Return m_Opts.ShowGroupOutlines
            End Get
            Set(ByVal Value As Boolean)
                m_Opts.ShowGroupOutlines = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The work panel point equals the workspace centre plus the zoom factor times (canvas point +
    ''' offset). The offset is therefore in canvas units, and canvas point minus offset lands at the
    ''' centre of the workspace.
    ''' </summary>
    Public Class WorkspaceTransform
        Protected m_ZoomFactor As Single = 1.0F
        Protected m_Offset As PointF = PointF.Empty
        Protected m_Transform As New Matrix()
        ''' <summary>
        ''' This is always the inverse of m_Transform, and RebuildTransform replaces both together.
        ''' </summary>
        Protected m_InverseTransform As New Matrix()
        ''' <summary>
        ''' Until this is set, it is an empty Size, so the centre used by the transform is the
        ''' origin.
        ''' </summary>
        Protected m_WorkspaceSize As Size

        ''' <summary>
        ''' Handlers receive the proposed zoom ByRef and may overwrite it, and the value left after
        ''' the event is the one applied. Only the two Zoom overloads raise this event, not the
        ''' ZoomFactor setter or Clear.
        ''' </summary>
        Public Event ConstrainZoom(ByRef NewZoomFactor As Single)
        Public Event Modified()

        ''' <summary>
        ''' This resets zoom and pan but keeps the workspace size.
        ''' </summary>
        Public Sub Clear()
            m_ZoomFactor = 1.0F
            m_Offset = PointF.Empty
            RebuildTransform()
        End Sub

        Public Property WorkspaceSize() As Size
            Get
                Return m_WorkspaceSize
            End Get
            Set(ByVal Value As Size)
                m_WorkspaceSize = Value
                RebuildTransform()
            End Set
        End Property

        ''' <summary>
        ''' A GDI+ Matrix prepends by default, so a point gets these steps in reverse order: add the
        ''' offset, then scale, then move to the centre. For example, with size 200x100, zoom 2 and
        ''' offset (10,0), canvas point (0,0) maps to (100+20, 50) = (120,50). The zoom must stay
        ''' nonzero for the inverse to exist.
        ''' </summary>
        Private Sub RebuildTransform()
            ' Reconstruct the transform
            Dim tx As New Drawing2D.Matrix()
            tx.Translate(CSng(WorkspaceSize.Width / 2.0), CSng(WorkspaceSize.Height / 2.0))
            tx.Scale(m_ZoomFactor, m_ZoomFactor)
            tx.Translate(m_Offset.X, m_Offset.Y)
            m_Transform = tx
            ' Cloning keeps Invert from changing the forward matrix.
            m_InverseTransform = tx.Clone()
            m_InverseTransform.Invert()
            RaiseEvent Modified()
        End Sub

        Public Property ZoomFactor() As Single
            Get
                Return m_ZoomFactor
            End Get
            Set(ByVal Value As Single)
                ' An unchanged value skips the rebuild and the Modified event. This setter never
                ' raises ConstrainZoom.
                If m_ZoomFactor <> Value Then
                    m_ZoomFactor = Value
                    RebuildTransform()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each rebuild assigns a new Matrix, so a reference held from an earlier call does not
        ''' follow later pan or zoom changes.
        ''' </summary>
        Public ReadOnly Property Transform() As Matrix
            Get
                Return m_Transform
            End Get
        End Property

        Public ReadOnly Property InverseTransform() As Matrix
            Get
                Return m_InverseTransform
            End Get
        End Property

        Public Function ToWorkPanel(ByVal CanvasPoint As PointF) As PointF
            Return m_Transform.TransformPoint(CanvasPoint)
        End Function

        ''' <summary>
        ''' This is the reverse of ToWorkPanel, from work panel coordinates back to canvas
        ''' coordinates.
        ''' </summary>
        Public Function ToCanvas(ByVal ScreenPoint As PointF) As PointF
            Return m_InverseTransform.TransformPoint(ScreenPoint)
        End Function

        ''' <summary>
        ''' The offset is added before scaling, so a pan of (10,0) at zoom 2 moves the content 20
        ''' work panel units.
        ''' </summary>
        Public Sub Pan(ByVal Offset As PointF)
            m_Offset = New PointF(m_Offset.X + Offset.X, m_Offset.Y + Offset.Y)
            RebuildTransform()
        End Sub

        Public Sub Zoom(ByVal Scale As Single, ByVal OnWorkPanel As PointF)
            ' Keep the point at OnWorkPanel in the same place
            Dim ZoomPointInCanvas As PointF = m_InverseTransform.TransformPoint(OnWorkPanel)
            Dim cp As New PointF(CSng(WorkspaceSize.Width / 2.0), CSng(WorkspaceSize.Height / 2.0))
            Dim NewZoom As Single = m_ZoomFactor * Scale
            RaiseEvent ConstrainZoom(NewZoom)
            m_ZoomFactor = NewZoom
            ' This solves centre + zoom × (canvasPoint + offset) = OnWorkPanel for the offset,
            ' using the zoom after constraint. Example: size 200x100 (centre 100,50), zoom 1,
            ' offset 0, OnWorkPanel (150,50) gives canvas (50,0). With scale 2 the offset becomes
            ' (50/2 − 50, 0) = (−25,0), and 100 + 2×(50−25) = 150 keeps the point in place.
            m_Offset = New PointF(((OnWorkPanel.X - cp.X) / m_ZoomFactor) - ZoomPointInCanvas.X, ((OnWorkPanel.Y - cp.Y) / m_ZoomFactor) - ZoomPointInCanvas.Y)
            RebuildTransform()
        End Sub

        ''' <summary>
        ''' This fits the rectangle spanned by the two canvas points into the workspace with the
        ''' given padding, then centres it.
        ''' </summary>
        Public Sub Zoom(ByVal TopBottomPadding As Single, ByVal LeftRightPadding As Single, ByVal Point1 As PointF, ByVal Point2 As PointF)
            Dim f As Single = GetZoomFactor(TopBottomPadding, LeftRightPadding, Point1, Point2)
            RaiseEvent ConstrainZoom(f)
            m_ZoomFactor = f
            ' A negated midpoint as offset maps the rectangle's midpoint to the workspace centre.
            m_Offset = New PointF(CSng(-(Point1.X + Point2.X) / 2.0), CSng(-(Point1.Y + Point2.Y) / 2.0))
            RebuildTransform()
        End Sub

        ''' <summary>
        ''' The available size on each axis is the workspace size minus twice that axis's padding,
        ''' divided by the points' span on that axis. Taking the minimum makes both axes fit. For
        ''' example, a 400x300 workspace with padding 10 and 20 and points (0,0),(100,50) gives
        ''' (280/50 = 5.6) and (360/100 = 3.6), so 3.6. Coincident points return 1, and a zero span
        ''' on one axis uses only the other axis. This method does not raise ConstrainZoom itself.
        ''' </summary>
        Public Function GetZoomFactor(ByVal TopBottomPadding As Single, ByVal LeftRightPadding As Single, ByVal Point1 As PointF, ByVal Point2 As PointF) As Single
            If Point1.X = Point2.X AndAlso Point1.Y = Point2.Y Then
                Return 1.0F
            ElseIf Point1.X = Point2.X Then
                Return CSng((WorkspaceSize.Height - (TopBottomPadding * 2.0)) / Math.Abs(Point1.Y - Point2.Y))
            ElseIf Point1.Y = Point2.Y Then
                Return CSng((WorkspaceSize.Width - (LeftRightPadding * 2.0)) / Math.Abs(Point1.X - Point2.X))
            Else
                Return CSng(Math.Min((WorkspaceSize.Height - (TopBottomPadding * 2.0)) / Math.Abs(Point1.Y - Point2.Y), (WorkspaceSize.Width - (LeftRightPadding * 2.0)) / Math.Abs(Point1.X - Point2.X)))
            End If
        End Function
    End Class

End Namespace
