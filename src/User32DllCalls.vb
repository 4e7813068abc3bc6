''' <summary>
''' Stands in for the Windows user32.dll call that the form makes, which Mono does not have: it
''' converts the point the same way in managed code.
''' </summary>
Public Class User32DllCalls
    ''' <summary>
    ''' Converts a point in the client area of the window to screen coordinates.
    ''' </summary>
    Public Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef lpPoint As Point) As Boolean
        lpPoint = Control.FromHandle(hWnd).PointToScreen(lpPoint)
        Return True
    End Function
End Class
