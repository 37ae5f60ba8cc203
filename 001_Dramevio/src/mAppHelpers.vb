Imports Microsoft.Win32

Module mAppHelpers
    ''' <summary>
    ''' Full path of an installed program as Windows records it under App Paths; "" when there is none.
    ''' </summary>
    Friend Function GetApplicationPath(ByVal exeName As String) As String
        Try
            Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & exeName)
            If key Is Nothing Then Return String.Empty
            Dim path As Object = key.GetValue("")
            key.Close()
            If path Is Nothing Then Return String.Empty
            Return path.ToString
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Module
