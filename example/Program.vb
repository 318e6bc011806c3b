' The library's example: shows frmDiff on the text files named on the command line, as a calling
' program does, and prints the DialogResult. Three files are Original, Edited and Parsed; -n and any
' number of files give an N-way diff labelled with the file names.
Module Program
    <System.STAThread()>
    Sub Main(ByVal args() As String)
        Dim frm As New com.sap.bi.et.common.BExDiffViewer.frmDiff
        If args.Length > 0 AndAlso args(0) = "-n" Then
            Dim files() As String = args.Skip(1).ToArray()
            frm.Diff(files.Select(Function(f) System.IO.File.ReadAllText(f)).ToArray(), files)
        Else
            frm.TextOrig = System.IO.File.ReadAllText(args(0))
            frm.TextEdit = System.IO.File.ReadAllText(args(1))
            frm.TextParse = System.IO.File.ReadAllText(args(2))
        End If
        System.Console.WriteLine(frm.ShowDialog().ToString())
    End Sub
End Module
