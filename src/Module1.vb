Imports System.Management
Imports System.Security.AccessControl
Imports Microsoft.Win32

Module Module1

    Private Function GetValueFromRegistry(strKey As Object, strName As Object, ByRef strValue As String) As Boolean
        Try
            Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine
            ' Opened read-only under HKEY_LOCAL_MACHINE; a missing key returns False.
            Dim rs As Microsoft.Win32.RegistryKey = rk.OpenSubKey(strKey)
            If rs Is Nothing Then Return False
            strValue = rs.GetValue(strName)
            ' True even when the value is absent, leaving strValue Nothing.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
