''' <summary>
''' The Win32 window messages that DataPresentation's WndProc looks for.
''' </summary>
Public Enum WindowMessageCode
    WM_SETFOCUS = &H7
    WM_PARENTNOTIFY = &H210
    WM_LBUTTONDOWN = &H201
    WM_RBUTTONDOWN = &H204
End Enum
