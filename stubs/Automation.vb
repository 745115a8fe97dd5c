' Stand-in for PowerShell (a host program that this machine lacks): the members RunScript calls.
' There is no engine here, so a pipeline runs nothing and returns no output.
Imports System.Collections.ObjectModel

Namespace System.Management.Automation

    Public Class PSObject
    End Class
End Namespace

Namespace System.Management.Automation.Runspaces

    Public Class RunspaceFactory
        Public Shared Function CreateRunspace() As Runspace
            Return New Runspace()
        End Function
    End Class

    Public Class Runspace
        Public Sub Open()
        End Sub

        Public Function CreatePipeline() As Pipeline
            Return New Pipeline()
        End Function

        Public Sub Close()
        End Sub
    End Class

    Public Class Pipeline
        Public ReadOnly Property Commands As New CommandCollection()

        Public Function Invoke() As Collection(Of PSObject)
            Return New Collection(Of PSObject)()
        End Function
    End Class

    Public Class CommandCollection
        Inherits Collection(Of String)

        Public Sub AddScript(scriptContents As String)
            Add(scriptContents)
        End Sub
    End Class
End Namespace
