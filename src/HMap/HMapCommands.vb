Namespace HMap
''' <summary>
''' The command AutoCAD calls: it opens the palette set holding the Valis palette.
''' </summary>
Public Class HMapCommands

    Private Shared pPaletteSet As Autodesk.AutoCAD.Windows.PaletteSet = Nothing

    <Autodesk.AutoCAD.Runtime.CommandMethod("HMAPVALIS")> _
    Public Sub HMapValisShow()
        If pPaletteSet Is Nothing Then
            pPaletteSet = New Autodesk.AutoCAD.Windows.PaletteSet("HMap Valis")
            Dim UC As New UC_ValisMain
            pPaletteSet.Add("Valis", UC)
            pPaletteSet.Size = UC.Size
        End If
        pPaletteSet.Visible = True
    End Sub

End Class
End Namespace
