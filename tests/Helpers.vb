Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

' The forms share the config file, the registry and the environment, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers
    Friend Function PrivateField(form As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Friend Function CallPrivate(form As Form1, name As String, ParamArray args As Object()) As Object
        Try
            Return GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>Pumps the window's messages until the condition holds, failing after 15 s.</summary>
    Friend Sub WaitFor(condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(15)
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    Friend Function StartForm(Optional wmiData As String = Nothing) As Form1
        Environment.SetEnvironmentVariable("WMI_DATA", wmiData)
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Friend Function DataFile(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function
End Module

''' <summary>A TcpListener on 127.0.0.1 standing for the server, and a client started against it.</summary>
Friend Class ServerSide
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly connection As TcpClient
    Friend ReadOnly Form As Form1
    Friend ReadOnly Reader As StreamReader

    Friend Sub New()
        listener.Start()
        Global.局域网电脑硬件搜集管理_客户端.My.MySettings.Default.ServerPort = CStr(CType(listener.LocalEndpoint, IPEndPoint).Port)
        Form = StartForm()
        Dim accept As Threading.Tasks.Task(Of TcpClient) = listener.AcceptTcpClientAsync()
        WaitFor(Function() accept.IsCompleted)
        connection = accept.Result
        connection.ReceiveTimeout = 15000
        Reader = New StreamReader(connection.GetStream())
    End Sub

    Friend Sub Send(plainText As String)
        Dim writer As New StreamWriter(connection.GetStream())
        writer.WriteLine(CallPrivate(Form, "AesEncryptor", plainText, "<AES_KEY>", "<AES_IV>"))
        writer.Flush()
    End Sub

    Friend Function Decrypt(line As String) As String
        Return CStr(CallPrivate(Form, "AesDecryptor", line, "<AES_KEY>", "<AES_IV>"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        connection.Close()
        listener.Stop()
    End Sub
End Class
