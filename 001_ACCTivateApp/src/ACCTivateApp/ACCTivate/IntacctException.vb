' Exception whose Message is the stored text, with one constructor that appends one line per error
' entry of an errormessage response.
Imports ACCTivateApp.ACCTivate.IntacctXML.Response
Imports System.Text

Namespace ACCTivateApp.ACCTivate

Public Class IntacctException
    Inherits System.Exception

#Region " Implementation "

    Private m_Message As String
    ''' <summary>
    ''' m_Message stays unset, so the overridden Message returns Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(Message As String)
        MyBase.New(Message)
        m_Message = Message
    End Sub

    Public Sub New(Message As String, innerException As Exception)
        MyBase.New(Message, innerException)
        m_Message = Message
    End Sub

    ''' <summary>
    ''' The base gets no message; the overridden Message supplies the combined text.
    ''' </summary>
    Public Sub New(Message As String, errormessage As errormessage)
        MyBase.New()
        m_Message = Message & " " & GetIntacctErrorText(errormessage)
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return m_Message
        End Get
    End Property
    ''' <summary>
    ''' Writes each error's number, description and second description, space-separated, one
    ''' CRLF-ended line per error.
    ''' </summary>
    Public Shared Function GetIntacctErrorText(errormessage As errormessage) As String
        Dim Builder As New StringBuilder
        Dim List As List(Of [error]) = errormessage.error.Cast(Of [error]).ToList
        For Each err As [error] In List
            Builder.AppendFormat("{0} {1} {2}" & vbCrLf, err.errorno, err.description, err.description2)
        Next
        Return Builder.ToString
    End Function

#End Region

End Class

End Namespace
