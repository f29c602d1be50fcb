' Stand-in for AutoCAD's .NET API, namespaces Autodesk.AutoCAD.Windows (palette sets) and Autodesk.AutoCAD.Internal
' (focus): written for this project from its callers. A palette set is an ordinary window: its palettes as tabs,
' below them a read-only command-line box showing what the active document's Editor writes. Nothing is drawn.
Namespace Autodesk.AutoCAD.Windows

    Public Class Palette
        Friend ReadOnly pControl As Control

        Friend Sub New(name As String, control As Control)
            Me.Name = name
            pControl = control
        End Sub

        Public Property Name As String
    End Class

    Public Class PaletteSet
        Private Const CommandLineHeight As Integer = 120
        Private ReadOnly pPalettes As New List(Of Palette)
        Private pSize As New Size(300, 500)
        Private pForm As Form
        Private pTabs As TabControl
        Friend Shared pCommandLine As TextBox ' the command-line box shown last, for Utils.SetFocusToDwgView

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property Name As String

        Public Function Add(name As String, control As Control) As Palette
            Dim pal As New Palette(name, control)
            pPalettes.Add(pal)
            If pForm IsNot Nothing Then AddPage(pal)
            Return pal
        End Function

        ''' <summary>The size of the palette area; the window adds the command line below it.</summary>
        Public Property Size As Size
            Get
                Return pSize
            End Get
            Set(value As Size)
                pSize = value
                If pForm IsNot Nothing Then pForm.ClientSize = New Size(value.Width, value.Height + CommandLineHeight)
            End Set
        End Property

        ''' <summary>True shows the window without waiting for it (the host's message loop runs it).</summary>
        Public Property Visible As Boolean
            Get
                Return pForm IsNot Nothing AndAlso pForm.Visible
            End Get
            Set(value As Boolean)
                If value Then
                    If pForm Is Nothing Then BuildForm()
                    pForm.Show()
                    pForm.Activate()
                ElseIf pForm IsNot Nothing Then
                    pForm.Hide()
                End If
            End Set
        End Property

        Private Sub BuildForm()
            Dim editor As EditorInput.Editor = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            Dim box As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical,
                .Dock = DockStyle.Bottom, .Height = CommandLineHeight, .Font = New Font(FontFamily.GenericMonospace, 9.0F),
                .Text = ForTextBox(editor.pLog.ToString())}
            pTabs = New TabControl With {.Dock = DockStyle.Fill}
            pForm = New Form With {.Text = Name, .ClientSize = New Size(pSize.Width, pSize.Height + CommandLineHeight)}
            pForm.Controls.Add(pTabs) ' added first, docked last: it fills what the command line leaves
            pForm.Controls.Add(box)
            For Each pal As Palette In pPalettes
                AddPage(pal)
            Next
            Dim echo As Action(Of String) = Sub(text) box.AppendText(ForTextBox(text))
            AddHandler editor.Written, echo
            AddHandler pForm.FormClosed, Sub()
                                             RemoveHandler editor.Written, echo
                                             If pCommandLine Is box Then pCommandLine = Nothing
                                             pForm = Nothing
                                         End Sub
            pCommandLine = box
        End Sub

        Private Sub AddPage(pal As Palette)
            Dim page As New TabPage(pal.Name)
            pal.pControl.Dock = DockStyle.Fill
            page.Controls.Add(pal.pControl)
            pTabs.TabPages.Add(page)
        End Sub

        Private Shared Function ForTextBox(text As String) As String
            Return text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Internal

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>Activates the command-line box of the palette window; without a window there is nothing to do.</summary>
        Public Shared Sub SetFocusToDwgView()
            Dim box As TextBox = Windows.PaletteSet.pCommandLine
            If box Is Nothing OrElse box.IsDisposed Then Return
            box.FindForm().Activate()
            box.Focus()
        End Sub
    End Class

End Namespace
