Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Opens frmMain as the program does, with the given command line, and closes each message box
''' that it shows, keeping its text.
''' </summary>
Friend Class MainWindow
    Implements IDisposable

    Public ReadOnly Form As frmMain
    Public ReadOnly Messages As New List(Of String)
    Private WithEvents closer As New Timer With {.Interval = 50, .Enabled = True}

    Public Sub New(ParamArray commandLine As String())
        GetType(ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .SetValue(Global.quickPGE.My.MyProject.Application, New ReadOnlyCollection(Of String)(commandLine))
        Form = New frmMain()
        Form.Show()
        ' The viewer starts once the message loop runs, as it does in the program.
        Application.DoEvents()
    End Sub

    Private Sub closer_Tick(sender As Object, e As EventArgs) Handles closer.Tick
        For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Messages.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            box.Close()
        Next
    End Sub

    ''' <summary>Drops one file on the window.</summary>
    Public Sub Drop(fileName As String)
        Raise(Form, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {fileName}), 0, 0, 0, DragDropEffects.All, DragDropEffects.All))
    End Sub

    ''' <summary>Presses a key in the window.</summary>
    Public Sub Press(key As Keys)
        Raise(Form, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>Raises a control's event as the control itself does, through its On... method.</summary>
    Public Shared Sub Raise(target As Control, onEvent As String, args As EventArgs)
        GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>The full path of a photo in tests/photos.</summary>
    Public Shared Function Photo(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "photos", name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Dispose()
        Form.Dispose()
    End Sub
End Class
