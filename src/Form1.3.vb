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

    '在parts中没有的private变量:
    Private srRead As StreamReader
    Private Smessage As String
    Private nsStream As NetworkStream
    Private tcpClient As TcpClient
    Private tcpConnect As Boolean
    Private VersionMatched As Boolean
    Private nonform As Boolean
    Private success
    Dim configpath As String

    '发送版本号
    Sub sendversion()
        While tcpConnect = False
            Try
                Console.WriteLine("开始发送版本号")
                If ComboBox1.Text = "" Then
                    For Each ip As String In ComboBox1.Items
                        If ip.Split("."c)(0) = TextBox13.Text.Split("."c)(0) AndAlso ip.Split("."c)(1) = TextBox13.Text.Split("."c)(1) AndAlso ip.Split("."c)(2) = TextBox13.Text.Split("."c)(2) Then
                            ComboBox1.Text = ip
                            VersionMatched = True
                            Exit For
                        ElseIf ip.Split("."c)(0) = TextBox13.Text.Split("."c)(0) AndAlso ip.Split("."c)(1) = TextBox13.Text.Split("."c)(1) Then
                            If VersionMatched = False Then
                                ComboBox1.Text = ip
                            End If
                        ElseIf VersionMatched = False AndAlso ip <> "" Then
                            ComboBox1.Text = ip
                        End If
                    Next
                End If
                '发送版本号
                Dim client As TcpClient = New TcpClient(New IPEndPoint(IPAddress.Parse(ComboBox1.Text), 0))
                Dim myendpoint As IPEndPoint = New IPEndPoint(IPAddress.Parse(TextBox13.Text), CInt(TextBox16.Text))
                client.Connect(myendpoint)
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
                Dim oldmessage As String = Smessage
                If Smessage <> "" Then
                    Smessage = AesDecryptor(Smessage, "<AES_KEY>", "<AES_IV>")
                End If
                If Smessage <> "" AndAlso Smessage.Contains("<string 5584>") Then
                    Smessage = oldmessage
                    Textwrite(False)
                    TxtWriter(configpath, oldmessage)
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

End Class
