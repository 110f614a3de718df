Namespace ACCTivateApp.ACCTivate
Public Class Version
  Public Major As Integer
  Public Minor As Integer
  Public Build As Integer
  Public Revision As Integer
  Public Test As Boolean ' True if this is a test version (not a regular release)
  Public Beta As Boolean ' True if this is a beta version (not a service pack)

  Public Overloads Overrides Function ToString() As String
    Return ToString("m")
  End Function

  Public Overloads Function ToString(ByVal DisplayFormat As String) As String
    Dim DisplayString As String

    DisplayFormat = DisplayFormat.ToLowerInvariant()

    If Not Common.IsIn(DisplayFormat, {"m", "h", "f"}) Then
      Throw New ArgumentException("Invalid DisplayFormat", "DisplayFormat")
    End If

    If DisplayFormat = "m" Then
      Return String.Format("{0}.{1}.{2}.{3}", Major, Minor, Build, Revision) ' raw numeric format
    End If

    DisplayString = String.Format("{0}.{1}", Major, Minor)
    If Build > 0 Then DisplayString &= String.Format(" SP{0}", Build)
    If Beta Then DisplayString &= " Preview"
    ' Beta versions always show the build number, even in the "h" format.
    If Beta OrElse DisplayFormat = "f" Then
      DisplayString &= String.Format(" (build {0})", Revision)
    End If

    Return DisplayString
  End Function
End Class
End Namespace
