' Stand-in for AutoCAD's .NET API, namespace Autodesk.AutoCAD.ApplicationServices: written for this project from
' its callers. Documents live in memory only; the first one is made when it is first asked for.
Namespace Autodesk.AutoCAD.ApplicationServices

    Namespace Core
        Public NotInheritable Class Application
            Private Sub New()
            End Sub

            Public Shared ReadOnly Property DocumentManager As DocumentCollection = New DocumentCollection()
        End Class
    End Namespace

    Public Class DocumentCollection
        Private ReadOnly pDocs As New List(Of Document)
        Private pActive As Document

        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                If pActive Is Nothing Then Add("")
                Return pActive
            End Get
            Set(value As Document)
                pActive = value
            End Set
        End Property

        ''' <summary>A new empty drawing, made the active one; the template is not read (there is no DWG reader).</summary>
        Public Function Add(templateFileName As String) As Document
            Dim doc As New Document("Drawing" & (pDocs.Count + 1).ToString() & ".dwg")
            pDocs.Add(doc)
            pActive = doc
            Return doc
        End Function
    End Class

    Public Class Document
        Friend Sub New(name As String)
            Me.Name = name
            Database = New DatabaseServices.Database(True, False)
            Editor = New EditorInput.Editor(Me)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Database As DatabaseServices.Database
        Public ReadOnly Property Editor As EditorInput.Editor

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
    End Class

    ''' <summary>Nothing else runs in this process, so the lock only has to be disposable.</summary>
    Public Class DocumentLock
        Implements IDisposable

        Friend Sub New()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
