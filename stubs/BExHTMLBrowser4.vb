' Stand-in for the BExHTMLBrowser4 HTML browser control of an outside library: a browser is a renderer
' and is not rebuilt; this read-only text box shows the page's text as it stands.
Namespace Global.com.sap.bi.et.common.BExHTMLBrowser
    Public Class BExHTMLBrowser4
        Inherits System.Windows.Forms.TextBox

        Public Sub New()
            Me.Multiline = True
            Me.ReadOnly = True
            Me.ScrollBars = System.Windows.Forms.ScrollBars.Both
            Me.WordWrap = False
        End Sub

        ''' <summary>
        ''' Shows an empty page for about:blank, else the text of the local file that url names. The
        ''' flag is taken and not used.
        ''' </summary>
        Public Sub Navigate(ByVal url As String, ByVal flag As Boolean)
            If url = "about:blank" Then
                Me.Text = String.Empty
            Else
                Me.Text = System.IO.File.ReadAllText(New System.Uri(url).LocalPath)
            End If
        End Sub
    End Class
End Namespace
