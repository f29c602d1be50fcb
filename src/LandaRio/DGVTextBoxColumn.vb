Namespace LandaRio
''' <summary>
''' A text column bound to one column of the grid's DataTable, for the table columns the grid did
''' not generate itself.
''' </summary>
Public Class DGVTextBoxColumn
    Inherits DataGridViewTextBoxColumn

    Public Sub New(ByVal SourceColumn As DataColumn)
        Me.Name = SourceColumn.ColumnName
        Me.DataPropertyName = SourceColumn.ColumnName
        Me.HeaderText = SourceColumn.Caption
        Me.ValueType = SourceColumn.DataType
    End Sub

End Class
End Namespace
