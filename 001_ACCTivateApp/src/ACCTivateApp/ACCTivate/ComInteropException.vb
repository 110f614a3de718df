' Wraps any .NET exception so COM clients can read it through IException. Message, Source,
' ToString and Stack all read the wrapped instance rather than the base Exception. ErrorCode is
' the HRESULT that the interop marshaller derives from it. The private GetMethod turns the wrapped
' stack trace into a dotted method path, which SourceFile and Subroutine split at its last dot.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
    <ComVisible(True)>
    <Guid("17D242C5-EBF3-4A46-BA57-B32066AF5A59")>
    Public Class ComInteropException
        Inherits System.Exception
        Implements IException

        ''' <summary>
        ''' Never passed to the base constructor, so the base InnerException stays Nothing and every
        ''' overridden member reads this field instead.
        ''' </summary>
        Private m_Exception As System.Exception

        Public Sub New(ByVal Ex As System.Exception)

            m_Exception = Ex

        End Sub

        Public ReadOnly Property ErrorCode As Integer Implements IException.ErrorCode
            Get
                ' Marshal.GetHRForException maps the wrapped exception to the HRESULT a COM caller
                ' would receive for it.
                Return Runtime.InteropServices.Marshal.GetHRForException(m_Exception)
            End Get
        End Property

        Public Overrides ReadOnly Property Message As String Implements IException.Message
            Get
                Return m_Exception.Message
            End Get
        End Property

        Public Overrides Property Source As String Implements IException.Source
            Get
                Return m_Exception.Source
            End Get
            Set(ByVal Value As String)
                m_Exception.Source = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the first stack frame in ACCTivateApp.ACCTivate, or in ValnoTix on a line
        ''' with no match for the first, as "Namespace.Class.Method". It returns "" when no frame
        ''' matches.
        ''' </summary>
        Private ReadOnly Property GetMethod As String
            Get

                Dim StackTrace As String = CStr2(m_Exception.StackTrace)
                ' CRLF is listed before CR and LF so it splits as one break, and empty entries are
                ' dropped, so any line-ending style gives one entry per frame.
                Dim StackEntries() As String = StackTrace.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                For Each t In StackEntries
                    Dim Method As Integer = t.IndexOf("at ACCTivateApp.ACCTivate.", StringComparison.InvariantCultureIgnoreCase)
                    If Method < 0 Then Method = t.IndexOf("at ValnoTix.", StringComparison.InvariantCultureIgnoreCase)
                    If Method >= 0 Then
                        ' Skips the "at " prefix, so for "   at
                        ' ACCTivateApp.ACCTivate.Foo.Bar(Int32 x)" the text up to the parenthesis
                        ' is "ACCTivateApp.ACCTivate.Foo.Bar".
                        Method += 3
                        Dim Paren As Integer = t.IndexOf("("c, Method)
                        If Paren >= 0 Then
                            Return t.Substring(Method, Paren - Method)
                        Else
                            Return t.Substring(Method)
                        End If
                    End If
                Next

                Return ""

            End Get
        End Property

        Public ReadOnly Property SourceFile As String Implements IException.SourceFile
            Get

                Dim SubStart As Integer
                Dim Method As String = GetMethod

                SubStart = InStrRev(GetMethod, ".")

                If SubStart > 0 Then
                    ' InStrRev is 1-based: for "A.B.C" the last dot is at 4, so Left(…, 3) gives
                    ' "A.B"; a path with no dot, or an empty one, gives "".
                    Return Left(Method, SubStart - 1)
                Else
                    Return ""
                End If

            End Get
        End Property

        Public ReadOnly Property Subroutine As String Implements IException.Subroutine
            Get

                Dim SubStart As Integer
                Dim Method As String = GetMethod

                SubStart = InStrRev(GetMethod, ".")

                If SubStart > 0 Then
                    ' For "A.B.C", Mid from position 5 gives "C", the name after the last dot.
                    Return Mid(Method, SubStart + 1)
                Else
                    Return ""
                End If

            End Get
        End Property

        Public Overrides Function ToString() As String
            Return m_Exception.ToString
        End Function

        Public ReadOnly Property FullTypeName As String
            Get
                Return m_Exception.GetType().FullName
            End Get
        End Property

        Public ReadOnly Property Stack As String Implements IException.Stack
            Get
                ' Gives the same text as ToString: the wrapped exception's type, message and stack
                ' trace together.
                Return m_Exception.ToString()
            End Get
        End Property

    End Class

End Namespace
