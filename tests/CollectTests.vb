Imports System.IO
Imports Microsoft.Win32

Public Class CollectTests
    Private Const UninstallPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"

    <Fact>
    Public Sub ClickSavesBoxesAndFillsMemoryDisksAndSoftware()
        Dim uninstall As RegistryKey = Registry.LocalMachine.CreateSubKey(UninstallPath)
        uninstall.CreateSubKey("TestEditor").SetValue("DisplayName", "Test Editor 1.0")
        uninstall.CreateSubKey("TestUpdate").SetValue("Publisher", "Test")
        Dim form As Form1 = StartForm(DataFile("wmi.txt"))
        Try
            form.TextBox8.Text = "PC-042"
            form.TextBox9.Text = "Li"
            form.CheckBox1.Checked = True
            ' The known stop: the member name at 3790 is a hidden string.
            Assert.Throws(Of MissingMemberException)(Sub() CType(form.Controls.Find("Button1", True)(0), Button).PerformClick())

            Dim saved As RegistryKey = Registry.CurrentUser.OpenSubKey(CStr(BoxInt(544)))
            Assert.Equal("PC-042", saved.GetValue(CStr(BoxInt(584))))
            Assert.Equal("Li", saved.GetValue(CStr(BoxInt(596))))
            Assert.StartsWith(CStr(BoxInt(1600)) & "12000" & CStr(BoxInt(1612)), form.TextBox3.Text)
            Assert.Contains("M471A1K43CB1" & CStr(BoxInt(1572)), form.TextBox3.Text)
            Assert.Contains("KVR24S17S8" & CStr(BoxInt(1572)), form.TextBox3.Text)
            Assert.StartsWith(CStr(BoxInt(1782)) & "1.5" & CStr(BoxInt(1794)), form.TextBox4.Text)
            Assert.Contains("S3Z9NB0K123456" & CStr(BoxInt(1572)) & "Samsung SSD 860 EVO" & CStr(BoxInt(1770)) & "500", form.TextBox4.Text)
            Assert.Contains("WD-WCC6Y0123456" & CStr(BoxInt(1572)) & "WDC WD10EZEX" & CStr(BoxInt(1770)) & "1000", form.TextBox4.Text)
            ' getSoftwareList skips the subkey without a DisplayName.
            Assert.Equal("Test Editor 1.0" & CStr(BoxInt(424)) & CStr(BoxInt(1634)), form.TextBox15.Text)
        Finally
            form.Dispose()
            uninstall.DeleteSubKeyTree("TestEditor")
            uninstall.DeleteSubKeyTree("TestUpdate")
        End Try
    End Sub

    <Fact>
    Public Sub ClickWithDepEStopsOnEmptyTextBox9BeforeCollecting()
        Dim form As Form1 = StartForm(DataFile("wmi.txt"))
        ' nonform keeps the message box from blocking the test.
        GetType(Form1).GetField("nonform", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, True)
        GetType(Form1).GetField("DepE", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, True)
        form.TextBox8.Text = "PC-042"
        form.TextBox9.Text = ""
        CType(form.Controls.Find("Button1", True)(0), Button).PerformClick()
        Assert.True(form.Label21.Visible)
        Assert.Equal("", form.TextBox3.Text)
        form.Dispose()
    End Sub

    <Fact>
    Public Sub GetmacChoosesWiredAdapterAndFallsBackToVirtual()
        Dim form As Form1 = StartForm(DataFile("wmi.txt"))
        Dim parts As String() = CStr(CallPrivate(form, "getmac")).Split("|"c)
        Assert.Equal("00:0C:29:12:34:56", parts(1))
        Assert.Contains("无线网卡(Intel(R) Wireless-AC 9560),A4:C3:F0:11:22:33,IP:192.168.1.20#", parts(0))
        Assert.Contains("虚拟网卡(VMware Virtual Ethernet Adapter for VMnet8),00:50:56:C0:00:08,IP:127.0.0.1#", parts(0))
        Assert.DoesNotContain("ISATAP", parts(0))
        Assert.Equal({"127.0.0.1", "192.168.1.20"}, form.ComboBox1.Items.Cast(Of String)())
        form.Dispose()

        Dim virtualOnly As String = Path.GetTempFileName()
        File.WriteAllLines(virtualOnly, {"[select * from win32_NetworkAdapterConfiguration]", "IPEnabled=True", "ServiceName=VMnetAdapter",
                                         "Description=VMware Virtual Ethernet Adapter for VMnet1", "MacAddress=00:50:56:C0:00:01", "IPAddress=String[]:192.168.56.1"})
        form = StartForm(virtualOnly)
        Assert.Equal("00:50:56:C0:00:01", CStr(CallPrivate(form, "getmac")).Split("|"c)(1))
        form.Dispose()
        File.Delete(virtualOnly)
    End Sub

    <Fact>
    Public Sub DesktopMonitorsReadWithNamesAsText()
        Environment.SetEnvironmentVariable("WMI_DATA", DataFile("wmi.txt"))
        Dim monitors As List(Of MonitorID) = GetDesktopMonitorsID()
        Assert.Equal({"DELL P2419H", "S24F350"}, monitors.Select(Function(m) GetMonitorFriendlyName(m)))
        ' ConvertToString stops at the first zero.
        Assert.Equal("CN01", GetMonitorSerialNumber(monitors(0)))
        Assert.Equal("0F99", GetMonitorProductCode(monitors(1)))
        Assert.Equal("", MonitorID.ConvertToString(Nothing))
    End Sub

    <Fact>
    Public Sub ScaleMonitorSizeGivesDiagonalInches()
        Assert.Equal(24.0, ScaleMonitorSize(New SizeF(53, 30)))
    End Sub
End Class
