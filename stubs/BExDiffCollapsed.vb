' Stand-in for BExDiffCollapsed of an outside diff library that can't be had: the line matching is
' DiffPlex's line differ, the HTML page is written here.
Namespace Global.com.sap.bi.et.BExDiff
    Public Class BExDiffCollapsed
        Private mResult As DiffPlex.Model.DiffResult

        Public Sub MatchLineStrings(ByVal text1 As String, ByVal text2 As String)
            mResult = DiffPlex.Differ.Instance.CreateLineDiffs(If(text1, ""), If(text2, ""), False)
        End Sub

        ''' <summary>
        ''' Writes the last match as one HTML page: shared lines plain (left out when deltaOnly), each
        ''' run of differing lines as the first text's lines on colour1 above the second's on colour2.
        ''' </summary>
        Public Sub Mismatches2HTMLBelow(ByVal writer As System.IO.TextWriter, ByVal deltaOnly As Boolean, ByVal colour1 As String, ByVal colour2 As String)
            writer.WriteLine("<html><head><meta charset=""utf-8""><style>div{white-space:pre;font-family:monospace}")
            writer.WriteLine(".text1{background-color:" & colour1 & "} .text2{background-color:" & colour2 & "}</style></head><body>")
            Dim a As Integer = 0
            For Each block As DiffPlex.Model.DiffBlock In mResult.DiffBlocks
                If Not deltaOnly Then
                    WriteLines(writer, "", mResult.PiecesOld, a, block.DeleteStartA - a)
                End If
                WriteLines(writer, "text1", mResult.PiecesOld, block.DeleteStartA, block.DeleteCountA)
                WriteLines(writer, "text2", mResult.PiecesNew, block.InsertStartB, block.InsertCountB)
                a = block.DeleteStartA + block.DeleteCountA
            Next
            If Not deltaOnly Then
                WriteLines(writer, "", mResult.PiecesOld, a, mResult.PiecesOld.Count - a)
            End If
            writer.WriteLine("</body></html>")
        End Sub

        ''' <summary>
        ''' Writes count lines from start, each in a div of the given class.
        ''' </summary>
        Private Sub WriteLines(ByVal writer As System.IO.TextWriter, ByVal cssClass As String, ByVal lines As IList(Of String), ByVal start As Integer, ByVal count As Integer)
            For i As Integer = start To start + count - 1
                writer.WriteLine("<div class=""" & cssClass & """>" & System.Net.WebUtility.HtmlEncode(lines(i)) & "</div>")
            Next
        End Sub
    End Class
End Namespace
