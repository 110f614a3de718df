' Stand-in for the Amazon MWS Feeds client library (MarketplaceWebService): SubmitFeed, sent to
' the service URL of the config (see MwsConnection.vb).
Imports System.IO
Imports System.Security.Cryptography
Imports MarketplaceWebServiceOrders

Namespace MarketplaceWebService

    Public Class MarketplaceWebServiceConfig
        Public Property ServiceURL As String = ""
    End Class

    Public Class MarketplaceWebServiceException
        Inherits Exception
        Public ReadOnly Property ErrorCode As String
        Public ReadOnly Property XML As String

        Friend Sub New(ByVal ex As MwsError)
            MyBase.New(ex.Message, ex)
            ErrorCode = ex.ErrorCode
            XML = ex.XML
        End Sub
    End Class

    Public Class MarketplaceWebServiceClient
        Private ReadOnly m_Connection As MwsConnection
        Private ReadOnly m_Config As MarketplaceWebServiceConfig

        Public Sub New(ByVal AccessKey As String, ByVal SecretKey As String, ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal Config As MarketplaceWebServiceConfig)
            m_Connection = New MwsConnection(AccessKey, SecretKey, ApplicationName, ApplicationVersion)
            m_Config = Config
        End Sub

        ''' <summary>Base64 of the MD5 hash of the stream from its position to its end.</summary>
        Public Shared Function CalculateContentMD5(ByVal Content As Stream) As String
            Using MD5 As MD5 = MD5.Create
                Return Convert.ToBase64String(MD5.ComputeHash(Content))
            End Using
        End Function

        Public Function SubmitFeed(ByVal Request As Model.SubmitFeedRequest) As Model.SubmitFeedResponse
            Dim P As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
            If Request.Merchant <> "" Then P("Merchant") = Request.Merchant
            If Request.MarketplaceIdList IsNot Nothing Then
                For i As Integer = 0 To Request.MarketplaceIdList.Id.Count - 1
                    P("MarketplaceIdList.Id." & (i + 1)) = Request.MarketplaceIdList.Id(i)
                Next
            End If
            P("FeedType") = Request.FeedType
            P("PurgeAndReplace") = Request.PurgeAndReplace.ToString.ToLowerInvariant
            P("ContentMD5Value") = Request.ContentMD5
            Try
                Return New Model.SubmitFeedResponse With {.XML = m_Connection.Invoke(m_Config.ServiceURL, "/", "2009-01-01", "SubmitFeed", P, Request.FeedContent, Request.ContentMD5)}
            Catch ex As MwsError
                Throw New MarketplaceWebServiceException(ex)
            End Try
        End Function
    End Class

End Namespace

Namespace MarketplaceWebService.Model

    Public Class IdList
        Public Property Id As New List(Of String)
    End Class

    Public Class SubmitFeedRequest
        Public Property Merchant As String = ""
        Public Property MarketplaceIdList As IdList
        Public Property FeedType As String = ""
        Public Property FeedContent As IO.Stream
        Public Property ContentMD5 As String = ""
        Public Property PurgeAndReplace As Boolean
    End Class

    ''' <summary>
    ''' This response holds only the raw response XML, which ToXML returns. The library's response
    ''' also gives a parsed SubmitFeedResult with the feed submission details, which this stub does
    ''' not offer.
    ''' </summary>
    Public Class SubmitFeedResponse
        Friend XML As String

        Public Function ToXML() As String
            Return XML
        End Function
    End Class

End Namespace
