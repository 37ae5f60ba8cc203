Imports System.Runtime.InteropServices

Friend NotInheritable Class safeNativeMethods
    Friend Enum TernaryRasterOperations As Integer
        SRCCOPY = &HCC0020
    End Enum

    <DllImport("gdi32.dll")> _
    Friend Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As TernaryRasterOperations) As Boolean
    End Function

    Friend Shared Function isXPThemesEnabled() As Boolean
        Return Application.RenderWithVisualStyles
    End Function
End Class
