Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateCategoriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds what the call returned. Result reads only element 0; any further elements are
        ''' ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Error, Cancelled and UserState are kept by the base class. Only the returned values are
        ''' stored here.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' userState is passed through unchanged, so a handler can tell which of several
            ' pending calls this completion belongs to.
            MyBase.New(exception, cancelled, userState)
            ' The array is stored by reference, not copied. Later writes to it by the caller show
            ' up in Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' Keep this ahead of the array read. It throws a TargetInvocationException
                ' wrapping Error when Error is set, or an InvalidOperationException when Cancelled
                ' is True. Either way, a failed or cancelled call never reaches results.
                Me.RaiseExceptionIfNecessary
                ' Under Option Strict the Object element needs an explicit cast. Nothing passes
                ' through as Nothing, an element of another type throws InvalidCastException, and
                ' an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddCategoriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Set only by the constructor below and never reassigned within this class, so every read
        ''' of Result starts from the array that was passed in at construction.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No argument is checked here: a Nothing or empty results array is accepted and fails only
        ''' later, on the first read of Result, rather than when the arguments are built.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base keeps exception as Error, cancelled as Cancelled and userState as
            ' UserState; reading those three properties does not throw, unlike Result, so a
            ' handler can inspect them first.
            MyBase.New(exception, cancelled, userState)
            ' Me. is required because the parameter has the same name as the field; a bare results
            ' = results would assign the parameter to itself and leave the field Nothing, so
            ' Result would fail even on a successful call.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' The check runs on every read, so reading Result after a failure throws each
                ' time. Test Error and Cancelled in the handler rather than catching around each
                ' read.
                Me.RaiseExceptionIfNecessary
                ' A Response is the result type shared by the add and update calls in this file.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Typed as Object so one storage shape fits every result type; the compiler cannot check
        ''' that slot 0 really holds a Product, so a mismatch surfaces only at run time, on the
        ''' first read of Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Visual Basic requires MyBase.New to be the first statement, so the base state is set
        ''' before results is assigned.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' A completion built with exception Nothing and cancelled True still makes Result
            ' throw an InvalidOperationException, because the flag recorded here is what the base
            ' check tests.
            MyBase.New(exception, cancelled, userState)
            ' CatalogClient's completion callbacks build these arguments from e.Results, e.Error,
            ' e.Cancelled and e.UserState, as OnUpdateProductAddOnValuesCompleted does, so this
            ' array is the one returned by the matching end step.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Product
            Get
                ' Worked case: results = {p}, exception Nothing and cancelled False, so this
                ' returns quietly and the next line hands back p; with exception set, the cast
                ' below never runs.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing, Result is Nothing and no exception is raised. Test it
                ' before use.
                Return CType(Me.results(0),Product)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is read as a ProductList for this lookup, not as the ProductCollection the
        ''' GetProducts classes read, so the two casts cannot stand in for each other.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Public but the class is Friend, so only code in the same assembly can
        ''' build these arguments.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The base alone decides whether Result may be read; this field only supplies the
            ' value once that check has passed.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductList
            Get
                ' When Error is set and Cancelled is also True, the base tests Error first, so a
                ' handler reading Result gets a TargetInvocationException rather than the
                ' cancellation exception.
                Me.RaiseExceptionIfNecessary
                ' This by-sku lookup yields a ProductList, while the lookups qualified by portal
                ' id, store name or locale yield a single Product. Switching between them changes
                ' the type the handler works with.
                Return CType(Me.results(0),ProductList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductBySkuPortalIdLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' CatalogClient's end steps, such as OnEndAssociateProductAddOn, return New Object()
        ''' {retVal}, an array of length one, which is why index 0 is the only position Result
        ''' needs.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The parameters run results, exception, cancelled, userState; the last three go to the
        ''' base in that same order, and results alone is kept in this class.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Product
            Get
                ' Nothing is cached between reads, so each read of Result repeats this check and
                ' the cast; a handler that uses the Product several times can read it once into a
                ' local.
                Me.RaiseExceptionIfNecessary
                ' Same Product type as GetProductById, so one handler body can serve both results.
                Return CType(Me.results(0),Product)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductBySkuStoreNameLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds a Product for this store name and locale code lookup, the same type that the
        ''' portal id and locale id class above reads.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The class carries DebuggerStepThrough, so the debugger steps over this constructor and
        ''' the Result getter instead of stopping inside them.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This runs after MyBase.New, so once the constructor returns both the base state and
            ' the array are in place and nothing else needs to be called before Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Product
            Get
                ' A handler that means to skip cancelled calls should return on Cancelled before
                ' touching Result, since for those calls this check throws
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' The cast fails with InvalidCastException rather than returning Nothing when
                ' element 0 holds some other type.
                Return CType(Me.results(0),Product)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is a ProductCollection for the unfiltered product query; the portal id, store
        ''' name, locale id and locale code classes below keep the same layout and type.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Swapping arguments at a call site does not compile under Option Strict, since
            ' results is an Object array, exception an Exception and cancelled a Boolean.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductCollection
            Get
                ' An empty results array on a successful call passes this check untouched; the
                ' failure then comes from the index on the next line and is not reported through
                ' Error.
                Me.RaiseExceptionIfNecessary
                ' A ProductCollection that is Nothing stays Nothing here. Guard it before
                ' enumerating.
                Return CType(Me.results(0),ProductCollection)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductsByPortalIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Differs from GetProductsCompletedEventArgs only in its name; both keep one Object slot
        ''' and read it as a ProductCollection.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductCollection
            Get
                ' Worked case: exception set to a fault and cancelled False, so this throws at
                ' once; a handler that tests e.Error IsNot Nothing first and returns never takes
                ' this path.
                Me.RaiseExceptionIfNecessary
                ' Same ProductCollection type as GetProducts, so code that walks one result can
                ' walk this one.
                Return CType(Me.results(0),ProductCollection)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductsByStoreNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single slot as the two classes above, read as a ProductCollection.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Result is ReadOnly and the field is Private, so a handler cannot replace the value these
        ''' arguments carry.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductCollection
            Get
                ' RaiseExceptionIfNecessary is a protected base member, so a handler cannot call
                ' it directly; reading Result is the way it gets triggered.
                Me.RaiseExceptionIfNecessary
                ' If slot 0 held a ProductList, as in the by-sku class, this cast would throw
                ' InvalidCastException even though both are product results.
                Return CType(Me.results(0),ProductCollection)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductsByLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One Object slot read as a ProductCollection, the same as the store name class above.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Because AsyncCompletedEventArgs derives from EventArgs, these arguments fit an
        ''' EventHandler(Of GetProductsByLocaleIdCompletedEventArgs) signature.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading Result from a handler that has already checked Error still costs a
                ' second check here. That check is cheap and never changes the value returned.
                Return CType(Me.results(0),ProductCollection)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductsByLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The last of the five classes in this file that read slot 0 as a ProductCollection.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Of all combinations of exception and cancelled, only both unset lets Result get past the
        ''' base check; any other combination throws on every read.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductCollection
            Get
                ' Cancelled is checked as well as Error. A completion flagged cancelled throws
                ' here even when results holds a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductCollection)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Every class from here to the end of the file, except the four GetProductDetail classes,
        ''' reads slot 0 as Response, while the lookups above return Product, ProductList or
        ''' ProductCollection.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' A Response comes back whether the add succeeded or not at the service level.
                ' Only transport or call errors, carried in Error, make Result throw.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductWithAttributesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same Response slot as AddProductCompletedEventArgs; only the name differs.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Response type as AddProduct, so the same result handling applies.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the Response for a batch add of products in slot 0, the same single-slot layout
        ''' used for single adds.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' One Response is returned for the whole batch, not one per item.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same Response slot as the add classes above; the update and add forms differ only in
        ''' name.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' A Try block around Result should expect TargetInvocationException and
                ' InvalidOperationException from this check, plus cast or index errors from the
                ' next line.
                Me.RaiseExceptionIfNecessary
                ' Same Response type as the other update calls in this file.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the one Response for the batch product update.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' With results = {Nothing} on a completed call this returns Nothing, so a handler
                ' reading members of the Response should test for Nothing first.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductDetailBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds a ProductDetail, the first of four detail lookup classes that share this
        ''' type.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductDetail
            Get
                ' Worked case: an error completion whose results is Nothing throws here with that
                ' error, so the Nothing array is never indexed.
                Me.RaiseExceptionIfNecessary
                ' ProductDetail is a separate type from Product. Handlers for the detail and plain
                ' lookups take different result types.
                Return CType(Me.results(0),ProductDetail)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductDetailBySkuPortalIdLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same ProductDetail slot as the by-sku detail class above.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductDetail
            Get
                Me.RaiseExceptionIfNecessary
                ' Same ProductDetail cast as GetProductDetailBySku.
                Return CType(Me.results(0),ProductDetail)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductDetailBySkuPortalIdLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Differs from the locale id detail class above only in its name; both read slot 0 as a
        ''' ProductDetail.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductDetail
            Get
                ' This check is inherited unchanged from AsyncCompletedEventArgs, so its behaviour
                ' here is entirely the base's.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductDetail)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class GetProductDetailByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The fourth class reading slot 0 as a ProductDetail, this one for the lookup by id.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ProductDetail
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in element 0 yields Nothing here, the same as for the other lookups.
                Return CType(Me.results(0),ProductDetail)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductDetailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds a Response, as every update class in this file does.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' The update result is a Response, not the updated ProductDetail. The caller does
                ' not get the stored detail back from this call.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributeByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for adding a single attribute by id; the by-sku and the portal or locale
        ''' forms below keep the same layout.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing array throws NullReferenceException at this index. The base check
                ' above only guards Error and Cancelled, not the array itself.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributeBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same Response slot as the by-id attribute class above.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' The check reads only base state set in the constructor, so its outcome for one
                ' object is fixed at construction: it throws on every read or on none.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributeBySkuPortalIdLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the attribute add qualified by portal id and locale id.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Response type as the other attribute calls in this file.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributeBySkuPortalIdLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the attribute add qualified by portal id and locale code.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' Worked case: results = {resp} with cancelled True throws
                ' InvalidOperationException here; with cancelled False and exception Nothing, the
                ' next line returns resp.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductAttributeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for one attribute update; the plural UpdateProductAttributes class below
        ''' keeps the same layout.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Any object whose type derives from Response passes this cast as well; only an
                ' unrelated type throws InvalidCastException.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributesByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the single Response for a batch attribute add by id.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' As with AddProducts, the batch call returns a single Response.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributesBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the batch attribute add by sku.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Takes the same four parameters in the same order as every other constructor in this
        ''' file, so a completion callback can build any of these classes the same way.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributesBySkuPortalIdLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the batch attribute add qualified by portal id and locale id.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAttributesBySkuPortalIdLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the batch attribute add qualified by portal id and locale code.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductAttributesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Single Response slot for the batch attribute update.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception parameter is what Error later returns; passing Nothing for it marks the
        ''' call as not failed, leaving only cancelled to decide whether Result throws.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' The TargetInvocationException thrown above carries the service error in
                ' InnerException. Catch code should look there rather than at the outer message.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAddOnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for adding a single add-on.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Response type as the other add-on calls in this file.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAddOnsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the batch add-on add.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' The batch add-on call also returns a single Response, not one per add-on.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductAddOnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for updating one add-on.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductAddOnsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for the batch add-on update.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAddOnValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for adding one add-on value.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Response type as AddProductAddOn.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class AddProductAddOnValuesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response slot for adding several add-on values in one call.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                ' The Result type is fixed per class, so changing what the service returns for
                ' this call needs the property type and this cast changed together; a mismatch
                ' still compiles and fails on the first read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class UpdateProductAddOnValueCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Like every other class in this file it has one Object slot, a four-parameter constructor
        ''' and a ReadOnly Result that checks before it casts.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Same Response type and checks as every other update call in this file. A change
                ' to how Result reads results belongs in all of these classes alike.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
End Namespace
