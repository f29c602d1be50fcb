' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.Runtime: written for this project from its callers.
Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>Marks a plug-in's command; the host (stubs/AcadHost) runs the method that carries it.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub

        Public ReadOnly Property GlobalName As String
    End Class

    Public Class RXClass
        Friend Sub New(dxfName As String, name As String)
            Me.DxfName = dxfName
            Me.Name = name
        End Sub

        Public ReadOnly Property DxfName As String
        Public ReadOnly Property Name As String
    End Class

    ''' <summary>Thrown by the stand-in where AutoCAD would throw; the message starts with AutoCAD's error name.</summary>
    Public Class Exception
        Inherits System.Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
