' Stand-in for the LAN management server (a server that commands machines, not rebuilt here).
' server.exe PORT listens on 127.0.0.1, prints each line a client sends decrypted with the key and
' IV the client's sendversion uses (raw when that fails), and sends each line typed on its
' standard input, encrypted with them, to every connected client.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading

Module Program
    Private ReadOnly writers As New List(Of StreamWriter)

    Sub Main(args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Dim inputThread As New Thread(AddressOf ReadInput)
        inputThread.IsBackground = True
        inputThread.Start()
        Do
            Dim clientThread As New Thread(AddressOf ReadClient)
            clientThread.IsBackground = True
            clientThread.Start(listener.AcceptTcpClient())
        Loop
    End Sub

    Private Sub ReadClient(client As Object)
        Dim stream As NetworkStream = CType(client, TcpClient).GetStream()
        Dim writer As New StreamWriter(stream) With {.AutoFlush = True}
        SyncLock writers
            writers.Add(writer)
        End SyncLock
        Dim reader As New StreamReader(stream)
        Try
            Dim line As String = reader.ReadLine()
            While line IsNot Nothing
                Try
                    Console.WriteLine(If(line = "", "", Crypt(Convert.FromBase64String(line), False)))
                Catch ex As Exception
                    Console.WriteLine(line)
                End Try
                line = reader.ReadLine()
            End While
        Catch ex As IOException
        End Try
        SyncLock writers
            writers.Remove(writer)
        End SyncLock
    End Sub

    Private Sub ReadInput()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Dim encrypted As String = Crypt(Encoding.UTF8.GetBytes(line), True)
            SyncLock writers
                For Each writer As StreamWriter In writers.ToArray()
                    Try
                        writer.WriteLine(encrypted)
                    Catch ex As Exception
                        writers.Remove(writer)
                    End Try
                Next
            End SyncLock
            line = Console.ReadLine()
        End While
    End Sub

    ''' <summary>
    ''' AES-CBC with PKCS7 padding; the key's UTF-8 bytes padded with zeros or cut to 32 bytes,
    ''' the IV's to 16. Encrypting gives Base64 text, decrypting the UTF-8 text.
    ''' </summary>
    Private Function Crypt(data As Byte(), encrypt As Boolean) As String
        Dim keyBytes As Byte() = Encoding.UTF8.GetBytes("<AES_KEY>")
        Dim ivBytes As Byte() = Encoding.UTF8.GetBytes("<AES_IV>")
        ReDim Preserve keyBytes(31)
        ReDim Preserve ivBytes(15)
        Using cipher As Aes = Aes.Create()
            cipher.Mode = CipherMode.CBC
            cipher.Padding = PaddingMode.PKCS7
            If encrypt Then
                Return Convert.ToBase64String(cipher.CreateEncryptor(keyBytes, ivBytes).TransformFinalBlock(data, 0, data.Length))
            End If
            Return Encoding.UTF8.GetString(cipher.CreateDecryptor(keyBytes, ivBytes).TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function
End Module
