Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices

''' <summary>
''' The COM interface of the control that hosts the list and detail browser, declared here
''' because the control implements its members by name (ComClass would declare it implicitly and
''' hide it from those Implements clauses).
''' </summary>
<ComVisible(True), Guid(DataPresentation.ClassId), ClassInterface(ClassInterfaceType.None)>
Partial Public Class DataPresentation
    ''' <summary>
    ''' InterfaceId tags this interface and ClassId tags the class, which has
    ''' ClassInterfaceType.None, so no class interface is generated and COM callers reach the
    ''' control only through interfaces it implements, such as this one; the order and signatures of
    ''' these members make up that COM contract.
    ''' </summary>
    <ComVisible(True), Guid(DataPresentation.InterfaceId)>
    Public Interface _DataPresentation
        ''' <summary>
        ''' Visible and Enabled are declared again here because a COM interface exposes only the
        ''' members it declares, whatever the control inherits.
        ''' </summary>
        Property Visible() As Boolean
        Property Enabled() As Boolean
        Property ForegroundColor() As Integer
        Property BackgroundColor() As Integer
        Property SkinBackgroundColor() As Integer
        Property SkinForegroundColor() As Integer
        Property BackgroundImage() As System.Drawing.Image
        Property User() As ACCTivateApp.ACCTivateAppInterfaces.IUser
        Property FilterExpression() As ACCTivateApp.ACCTivateAppInterfaces.IAdhocFilter
        ReadOnly Property WindowType() As String
        ''' <summary>
        ''' FrameType is of the same DataPresentationTypes enumeration that DisplayDetail and
        ''' DisplayList take as ScreenType.
        ''' </summary>
        ReadOnly Property FrameType() As DataPresentationTypes
        ReadOnly Property LastException() As System.Exception
        ReadOnly Property LastExceptionMessage() As String
        ReadOnly Property SelectedFilterName() As String
        ReadOnly Property SelectedFilterAttributes As ACCTivateApp.ACCTivateAppInterfaces.FilterAttributes
        ''' <summary>
        ''' DetailID is a string for every screen type, so the key of the record to show always
        ''' arrives as text.
        ''' </summary>
        Sub DisplayDetail(ByVal ScreenType As ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes, ByVal DetailID As String)
        Sub DisplayList(ByVal ScreenType As ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes)
        Sub DisplayDefault()
        Sub Refresh()
        Sub DoSuspendLayout()
        Sub DoResumeLayout()
        Sub Reload()
        Sub ReloadDetail()
        Sub SyncFilterCombo()
        Sub SaveFilter()
        ''' <summary>
        ''' SaveFilterAs, unlike SaveFilter, takes the new filter's name and an AllUsers flag.
        ''' </summary>
        Sub SaveFilterAs(ByVal FilterName As String, ByVal AllUsers As Boolean)
        Sub DeleteCurrentFilter()
        Sub RenameCurrentFilter(ByVal NewName As String)
        Sub ShareFilterForAll()
    End Interface
End Class
