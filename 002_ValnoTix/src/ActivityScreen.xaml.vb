Imports System.Windows.Controls
Partial Public Class ActivityScreen
    Inherits Grid

End Class
