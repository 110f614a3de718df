Imports System.Collections.Generic
Imports ACCTivateApp.ACCTivate.Tables
Imports System.Collections.Specialized

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Order bar: serialises under OrderManagement, creates OrderManagementButton instances, and
    ''' queues removed buttons for grid-option cleanup.
    ''' </summary>
    <Serializable()>
    Public Class OrderManagementBar
        Inherits DocumentManagementBar


        Sub New(Parent As DocumentManagementBars, Table As DataTable, Description As String, XmlDefinition As String)
            MyBase.New(Parent, Table, Description, XmlDefinition)
        End Sub

        Public Sub New(Parent As DocumentManagementBars, Row As DataRow)
            MyBase.New(Parent, Row)
        End Sub

        Protected Overrides ReadOnly Property RootElement() As String
            Get
                Return "OrderManagement"
            End Get
        End Property

        Protected Overrides Function NewButton(Parser As XPathParser, Nav As Xml.XPath.XPathNavigator) As DocumentManagementButton
            Return New OrderManagementButton(Me, Parser, Nav)
        End Function

        ''' <summary>
        ''' A new button is built from the default order-button XML with a fresh GUID.
        ''' </summary>
        Public Overrides Function NewButton() As DocumentManagementButton

            Return New OrderManagementButton(Me)

        End Function


        Public Shadows Function Button(Index As Integer) As OrderManagementButton
            Return DirectCast(MyBase.Button(Index), OrderManagementButton)
        End Function


        ''' <summary>
        ''' Only Remove actions are queued. Clear (Reset), Replace and Move leave m_MarkedAsDeleted
        ''' unchanged.
        ''' </summary>
        Private Sub DocumentManagementBar_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles MyBase.CollectionChanged
            If e.Action = NotifyCollectionChangedAction.Remove Then
                For Each B In e.OldItems.Cast(Of DocumentManagementButton)()
                    m_MarkedAsDeleted.Add(B)
                Next
            End If
        End Sub
    End Class
End Namespace
