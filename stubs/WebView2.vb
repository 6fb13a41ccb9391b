' Stand-in for the WebView2 browser control (Microsoft.Web.WebView2), compiled on builds outside
' Windows, where that engine cannot run. It shows the page it is given as read-only text. As the
' engine does, it starts only once the window's message loop runs, and cannot navigate before then.

Namespace Global.Microsoft.Web.WebView2.Core

    Public Class CoreWebView2InitializationCompletedEventArgs
        Inherits EventArgs

        Public ReadOnly Property IsSuccess As Boolean = True
    End Class
End Namespace

Namespace Global.Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Label
        Implements System.ComponentModel.ISupportInitialize

        Public Event CoreWebView2InitializationCompleted As EventHandler(Of Core.CoreWebView2InitializationCompletedEventArgs)

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Object
        Public Property DefaultBackgroundColor As Color
        Public Property ZoomFactor As Double

        Public Sub New()
            BorderStyle = BorderStyle.FixedSingle
            UseMnemonic = False
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private started As Boolean

        Public Async Function EnsureCoreWebView2Async(environment As Object) As Task
            Await Task.Yield()
            started = True
            RaiseEvent CoreWebView2InitializationCompleted(Me, New Core.CoreWebView2InitializationCompletedEventArgs())
        End Function

        Public Sub NavigateToString(htmlContent As String)
            If Not started Then Throw New InvalidOperationException("The viewer has not started yet.")
            Text = htmlContent
        End Sub
    End Class
End Namespace
