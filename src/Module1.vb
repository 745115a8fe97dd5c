' Gathers facts about the local machine: installed program names from the registry uninstall key,
' monitor identity data from the WMI WmiMonitorID class, the current user name, and a screen
' diagonal conversion. getSoftwareList writes its result into the shared SoftwareList string
' rather than returning it, so callers must run it before reading that field. GetDesktopMonitorsID
' builds MonitorID objects whose text fields come from MonitorID.ConvertToString, and the
' GetMonitor functions only read those properties back.
Imports System.Management
Imports System.Security.AccessControl
Imports Microsoft.Win32

Module Module1

    ''' <summary>
    ''' Opens strKey under HKEY_LOCAL_MACHINE and reads strName. It returns True whenever the key
    ''' opens, even if the value is absent, and in that case strValue is set to Nothing, so callers
    ''' must still test the value itself. Any exception, such as denied access, yields False.
    ''' </summary>
    Private Function GetValueFromRegistry(strKey As Object, strName As Object, ByRef strValue As String) As Boolean
        Try
            Dim rk As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine
            Dim rs As Microsoft.Win32.RegistryKey = rk.OpenSubKey(strKey)
            If rs Is Nothing Then Return False
            strValue = rs.GetValue(strName)
            rs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Empty until getSoftwareList runs, and each call rebuilds it from scratch.
    ''' </summary>
    Public SoftwareList As String

    ''' <summary>
    ''' Returns the number boxed; it decodes nothing.
    ''' </summary>
    Public Function BoxInt(n As Integer) As Object
        Return n
    End Function

    Public Function GetDesktopMonitorsID() As List(Of MonitorID)
        Dim monitors As New List(Of MonitorID)
        ' There is no Try here, so a failing WMI query throws to the caller. With no instances the
        ' list comes back empty.
        Dim searcher As New ManagementObjectSearcher("root\WMI", "SELECT * FROM WmiMonitorID")
        For Each mo As ManagementObject In searcher.Get()
            monitors.Add(New MonitorID With {
                .Active = CBool(mo("Active")),
                .InstanceName = CStr(mo("InstanceName")),
                .ManufacturerName = MonitorID.ConvertToString(mo("ManufacturerName")),
                .ProductCodeID = MonitorID.ConvertToString(mo("ProductCodeID")),
                .SerialNumberID = MonitorID.ConvertToString(mo("SerialNumberID")),
                .UserFriendlyName = MonitorID.ConvertToString(mo("UserFriendlyName")),
                .WeekOfManufacture = CStr(mo("WeekOfManufacture")),
                .YearOfManufacture = CStr(mo("YearOfManufacture"))})
        Next
        Return monitors
    End Function

    Public Function GetMonitorFriendlyName(m As MonitorID) As String
        Return m.UserFriendlyName
    End Function

    Public Function GetMonitorInstanceName(m As MonitorID) As String
        Return m.InstanceName
    End Function

    Public Function GetMonitorProductCode(m As MonitorID) As String
        Return m.ProductCodeID
    End Function

    Public Function GetMonitorSerialNumber(m As MonitorID) As String
        Return m.SerialNumberID
    End Function

    Public Function GetUserName() As String
        Return Environment.UserName
    End Function

    ''' <summary>
    ''' Fills SoftwareList with the DisplayName of each installed program, each followed by the
    ''' separator at 514; subkeys without a DisplayName are skipped.
    ''' </summary>
    Public Sub getSoftwareList()
        Dim uninstallPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        SoftwareList = ""
        Dim uninstallKey As RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallPath)
        If uninstallKey Is Nothing Then Exit Sub
        For Each subKeyName As String In uninstallKey.GetSubKeyNames()
            Dim displayName As String = ""
            If GetValueFromRegistry(uninstallPath & "\" & subKeyName, "DisplayName", displayName) AndAlso Not String.IsNullOrEmpty(displayName) Then
                SoftwareList &= displayName & CStr(BoxInt(514))
            End If
        Next
        uninstallKey.Close()
    End Sub

    ''' <summary>
    ''' The diagonal in inches of a screen whose size is given in centimetres.
    ''' </summary>
    Public Function ScaleMonitorSize(size As SizeF) As Double
        ' For example, 53.1 by 29.9 cm gives sqrt(2819.61 + 894.01) ≈ 60.94 cm, which divided by
        ' 2.54 is ≈ 23.99 and rounds to one decimal as 24.0.
        Return Math.Round(Math.Sqrt(size.Width * size.Width + size.Height * size.Height) / 2.54, 1)
    End Function
End Module

Public Class SystemInfo
End Class
