Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test bodies on one long-lived UI thread (Windows Forms under Xvfb), answers the dialogs the
''' plug-in opens meanwhile, and gives each test fresh settings and a fresh drawing.
''' </summary>
Public Module TestUI

    Private pInvoker As Control = Nothing
    Private pDepth As Integer = 0
    Private ReadOnly TestWindow As New Object

    Public Sub OnUI(ByVal body As Action)
        If pInvoker Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    pInvoker = New Control
                                    pInvoker.CreateControl()
                                    Dim h As IntPtr = pInvoker.Handle
                                    ready.Set()
                                    Application.Run()
                                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            ready.WaitOne()
        End If
        Dim failure As Exception = Nothing
        pInvoker.Invoke(New MethodInvoker(Sub()
                                              Try
                                                  Dialogs(body)
                                              Catch ex As Exception
                                                  failure = ex
                                              End Try
                                          End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Runs the action; every window that opens meanwhile (message boxes, the message list, the
    ''' plug-in's dialogs) is handed to answer, or closed when answer is Nothing or returns False.
    ''' Returns the texts of those windows. The innermost call answers; OnUI's own call closes the
    ''' windows a test did not wait for.
    ''' </summary>
    Public Function Dialogs(ByVal action As Action, Optional ByVal answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        pDepth += 1
        Dim myDepth As Integer = pDepth
        Dim handle = Sub()
                         If myDepth <> pDepth Then Return
                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                             If Not known.Contains(f) AndAlso f.Visible AndAlso f.Tag IsNot TestWindow Then
                                 known.Add(f)
                                 seen.Add(WindowText(f))
                                 If answer Is Nothing OrElse Not answer(f) Then f.Close()
                             End If
                         Next
                     End Sub
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub() handle()
        tmr.Start()
        Try
            action()
            Application.DoEvents()
            handle()
        Finally
            tmr.Stop()
            tmr.Dispose()
            pDepth -= 1
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' The caption and every text of a window, a message box's message included.
    ''' </summary>
    Public Function WindowText(ByVal f As Control) As String
        Dim s As String = f.Text
        Dim msgField = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If msgField IsNot Nothing Then s &= " " & CStr(msgField.GetValue(f))
        For Each c As Control In f.Controls
            s &= " " & WindowText(c)
        Next
        If TypeOf f Is TreeView Then
            For Each n As TreeNode In DirectCast(f, TreeView).Nodes
                s &= " " & NodeText(n)
            Next
        End If
        Return s
    End Function

    Private Function NodeText(ByVal n As TreeNode) As String
        Dim s As String = n.Text
        For Each c As TreeNode In n.Nodes
            s &= " " & NodeText(c)
        Next
        Return s
    End Function

    ''' <summary>
    ''' A palette on a shown form, so its Load runs and its buttons can be clicked.
    ''' </summary>
    Public Function OpenPalette() As UC_ValisMain
        Dim frm As New Form With {.Size = New Drawing.Size(520, 920), .Tag = TestWindow}
        Dim uc As New UC_ValisMain With {.Dock = DockStyle.Fill}
        frm.Controls.Add(uc)
        frm.Show()
        Return uc
    End Function

    Public Sub ClosePalette(ByVal uc As UC_ValisMain)
        uc.FindForm.Close()
    End Sub

    ''' <summary>
    ''' Raises a control's event the way the control itself does, through its protected OnXxx method.
    ''' </summary>
    Public Sub Raise(ByVal ctl As Object, ByVal onMethod As String, ByVal e As EventArgs)
        ctl.GetType.GetMethod(onMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {e})
    End Sub

    Public Function Node(ByVal uc As UC_ValisMain, ByVal root As String, ByVal text As String) As TreeNode
        Return uc.TREE_02_ObjectTypes.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = root).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
    End Function

    Public Function Drawing() As Autodesk.AutoCAD.DatabaseServices.Database
        Return Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>
    ''' Default settings and a new empty drawing, as after a fresh start.
    ''' </summary>
    Public Sub FreshStart()
        Dim settings As TORTERIO.My.MySettings = TORTERIO.My.MySettings.Default
        For Each p As Configuration.SettingsProperty In settings.Properties
            settings(p.Name) = ComponentModel.TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(CStr(p.DefaultValue))
        Next
        settings.Save()
        Dim docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        docs.MdiActiveDocument = docs.Add("")
    End Sub

End Module
