' Holds the shared context for one shopping-cart data exchange run: session, template, a working
' temp directory, a log, a progress tracker and a cache of compiled XSLT stylesheets. The
' constructor fills in defaults and, when no directory is given, creates a fresh one with a
' Protocol subfolder. OpenConnector picks a connector class from the template's file type and
' hands it Me, so every connector reads and writes through this same state. Transform runs
' stylesheets over files in the temp directory, finding each stylesheet with FindXsltFile and
' compiling it once per path, with custom XPath functions supplied through one shared argument
' list.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class ConnectorState
        Implements ACCTivateApp.ACCTivateAppInterfaces.IConnectorState

        '================================================================================
        ' Member Variables
        '================================================================================
        Private m_Session As Session
        Private m_Template As ShoppingCartTemplate
        Private m_TempDirectory As String
        Private m_Log As Log
        Private m_Progress As ProgressTracker
        ''' <summary>
        ''' Keyed by the stylesheet's full path inside the temp directory; when a dictionary is
        ''' passed to the constructor it is shared with the caller, so compiled stylesheets outlive
        ''' this object.
        ''' </summary>
        Private m_Transforms As Dictionary(Of String, XslCompiledTransform)
        ''' <summary>
        ''' Built once in the constructor and reused by every Transform call.
        ''' </summary>
        Private m_TransformArgs As XsltArgumentList

        '================================================================================
        ' Methods
        '================================================================================
        Public Sub New(ByVal Session As Session, ByVal Template As ShoppingCartTemplate, _
                       Optional ByVal TempDirectory As String = "", Optional ByVal Log As Log = Nothing, Optional ByVal Transforms As Dictionary(Of String, XslCompiledTransform) = Nothing)
            m_Session = Session
            m_Template = Template

            ' A directory is generated and created only when none is supplied; a caller-supplied
            ' path is used as given and not created here.
            If TempDirectory = "" Then
                TempDirectory = Template.GenerateTempDirectory(Now)

                ' The Protocol subfolder is made only together with a new directory, so an
                ' existing generated directory is left as it is.
                If Not Directory.Exists(TempDirectory) Then
                    Directory.CreateDirectory(TempDirectory)
                    Directory.CreateDirectory(Path.Combine(TempDirectory, "Protocol"))
                End If
            End If

            m_TempDirectory = TempDirectory

            m_Log = If(Log IsNot Nothing, Log, New Log())

            m_Progress = New ProgressTracker

            ' Nothing gives this state its own empty cache; passing a dictionary shares compiled
            ' transforms between states.
            m_Transforms = If(Transforms IsNot Nothing, Transforms, New Dictionary(Of String, XslCompiledTransform))

            m_TransformArgs = New XsltArgumentList
            ' Stylesheets that declare this namespace URI can call the public methods of
            ' CustomXPathFunctions as extension functions.
            m_TransformArgs.AddExtensionObject("http://www.acctivate.com/xmlschema/", New CustomXPathFunctions)
        End Sub

        ReadOnly Property Session As Session
            Get
                Return m_Session
            End Get
        End Property

        ReadOnly Property Template As ShoppingCartTemplate
            Get
                Return m_Template
            End Get
        End Property

        ReadOnly Property TempDirectory As String
            Get
                Return m_TempDirectory
            End Get
        End Property

        ReadOnly Property Log As Log
            Get
                Return m_Log
            End Get
        End Property

        Function Filepath(ByVal Filename As String) As String
            ' Joins with a backslash and no Path.Combine, so "a.xml" under "C:\T" gives
            ' "C:\T\a.xml".
            Return TempDirectory & "\" & Filename
        End Function

        ReadOnly Property Progress As ProgressTracker
            Get
                Return m_Progress
            End Get
        End Property

        '+++++++++++++++++++++++++++++++++
        ReadOnly Property Log_Interface As ACCTivateApp.ACCTivateAppInterfaces.IDataExchangeLog Implements ACCTivateApp.ACCTivateAppInterfaces.IConnectorState.Log
            Get
                ' Returns the same Log instance as the Log property, seen through the interface
                ' type.
                Return m_Log
            End Get
        End Property

        Friend Sub SetProgressObj(Value As ProgressTracker)
            ' Nothing is replaced with a new tracker so Progress never returns Nothing.
            m_Progress = If(Value Is Nothing, New ProgressTracker, Value)
        End Sub

        Sub WriteFile(ByVal Filename As String, ByVal Contents As String)
            ' CreateText overwrites any existing file of that name.
            Using sw As StreamWriter = File.CreateText(Filepath(Filename))
                sw.Write(Contents)
            End Using
        End Sub

        Function OpenConnector() As ShoppingCartConnector
            ' LCase makes the match case-insensitive; an unknown file type returns Nothing, which
            ' callers must check before use.
            Select Case LCase(Template.FileType)
                Case "amazon" : Return New AmazonConnector(Me)
                Case "aspdotnetstorefront" : Return New AspDotNetStorefrontConnector(Me)
                Case "bigcommerce" : Return New BigCommerceConnector(Me)
                Case "bigcommercev2" : Return New BigcommerceV2Connector(Me)
                Case "channeladvisor" : Return New ChannelAdvisorConnector(Me)
                Case "corecommerce" : Return New CoreCommerceConnector(Me)
                Case "magento" : Return New MagentoConnector(Me)
                Case "magentov2" : Return New MagentoV2Connector(Me)
                Case "volusion" : Return New VolusionConnector(Me)
                Case "native" : Return New NativeConnector(Me)
                Case "znode" : Return New ZnodeConnector(Me)
                Case "file" : Return New FileConnector(Me)
                Case "shopify" : Return New ShopifyConnector(Me)
                Case "3dcart" : Return New ThreeDCartConnector(Me)
                Case "ebay" : Return New EbayConnector(Me)
                Case "overstock" : Return New OverstockConnector(Me)
                Case "sparkpay" : Return New SparkPayConnector(Me)
                Case "woocommerce" : Return New WooCommerceConnector(Me)
                Case "shipstation" : Return New ShipStationConnector(Me)
                Case Else : Return Nothing
            End Select
        End Function

        Private Function OpenConnector_Interface() As ACCTivateApp.ACCTivateAppInterfaces.IShoppingCartConnector Implements ACCTivateApp.ACCTivateAppInterfaces.IConnectorState.OpenConnector
            Return OpenConnector()
        End Function
        '+++++++++++++++++++++++++++++++++++++++++++++

        Sub Transform(ByVal XsltPath As String, ByVal XsltFilename As String, ByVal InFilename As String, ByVal OutFilename As String)
            Dim Xslt As XslCompiledTransform
            Dim FoundFile As String = ""

            ' A missing input file makes the call do nothing, so no output file is produced
            ' either.
            If Not File.Exists(TempDirectory & "\" & InFilename) Then Exit Sub

            ' With WriteLog on, each transform appends a command line to Transforms.cmd so the
            ' same sequence can be rerun by hand in the temp directory.
            If Template.WriteLog Then
                Using sw As StreamWriter = File.AppendText(TempDirectory & "\" & "Transforms.cmd")
                    sw.WriteLine("msxsl.exe """ & InFilename & """ """ & XsltFilename & """ -o """ & OutFilename & """")
                End Using
            End If

            ' A stylesheet already in the temp directory takes precedence; once copied there,
            ' later calls use it without searching again.
            Dim XsltFilepath As String = TempDirectory & "\" & XsltFilename

            If Not File.Exists(XsltFilepath) Then
                FoundFile = FindXsltFile(XsltPath, XsltFilename)

                If FoundFile = "" Then
                    ' With no stylesheet found, the input is copied to the output unchanged
                    ' (overwriting), so later steps still find the output file.
                    File.Copy(TempDirectory & "\" & InFilename, TempDirectory & "\" & OutFilename, True)
                    Exit Sub
                Else
                    File.Copy(FoundFile, XsltFilepath, False)
                End If
            End If

            ' Compiling is costly, so each stylesheet path is loaded once and then served from the
            ' cache.
            If m_Transforms.ContainsKey(XsltFilepath) Then
                Xslt = m_Transforms.Item(XsltFilepath)
            Else
                Xslt = New XslCompiledTransform
                ' The two True flags enable the document() function and embedded script in the
                ' stylesheet.
                Dim XsltSet As XsltSettings = New XsltSettings(True, True)
                Xslt.Load(XsltFilepath, XsltSet, Nothing)
                m_Transforms.Add(XsltFilepath, Xslt)
            End If

            Dim rs As New XmlReaderSettings
            ' Fragment conformance lets the input have several top-level elements or none.
            rs.ConformanceLevel = ConformanceLevel.Fragment

            Using rd As XmlReader = XmlReader.Create(TempDirectory & "\" & InFilename, rs)
                Using wr As XmlWriter = New XmlTextWriter(TempDirectory & "\" & OutFilename, System.Text.Encoding.UTF8)
                    Xslt.Transform(rd, m_TransformArgs, wr)
                End Using
            End Using

        End Sub

        ''' <summary>
        ''' Searches under Path\XmlTransforms in this order: Custom\&lt;template id&gt;\, then
        ''' Custom\, then the folder itself; e.g. Path "C:\App", id "X" tries
        ''' C:\App\XmlTransforms\Custom\X\f.xsl first.
        ''' </summary>
        Private Function FindXsltFile(ByVal Path As String, ByVal Filename As String) As String
            'Pass the currently loaded file's path in to this function
            'Return empty string if not found, or full path if found

            If Right(Path, 1) <> "\" Then Path = Path & "\"
            Path = Path & "XmlTransforms\"

            ' Reserved characters are stripped so the template id can serve as a folder name.
            Dim TemplateDir As String = StripReservedCharsFromFilename(m_Template.TemplateID)

            If File.Exists(Path & "Custom\" & TemplateDir & "\" & Filename) Then
                Return Path & "Custom\" & TemplateDir & "\" & Filename
            ElseIf File.Exists(Path & "Custom\" & Filename) Then
                Return Path & "Custom\" & Filename
            ElseIf File.Exists(Path & Filename) Then
                Return Path & Filename
            Else
                Return ""
            End If
        End Function

        ReadOnly Property TempDirectoryExists As Boolean
            Get
                ' The empty check comes first so an unset directory reports False before any disk
                ' access.
                Return (m_TempDirectory <> "") AndAlso Directory.Exists(m_TempDirectory)
            End Get
        End Property

        Sub DeleteTempDirectory()
            If TempDirectoryExists Then
                Try
                    ' Deletes recursively; any exception, such as a locked file, is swallowed so
                    ' cleanup never interrupts the caller.
                    Directory.Delete(m_TempDirectory, True)
                Catch ex As Exception

                End Try
            End If
        End Sub
    End Class
End Namespace
