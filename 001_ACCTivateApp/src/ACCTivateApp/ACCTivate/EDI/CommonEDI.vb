Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' The null handling of Common that the EDI documents call.
    ''' </summary>
    Partial Public Class Common

        Public Shared Function String_IfNull(ByVal Value As Object, ByVal NullValue As String) As String
            Return If(IsNullValue(Value), NullValue, CStr(Value))
        End Function

        ''' <summary>
        ''' The value as T, or DefaultValue (T's default when not given) when it is null.
        ''' </summary>
        Public Shared Function DefaultIfNull(Of T)(ByVal Value As Object, Optional ByVal DefaultValue As T = Nothing) As T
            Return If(IsNullValue(Value), DefaultValue, CType(Value, T))
        End Function

    End Class
End Namespace
