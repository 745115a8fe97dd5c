' Stand-in for WMI (a host service that this machine lacks): the part of System.Management that the
' client calls. It answers from a text file (env WMI_DATA, else wmi.txt beside the program): each
' [query] section is one object of that query, with name=value lines; "String[]:a,b" and
' "UInt16[]:65,66" give arrays.
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO

Namespace System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly query As String

        Public Sub New(queryString As String)
            query = queryString
        End Sub

        Public Sub New(scope As String, queryString As String)
            query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim dataPath As String = Environment.GetEnvironmentVariable("WMI_DATA")
            If String.IsNullOrEmpty(dataPath) Then dataPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "wmi.txt")
            Dim found As New List(Of ManagementObject)
            Dim current As ManagementObject = Nothing
            For Each line As String In File.ReadAllLines(dataPath)
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    current = Nothing
                    If line.Substring(1, line.Length - 2) = query Then
                        current = New ManagementObject()
                        found.Add(current)
                    End If
                ElseIf current IsNot Nothing AndAlso line.Contains("=") Then
                    Dim name As String = line.Substring(0, line.IndexOf("="c))
                    current.values(name) = ParseValue(line.Substring(name.Length + 1))
                End If
            Next
            Return New ManagementObjectCollection(found)
        End Function

        Private Shared Function ParseValue(text As String) As Object
            If text.StartsWith("String[]:") Then Return text.Substring(9).Split(","c)
            If text.StartsWith("UInt16[]:") Then Return Array.ConvertAll(text.Substring(9).Split(","c), Function(s) UShort.Parse(s))
            Return text
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly objects As List(Of ManagementObject)

        Friend Sub New(found As List(Of ManagementObject))
            objects = found
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return objects.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ManagementObject
            Get
                Return objects(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return objects.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly values As New Dictionary(Of String, Object)

        ''' <summary>A name the object lacks throws, as WMI does.</summary>
        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return values(name)
            End Get
        End Property
    End Class
End Namespace
