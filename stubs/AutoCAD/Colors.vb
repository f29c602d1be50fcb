' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.Colors: written for this project from its callers.
Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByAci = 195
    End Enum

    ''' <summary>An AutoCAD Color Index colour; ByLayer is index 256 and ByBlock index 0.</summary>
    Public NotInheritable Class Color
        Private Sub New(index As Short)
            ColorIndex = index
        End Sub

        Public ReadOnly Property ColorIndex As Short

        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            Select Case colorMethod
                Case ColorMethod.ByLayer : Return New Color(256)
                Case ColorMethod.ByBlock : Return New Color(0)
                Case Else : Return New Color(colorIndex)
            End Select
        End Function
    End Class

End Namespace
