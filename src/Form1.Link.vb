Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports System.Linq
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private srRead As StreamReader
    Private Smessage As String
    Private nsStream As NetworkStream
    Private tcpClient As TcpClient
    Private tcpConnect As Boolean
    Private SubnetMatched As Boolean
    Private nonform As Boolean
    Private success
    Dim configpath As String
    Private DepE As Boolean
    Private IPGET As Boolean
    Private time1 As System.Timers.Timer

    '发送版本号
    Sub sendversion()
        While tcpConnect = False
            Try
                Console.WriteLine("开始发送版本号")
                If ComboBox1.Text = "" Then
                    For Each ip As String In ComboBox1.Items
                        If ip.Split("."c)(0) = TextBox13.Text.Split("."c)(0) AndAlso ip.Split("."c)(1) = TextBox13.Text.Split("."c)(1) AndAlso ip.Split("."c)(2) = TextBox13.Text.Split("."c)(2) Then
                            ComboBox1.Text = ip
                            SubnetMatched = True
                            Exit For
                        ElseIf ip.Split("."c)(0) = TextBox13.Text.Split("."c)(0) AndAlso ip.Split("."c)(1) = TextBox13.Text.Split("."c)(1) Then
                            If SubnetMatched = False Then
                                ComboBox1.Text = ip
                            End If
                        ElseIf SubnetMatched = False AndAlso ip <> "" Then
                            ComboBox1.Text = ip
                        End If
                    Next
                End If
                '发送版本号
                Dim client As TcpClient = New TcpClient(New IPEndPoint(IPAddress.Parse(ComboBox1.Text), 0))
                Dim serverEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Parse(TextBox13.Text), CInt(TextBox16.Text))
                client.Connect(serverEndPoint)
                nsStream = client.GetStream()
                swWriter = New StreamWriter(nsStream)
                swWriter.WriteLine(AesEncryptor("Version:" & Format(FileDateTime(configpath), "<string 5458>"), "<AES_KEY>", "<AES_IV>"))
                swWriter.Flush()
                Console.WriteLine("已发送版本号！")
                tcpConnect = True
                success = True
            Catch ex As Exception
                Thread.Sleep(1000)
                tcpConnect = False
                If tcpClient IsNot Nothing Then tcpClient.Close()
                Exit While
            End Try
        End While
        While tcpConnect = True
            Try
                Console.WriteLine("<string 5522>")
                If swWriter IsNot Nothing Then
                    Console.WriteLine("<string 5538>")
                End If
                Dim testclient As New TcpClient(TextBox13.Text, CInt(TextBox16.Text))
                testclient.Close()
                If success Is Nothing Then
                    success = False
                End If
                srRead = New StreamReader(nsStream)
                Dim receive As String = srRead.ReadLine()
                Console.WriteLine(AesDecryptor(receive, "<AES_KEY>", "<AES_IV>"))
                If Not (receive <> "" AndAlso AesDecryptor(receive, "<AES_KEY>", "<AES_IV>") = "<string 5570>") Then
                    Smessage = receive
                End If
                Dim encryptedMessage As String = Smessage
                If Smessage <> "" Then
                    Smessage = AesDecryptor(Smessage, "<AES_KEY>", "<AES_IV>")
                End If
                If Smessage <> "" AndAlso Smessage.Contains("<string 5584>") Then
                    Smessage = encryptedMessage
                    Textwrite(False)
                    TxtWriter(configpath, encryptedMessage)
                End If
            Catch ex As Exception
                Thread.Sleep(1000)
                tcpConnect = False
                success = False
                Console.WriteLine(ex.Message)
            End Try
        End While
        If tcpConnect = False Then
            Dim t1 As New Thread(AddressOf sendversion)
            t1.IsBackground = True
            t1.Start()
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        configpath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.txt")
        allIP = ""
        Dim settingsKey As RegistryKey = Registry.CurrentUser.CreateSubKey(CStr(BoxInt(544)))
        TextBox8.Text = CStr(settingsKey.GetValue(CStr(BoxInt(584)), ""))
        TextBox9.Text = CStr(settingsKey.GetValue(CStr(BoxInt(596)), ""))
        getmac()
        ComboBox1.Items.AddRange(allIP.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
        IPGET = ComboBox1.Items.Count > 0
        If File.ReadAllText(configpath) <> "" Then
            Textwrite(True)
        End If
        nonform = Environment.GetCommandLineArgs().Contains("nonform")
        If nonform Then
            BeginInvoke(New MethodInvoker(AddressOf Hide))
            time2 = New System.Timers.Timer(1000) With {.SynchronizingObject = Me}
            AddHandler time2.Elapsed, AddressOf time2_Elapsed
            time2.Start()
            time1 = New System.Timers.Timer(5000) With {.SynchronizingObject = Me}
            AddHandler time1.Elapsed, AddressOf time1_Elapsed
            time1.Start()
        End If
        Dim t1 As New Thread(AddressOf sendversion)
        t1.IsBackground = True
        t1.Start()
    End Sub

    Private Function AesEncryptor(text As String, key As String, iv As String) As String
        Dim plain As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
        Using transform As ICryptoTransform = AesTransform(key, iv, True)
            Return Convert.ToBase64String(transform.TransformFinalBlock(plain, 0, plain.Length))
        End Using
    End Function

    Private Function AesDecryptor(text As String, key As String, iv As String) As String
        Dim encrypted As Byte() = Convert.FromBase64String(text)
        Using transform As ICryptoTransform = AesTransform(key, iv, False)
            Return System.Text.Encoding.UTF8.GetString(transform.TransformFinalBlock(encrypted, 0, encrypted.Length))
        End Using
    End Function

    ''' <summary>
    ''' AES-CBC with PKCS7 padding; the key's UTF-8 bytes are padded with zeros or cut to 32 bytes,
    ''' the IV's to 16.
    ''' </summary>
    Private Function AesTransform(key As String, iv As String, encrypt As Boolean) As ICryptoTransform
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        Dim ivBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(iv)
        ReDim Preserve keyBytes(31)
        ReDim Preserve ivBytes(15)
        Using cipher As Aes = Aes.Create()
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            Return If(encrypt, cipher.CreateEncryptor(keyBytes, ivBytes), cipher.CreateDecryptor(keyBytes, ivBytes))
        End Using
    End Function

    Private Sub TxtWriter(filePath As String, text As String)
        File.WriteAllText(filePath, text)
    End Sub

    '按配置生成自定义选项卡
    Private Sub Textwrite(fromFile As Boolean)
        If InvokeRequired Then
            Invoke(New Action(Of Boolean)(AddressOf Textwrite), fromFile)
            Exit Sub
        End If
        Dim config As String = If(fromFile, File.ReadAllText(configpath), Smessage)
        config = AesDecryptor(config, "<AES_KEY>", "<AES_IV>").Replace("<string 5584>", "")
        Dim page As TabPage = TabControl1.TabPages(CStr(BoxInt(620)))
        If page Is Nothing Then
            page = New TabPage(CStr(BoxInt(620))) With {.Name = CStr(BoxInt(620))}
            TabControl1.TabPages.Add(page)
        End If
        page.Controls.Clear()
        Dim settingsKey As RegistryKey = Registry.CurrentUser.CreateSubKey(CStr(BoxInt(544)))
        Dim top As Integer = 8
        For Each item As String In config.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
            page.Controls.Add(New Label With {.Text = item, .Location = New Point(8, top), .AutoSize = True})
            page.Controls.Add(New TextBox With {.Name = item, .Text = CStr(settingsKey.GetValue(item, "")), .Location = New Point(160, top), .Width = 300})
            top += 30
        Next
        DepE = True
    End Sub

    '测试与服务器的连接
    Private Sub clickcon()
        Try
            Dim testclient As New TcpClient(TextBox13.Text, CInt(TextBox16.Text))
            testclient.Close()
            StatusBar1.Text = CStr(BoxInt(3802))
        Catch ex As Exception
            StatusBar1.Text = ex.Message
        End Try
    End Sub

    Private Sub SaveLog(text As String)
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.txt"), Now & " " & text & Environment.NewLine)
    End Sub

    Private Function RunScript(script As String) As String
        Dim runspace As Runspace = RunspaceFactory.CreateRunspace()
        runspace.Open()
        Dim pipeline As Pipeline = runspace.CreatePipeline()
        pipeline.Commands.AddScript(script)
        Dim output As String = ""
        For Each result As PSObject In pipeline.Invoke()
            output &= result.ToString() & Environment.NewLine
        Next
        runspace.Close()
        Return output
    End Function

End Class
