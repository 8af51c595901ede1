' Exposes the assembly that contains this class, plus its simple name and version, as shared
' read-only properties that are looked up again on each access.
Option Explicit On
Option Strict On

Imports System.Reflection

Public Class AssInfo

#Region "Assembly helpers"
    Public Shared ReadOnly Property ThisAssembly() As Assembly
        Get
            ' Returns the assembly compiled with this class, even when the caller lives in another
            ' assembly.
            Return Assembly.GetExecutingAssembly
        End Get
    End Property
    Public Shared ReadOnly Property AssembyName() As String
        Get
            Return ThisAssembly.GetName.Name
        End Get
    End Property
    Public Shared ReadOnly Property AssemblyVersion() As System.Version
        Get
            Return ThisAssembly.GetName.Version
        End Get
    End Property
#End Region

End Class
