Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.Management
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New TabControl() With {.Name = "TabControl1", .Dock = DockStyle.Fill}
        Me.TabPage1 = New TabPage("TabPage1") With {.Name = "TabPage1", .AutoScroll = True}
        Me.StatusStrip1 = New StatusStrip() With {.Name = "StatusStrip1"}
        Me.StatusBar1 = New ToolStripStatusLabel("StatusBar1") With {.Name = "StatusBar1"}
        Me.Button1 = New Button() With {.Name = "Button1", .Text = "Button1"}
        Me.Button3 = New Button() With {.Name = "Button3", .Text = "Button3"}
        Me.CheckBox1 = New CheckBox() With {.Name = "CheckBox1", .Text = "CheckBox1"}
        Me.Label21 = New Label() With {.Name = "Label21", .Text = "Label21", .Visible = False}
        Me.ComboBox1 = New ComboBox() With {.Name = "ComboBox1"}
        Me.TextBox1 = New TextBox() With {.Name = "TextBox1"}
        Me.TextBox2 = New TextBox() With {.Name = "TextBox2"}
        Me.TextBox3 = New TextBox() With {.Name = "TextBox3", .Multiline = True}
        Me.TextBox4 = New TextBox() With {.Name = "TextBox4", .Multiline = True}
        Me.TextBox5 = New TextBox() With {.Name = "TextBox5", .Multiline = True}
        Me.TextBox6 = New TextBox() With {.Name = "TextBox6", .Multiline = True}
        Me.TextBox7 = New TextBox() With {.Name = "TextBox7"}
        Me.TextBox8 = New TextBox() With {.Name = "TextBox8"}
        Me.TextBox9 = New TextBox() With {.Name = "TextBox9"}
        Me.TextBox10 = New TextBox() With {.Name = "TextBox10"}
        Me.TextBox11 = New TextBox() With {.Name = "TextBox11"}
        Me.TextBox12 = New TextBox() With {.Name = "TextBox12"}
        Me.TextBox13 = New TextBox() With {.Name = "TextBox13"}
        Me.TextBox14 = New TextBox() With {.Name = "TextBox14"}
        Me.TextBox15 = New TextBox() With {.Name = "TextBox15", .Multiline = True, .ScrollBars = ScrollBars.Vertical}
        Me.TextBox16 = New TextBox() With {.Name = "TextBox16"}
        Me.TextBox17 = New TextBox() With {.Name = "TextBox17"}
        Me.TextBox18 = New TextBox() With {.Name = "TextBox18"}
        Me.TextBox19 = New TextBox() With {.Name = "TextBox19"}
        Me.TextBox13.DataBindings.Add(New Binding("Text", Global.局域网电脑硬件搜集管理_客户端.My.MySettings.Default, "ServerIP", True, DataSourceUpdateMode.OnPropertyChanged))
        Me.TextBox16.DataBindings.Add(New Binding("Text", Global.局域网电脑硬件搜集管理_客户端.My.MySettings.Default, "ServerPort", True, DataSourceUpdateMode.OnPropertyChanged))
        Dim pageControls As Control() = {Me.TextBox1, Me.TextBox2, Me.TextBox3, Me.TextBox4, Me.TextBox5, Me.TextBox6, Me.TextBox7, Me.TextBox8, Me.TextBox9, Me.TextBox10, Me.TextBox11, Me.TextBox12, Me.TextBox13, Me.TextBox14, Me.TextBox15, Me.TextBox16, Me.TextBox17, Me.TextBox18, Me.TextBox19, Me.ComboBox1, Me.CheckBox1, Me.Label21, Me.Button1, Me.Button3}
        For i As Integer = 0 To pageControls.Length - 1
            pageControls(i).SetBounds(8 + (i Mod 2) * 300, 8 + (i \ 2) * 36, 290, 32)
            Me.TabPage1.Controls.Add(pageControls(i))
        Next
        Me.TabControl1.TabPages.Add(Me.TabPage1)
        Me.StatusStrip1.Items.Add(Me.StatusBar1)
        AddHandler Me.Button1.Click, AddressOf Button1_Click
        Me.ClientSize = New Size(640, 500)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "Form1"
        Me.Text = "Form1"
    End Sub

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
                ' Dispose may run twice (Application.Exit); the link is gone after the first.
                tcpConnect = False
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
