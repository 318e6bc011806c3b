' Stand-in for BExTextDoc of an outside XML services library that can't be had: gives a rendered page
' a local URL, a new .htm file in the temp folder.
Namespace Global.com.sap.bi.et.common.BExXMLServices
    Public Class BExTextDoc
        Private mText As String

        Public Sub New(ByVal writer As System.IO.StringWriter)
            mText = writer.ToString()
        End Sub

        Public ReadOnly Property AsLocalURL() As String
            Get
                Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.Guid.NewGuid().ToString() & ".htm")
                System.IO.File.WriteAllText(path, mText)
                Return New System.Uri(path).AbsoluteUri
            End Get
        End Property
    End Class
End Namespace
