' Holds one monitor's WMI identity record, with ConvertToString turning WMI's zero-padded UShort
' character arrays into text.
Imports System.Text
Imports System.Management

Public Class MonitorID
    Public Property Active As Nullable(Of Boolean)

    Public Property InstanceName As String

    Public Property ManufacturerName As String

    Public Property ProductCodeID As String

    Public Property SerialNumberID As String

    Public Property UserFriendlyName As String

    Public Property WeekOfManufacture As String

    Public Property YearOfManufacture As String

    Public Shared Function ConvertToString(mObject As Object) As String
        Dim str As String = String.Empty
        If mObject Is Nothing Then
            str = String.Empty
        Else
            ' Stops at the first zero, narrows each element to a byte and decodes as UTF-8, so
            ' {65, 66, 0, 67} gives "AB". An element above 255 makes Convert.ToByte throw
            ' OverflowException.
            str = Encoding.UTF8.GetString(CType(mObject, UShort()).TakeWhile(Function(ui) ui <> 0).[Select](Function(ui) Convert.ToByte(ui)).ToArray())
        End If
        Return str
    End Function
End Class
