' A user control hosting an in-place browser that, on load, pauses briefly around navigating it to
' a blank page.
Imports System.Threading
Public Class CtlDiff
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub CtlDiff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Thread.Sleep(100)
        BExBrowserInplace1.Navigate("about:blank", False)
        Thread.Sleep(100)
    End Sub

End Class
