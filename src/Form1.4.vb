Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Management
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If tcpConnect Then
            If swWriter IsNot Nothing Then
                ' The empty line is the final message the server gets before this client
                ' disconnects.
                swWriter.WriteLine("")
                ' Flush before closing the network stream on the next line, or the buffered empty
                ' line might never reach the server.
                swWriter.Flush()
                nsStream.Close()
                swWriter.Close()
            End If
        End If
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
