Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Common helpers of the data exchange: file names from template IDs, XPath steps, and line
    ''' breaks of imported text.
    ''' </summary>
    Partial Public Class Common

        ''' <summary>
        ''' Drops the characters a Windows file name cannot hold: "Web:Store 1?" gives "WebStore 1".
        ''' </summary>
        Public Shared Function StripReservedCharsFromFilename(ByVal Filename As String) As String
            Return String.Concat(CStr2(Filename).Where(Function(c) "\/:*?""<>|".IndexOf(c) < 0 AndAlso Not Char.IsControl(c)))
        End Function

        ''' <summary>
        ''' The steps of a location path, split at the slashes outside predicates and quotes:
        ''' "/a:Order/a:Line[a:Type/@x='1/2']" gives "a:Order" and "a:Line[a:Type/@x='1/2']". The
        ''' leading slash gives no step, so "" gives none.
        ''' </summary>
        Public Shared Function SplitXPath(ByVal XPath As String) As String()
            Dim Steps As New List(Of String)
            Dim Current As New System.Text.StringBuilder
            Dim Depth As Integer
            Dim Quote As Char = Nothing
            For Each c As Char In CStr2(XPath)
                If Quote <> Nothing Then
                    If c = Quote Then Quote = Nothing
                ElseIf c = "'"c OrElse c = """"c Then
                    Quote = c
                ElseIf c = "["c Then
                    Depth += 1
                ElseIf c = "]"c Then
                    Depth -= 1
                ElseIf c = "/"c AndAlso Depth = 0 Then
                    If Current.Length > 0 Then Steps.Add(Current.ToString)
                    Current.Clear()
                    Continue For
                End If
                Current.Append(c)
            Next
            If Current.Length > 0 Then Steps.Add(Current.ToString)
            Return Steps.ToArray
        End Function

        ''' <summary>
        ''' Every line break, whether CR LF, LF or CR, becomes CR LF.
        ''' </summary>
        Public Shared Function ConvertLineFeeds(ByVal Value As Object) As String
            Return Replace(Replace(Replace(CStr2(Value), vbCrLf, vbLf), vbCr, vbLf), vbLf, vbCrLf)
        End Function
    End Class
End Namespace
