Imports System.IO

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class FileConnector
        Inherits ShoppingCartConnector
        Implements IDownloadCustomer
        Implements IDownloadOrder

        Sub New(ByVal State As ConnectorState)
            MyBase.new(State)
            XmlRpc = New XmlRpc
            ' A fresh string instance used only as the lock and pulse target in Cancel.
            MonitorObject = New String("")
        End Sub

        Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) Implements IDownloadCustomer.DownloadCustomer
            If CustomerDownloaded Then Return
            ' Uri.IsFile is true for file: URIs and local paths, so those are copied, overwriting
            ' any earlier output.
            If New Uri(Template.Url).IsFile Then
                File.Copy(Template.Url, TempDirectory & "\" & OutBasename & ".xml", True)
            Else
                Dim Result As String = XmlRpc.GetRequestReturnString(Template.Url, _
                 TempDirectory, "customer", Template.WriteLog)
                Using Writer As New StreamWriter(TempDirectory & "\" & OutBasename & ".xml")
                    Writer.Write(Result)
                End Using
            End If
            CustomerDownloaded = True
        End Sub

        Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrder.DownloadOrder
            If OrderDownloaded Then Return
            If New Uri(Template.Url).IsFile Then
                File.Copy(Template.Url, TempDirectory & "\" & OutBasename & ".xml", True)
            Else
                Dim Result As String = XmlRpc.GetRequestReturnString(Template.Url, _
                 TempDirectory, "order", Template.WriteLog)
                Using Writer As New StreamWriter(TempDirectory & "\" & OutBasename & ".xml")
                    Writer.Write(Result)
                End Using
            End If
            OrderDownloaded = True
        End Sub

        Public Overrides Sub Cancel()
            MyBase.Cancel()
            m_Cancel = True
            ' Monitor.Pulse must be called while holding the lock on MonitorObject, otherwise it
            ' throws.
            SyncLock MonitorObject
                XmlRpc.Cancel()
                Threading.Monitor.Pulse(MonitorObject)
            End SyncLock
        End Sub

        Public Overrides ReadOnly Property WebStoreType() As String
            Get
                Return "File"
            End Get
        End Property

    End Class

End Namespace
