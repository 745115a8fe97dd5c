Imports System.Management
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private swWriter As System.IO.StreamWriter
    Private netid As String, allIP As String, Timers As Boolean, time2 As System.Timers.Timer, _retryCount As Integer

    Private Function getmac() As String
        Dim result As String
        Dim searcher As New ManagementObjectSearcher("select * from win32_NetworkAdapterConfiguration")
        Dim moCollection As ManagementObjectCollection = searcher.Get()
        Dim mac As String = "", adapterName As String = "", 描述 As String = "", Ip地址 As String = "", fallbackMac As String = ""
        For Each mo As ManagementObject In moCollection
            If CBool(mo("IPEnabled")) AndAlso mo("ServiceName").Contains("vwifimp") = False Then
                ' netid persists across calls. Once it is set, later adapters and later calls
                ' never change it.
                If netid = "" Then
                    If mo("Description").StartsWith("VMware") OrElse mo("Description").Contains("Bluetooth") OrElse mo("Description").Contains("Virtual") OrElse mo("Description").StartsWith("VirtualBox") OrElse mo("Description").StartsWith("微软虚拟") OrElse mo("Description").StartsWith("Hyper-V") Then
                        ' Virtual adapters only supply a fallback. The last one seen wins, and it
                        ' is used only if no other adapter set netid.
                        fallbackMac = CStr(mo("MacAddress"))
                    ElseIf mo("Description").StartsWith("VMware Virtual Ethernet Adapter") = False AndAlso mo("Description").StartsWith("VirtualBox Host-Only") = False Then
                        netid = CStr(mo("MacAddress"))
                    End If
                End If
                Ip地址 = "IP:" & mo("IPAddress")(0)
                If Not allIP.Contains(CStr(mo("IPAddress")(0))) Then
                    allIP &= mo("IPAddress")(0) & ";"
                End If
            Else
                ' The reset keeps an adapter without IP from showing the previous adapter's
                ' address.
                Ip地址 = ""
            End If
            mac = CStr(mo("MacAddress"))
            ' This check comes after the IP is collected, so adapters without a MAC still add to
            ' allIP.
            If mac = "" Then Continue For
            adapterName = CStr(mo("Description"))
            If adapterName.Contains("Wireless") OrElse adapterName.Contains("WiFi") Then
                adapterName = "无线网卡(" & adapterName & ")"
            ElseIf (CBool(mo("IPEnabled")) AndAlso adapterName.Contains("Virtual")) OrElse adapterName.Contains("VMware") OrElse adapterName.Contains("WAN") OrElse adapterName.Contains("VirtualBox") OrElse adapterName.Contains("微软虚拟") OrElse adapterName.Contains("Hyper-V") Then
                adapterName = "虚拟网卡(" & adapterName & ")"
            ElseIf adapterName.Contains("Microsoft ISATAP Adapter") OrElse adapterName.Contains("Microsoft Teredo Tunneling Adapter") Then
                Continue For
            End If
            描述 = 描述 & adapterName & "," & mac & "," & Ip地址 & "#"
        Next
        If netid = "" Then
            netid = fallbackMac
        End If
        描述 = 描述.Replace("|", "/")
        ' The result is the adapter entries, then "|", then the chosen MAC. Pipes inside
        ' descriptions were changed to "/", so this is the only separator.
        result = 描述 & "|" & netid
        Return result
    End Function

    Private Sub time1_Elapsed(source As Object, e As System.Timers.ElapsedEventArgs)
        Console.WriteLine("计时器触发:" & Now)
        ' Registration is sent only while a writer to the server exists.
        If swWriter IsNot Nothing Then
            Console.WriteLine("超过5秒未收到指令,尝试发送注册信息")
            Button1_Click(Nothing, e)
        Else
            Console.WriteLine("尚未连接到服务器")
        End If
    End Sub

    Private Sub time2_Elapsed(source As Object, e As System.Timers.ElapsedEventArgs)
        _retryCount = 1
        ' Stopping first makes this run once per start.
        time2.Stop()
        If TextBox8.Text = "" Then
            TextBox8.Text = Environment.MachineName
        End If
        Button1_Click(Nothing, e)
    End Sub
End Class
