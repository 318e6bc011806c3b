' A form that forwards its properties and calls to an embedded ctlView3Diff control named ocxDiff.
' Setting any of the edit, original or parse texts first switches that control to OrigEditParse
' mode. The two-argument Diff switches it to NWay mode and loads texts and labels before
' comparing. Callers set inputs first, then call Diff.
Option Strict On

Public Class frmDiff

    Public Property Mode() As ctlView3Diff.EnumDiffMode
        Get
            Return ocxDiff.Mode
        End Get
        Set(ByVal value As ctlView3Diff.EnumDiffMode)
            ocxDiff.Mode = value
        End Set
    End Property

    Public Property Texts() As String()
        Get
            Return ocxDiff.Texts
        End Get
        Set(ByVal value As String())
            ocxDiff.Texts = value
        End Set
    End Property

    Public Property Labels() As String()
        Get
            Return ocxDiff.Labels
        End Get
        Set(ByVal value As String())
            ocxDiff.Labels = value
        End Set
    End Property

    Public Property TextEdit() As String
        Get
            Return ocxDiff.TxtEdit
        End Get
        Set(ByVal value As String)
            ' The mode is assigned through the Mode property before the text is stored, so setting
            ' any one of the three texts selects OrigEditParse mode.
            Mode = ctlView3Diff.EnumDiffMode.OrigEditParse
            ocxDiff.TxtEdit = value
        End Set
    End Property

    Public Property TextOrig() As String
        Get
            Return ocxDiff.TxtOrig
        End Get
        Set(ByVal value As String)
            Mode = ctlView3Diff.EnumDiffMode.OrigEditParse
            ocxDiff.TxtOrig = value
        End Set
    End Property

    Public Property TextParse() As String
        Get
            Return ocxDiff.TxtParse
        End Get
        Set(ByVal value As String)
            Mode = ctlView3Diff.EnumDiffMode.OrigEditParse
            ocxDiff.TxtParse = value
        End Set
    End Property

    Public Sub Diff()
        ' Compares using whatever mode and inputs were set earlier, without changing the mode.
        ocxDiff.Diff()
    End Sub

    Public Sub Diff(ByVal iTexts() As String, ByVal iLAbels() As String)
        ' Sets NWay mode, then the texts and labels, then runs the comparison straight away.
        Mode = ctlView3Diff.EnumDiffMode.NWay
        Texts = iTexts
        Labels = iLAbels
        ocxDiff.Diff()
    End Sub
End Class
