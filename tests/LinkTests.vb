Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32

Public Class LinkTests
    <Fact>
    Public Sub StartListsOwnAddressFromWmi()
        Dim form As Form1 = StartForm()
        Assert.Contains("127.0.0.1", form.ComboBox1.Items.Cast(Of String)())
        form.Close()
    End Sub

    <Fact>
    Public Sub VersionLineReachesServer()
        Using server As New ServerSide()
            Assert.StartsWith("Version:", server.Decrypt(server.Reader.ReadLine()))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigLineIsStoredAndBuildsPageAgainOnRestart()
        Dim configPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.txt")
        Dim settingsKey As RegistryKey = Registry.CurrentUser.CreateSubKey(CStr(BoxInt(544)))
        Try
            Using server As New ServerSide()
                server.Reader.ReadLine()
                server.Send("<string 5584>Dept|Room")
                WaitFor(Function() CBool(PrivateField(server.Form, "DepE")) AndAlso File.ReadAllText(configPath) <> "")
                Dim page As TabPage = server.Form.TabControl1.TabPages(CStr(BoxInt(620)))
                Assert.Equal({"Dept", "Dept", "Room", "Room"}, page.Controls.Cast(Of Control)().Select(Function(c) If(TypeOf c Is Label, c.Text, c.Name)))
                Assert.Equal("<string 5584>Dept|Room", server.Decrypt(File.ReadAllText(configPath)))

                settingsKey.SetValue("Room", "301")
                Dim restarted As Form1 = StartForm()
                Assert.True(CBool(PrivateField(restarted, "DepE")))
                Assert.Equal("301", restarted.TabControl1.TabPages(CStr(BoxInt(620))).Controls("Room").Text)
                restarted.Dispose()
            End Using
        Finally
            File.WriteAllText(configPath, "")
            settingsKey.DeleteValue("Room", False)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingSendsEmptyLine()
        Using server As New ServerSide()
            server.Reader.ReadLine()
            WaitFor(Function() CBool(PrivateField(server.Form, "tcpConnect")))
            server.Form.Close()
            Assert.Equal("", server.Reader.ReadLine())
        End Using
    End Sub

    <Fact>
    Public Sub AesRoundTripsWithShortAndLongKeysAndRefusesWrongKey()
        Dim form As New Form1()
        For Each key As String In {"short", New String("k"c, 40)}
            Dim encrypted As String = CStr(CallPrivate(form, "AesEncryptor", "Version:2026", key, "iv"))
            Assert.Equal("Version:2026", CallPrivate(form, "AesDecryptor", encrypted, key, "iv"))
        Next
        Dim sent As String = CStr(CallPrivate(form, "AesEncryptor", "Version:2026", "right key", "iv"))
        Assert.ThrowsAny(Of CryptographicException)(Function() CallPrivate(form, "AesDecryptor", sent, "wrong key", "iv"))
        form.Dispose()
    End Sub
End Class
