''' <summary>
''' Shows line diffs between texts as HTML in the browser of an embedded ctlDiff, with an
''' owner-drawn combo box choosing which pair is shown. In OrigEditParse mode the strings TxtOrig,
''' TxtEdit and TxtParse are diffed pairwise up front. In NWay mode each pair of labelled texts
''' becomes a combo item, and its diff is computed on first display and then cached. Diff is the
''' entry point and runs whenever the control becomes visible; it prepares the diffs, then
''' RefreshDiff renders the selected pair. Each text keeps one colour, used both for its combo item
''' gradient and for its side of the rendered diff.
''' </summary>
Public Class ctlView3Diff
    Inherits System.Windows.Forms.UserControl

#Region " Public "
    ''' <summary>
    ''' OrigEditParse diffs TxtOrig, TxtEdit and TxtParse; the other value, NWay, diffs the Texts
    ''' array and names each text from Labels.
    ''' </summary>
    Public Mode As com.sap.bi.et.common.BExDiffViewer.ctlView3Diff.EnumDiffMode = com.sap.bi.et.common.BExDiffViewer.ctlView3Diff.EnumDiffMode.OrigEditParse
    Public Texts() As String
    ''' <summary>
    ''' Optional names for Texts by position; FillLabels pads the array to Texts.Length and names
    ''' missing or empty entries Text_&lt;index&gt;.
    ''' </summary>
    Public Labels() As String
    Public TxtOrig As String
    Public TxtEdit As String
    Public TxtParse As String
    ''' <summary>
    ''' Results of the last Diff in OrigEditParse mode; DiffEdit2Parse being Nothing tells
    ''' RefreshDiff3Way that Diff has not run yet.
    ''' </summary>
    Public DiffEdit2Parse As com.sap.bi.et.BExDiff.BExDiffCollapsed
    Public DiffEdit2Orig As com.sap.bi.et.BExDiff.BExDiffCollapsed
    Public DiffOrig2Parse As com.sap.bi.et.BExDiff.BExDiffCollapsed
#End Region 'Public

#Region " Private "
    ''' <summary>
    ''' While True, SelectedIndexChanged does not re-render. It starts True, so selection changes
    ''' are ignored until a refresh has assigned a default item and cleared the flag.
    ''' </summary>
    Private mForced As Boolean = True
    ''' <summary>
    ''' For NWay combo item k, mIndex1(k) and mIndex2(k) hold the Texts positions of its two sides,
    ''' and mDiffObjects(k) caches its diff.
    ''' </summary>
    Private mIndex1() As Integer
    Private mDiffObjects() As com.sap.bi.et.BExDiff.BExDiffCollapsed
    Private mIndex2() As Integer
    ''' <summary>
    ''' Combo positions the three-way code switches on; by value the item order is 0 Edit2Parse, 1
    ''' Edit2Orig, 2 Orig2Parse.
    ''' </summary>
    Private Enum cmbDiffIndexes
        Edit2Parse = 0
        Orig2Parse = 2
        Edit2Orig = 1
    End Enum
    ''' <summary>
    ''' Palette cycled by CFromIndex, one colour per text position; the first three equal the
    ''' three-way colours for Edit, Orig and Parse.
    ''' </summary>
    Private CList() As Color = {Color.Moccasin, Color.PaleTurquoise, Color.PaleGreen, _
        Color.LightBlue, Color.Lavender, Color.Olive, Color.Orange, _
        Color.LightPink, Color.Yellow, Color.YellowGreen, _
    Color.Magenta, Color.Maroon, Color.MediumAquamarine}
#End Region 'Private

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Construction "
    Private Sub ctlView3Diff_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
#End Region 'Construction
    ''' <summary>
    ''' Recomputes on every show: the three-way diffs are rebuilt, and in NWay mode the combo items
    ''' and diff cache are reset.
    ''' </summary>
    Private Sub ctlView3Diff_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            Me.Diff()
        End If
    End Sub

#Region " QueryTypes "
    Public Enum EnumDiffMode
        OrigEditParse
        NWay
    End Enum
#End Region 'QueryTypes

#Region " Diff "
    ''' <summary>
    ''' In three-way mode each MatchLineStrings call takes the left side first, matching the colour
    ''' order used when rendering. In NWay mode nothing is diffed here; FillLabels clears the combo,
    ''' which drops the selection, so RefreshDiff falls back to the first pair.
    ''' </summary>
    Public Sub Diff()
        Select Case Me.Mode
            Case EnumDiffMode.OrigEditParse
                Me.DiffEdit2Parse = New com.sap.bi.et.BExDiff.BExDiffCollapsed
                Me.DiffEdit2Parse.MatchLineStrings(Me.TxtEdit, Me.TxtParse)

                Me.DiffOrig2Parse = New com.sap.bi.et.BExDiff.BExDiffCollapsed
                Me.DiffOrig2Parse.MatchLineStrings(Me.TxtOrig, Me.TxtParse)

                Me.DiffEdit2Orig = New com.sap.bi.et.BExDiff.BExDiffCollapsed
                Me.DiffEdit2Orig.MatchLineStrings(Me.TxtEdit, Me.TxtOrig)
            Case Else
                Me.FillLabels()
        End Select
        Me.RefreshDiff()
    End Sub
    ''' <summary>
    ''' Re-renders so the new rbtDelta.Checked value passed to Mismatches2HTMLBelow takes effect.
    ''' </summary>
    Private Sub rbtDelta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtDelta.CheckedChanged
        Me.RefreshDiff()
    End Sub
    Private Sub rbtAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAll.CheckedChanged
    End Sub
    Private Sub RefreshDiff()
        Select Case Me.Mode
            Case EnumDiffMode.NWay
                Me.RefreshDiffNWay()
            Case Else
                Me.RefreshDiff3Way()
        End Select
    End Sub
    Private Sub RefreshDiffNWay()
        Dim strW As New System.IO.StringWriter
        ' With fewer than two texts there is no pair, so nothing is rendered and the browser keeps
        ' its current page.
        If Me.Texts Is Nothing OrElse Me.Texts.Length < 2 Then
            Exit Sub
        End If
        ' Labels are rebuilt when absent or when there are more labels than texts; this also
        ' rebuilds the pair arrays and empties the cache.
        If Me.Labels Is Nothing OrElse Me.Texts.Length < Me.Labels.Length Then
            Me.FillLabels()
        End If
        ' With no selection, item 0 (texts 0 and 1) is chosen; mForced stops the resulting
        ' SelectedIndexChanged from re-entering RefreshDiff.
        If Me.cmbDiff.SelectedIndex = -1 Then
            Me.mForced = True
            Me.cmbDiff.SelectedIndex = 0
            Me.mForced = False
        End If
        Dim cur As Integer = Me.cmbDiff.SelectedIndex
        ' A pair's diff is computed only on first display and reused until FillLabels empties the
        ' cache.
        If Me.mDiffObjects(cur) Is Nothing Then
            Me.mDiffObjects(cur) = New com.sap.bi.et.BExDiff.BExDiffCollapsed
            Me.mDiffObjects(cur).MatchLineStrings(Me.Texts(Me.mIndex1(cur)), Me.Texts(Me.mIndex2(cur)))
        End If
        ' Each side is coloured from its text position through CFromIndex, the same colours as the
        ' combo item's gradient.
        Me.mDiffObjects(cur).Mismatches2HTMLBelow(strW, Me.rbtDelta.Checked, Me.CFromIndex(Me.mIndex1(cur)).Name, Me.CFromIndex(Me.mIndex2(cur)).Name)
        Dim myTextDoc As New com.sap.bi.et.common.BExXMLServices.BExTextDoc(strW)
        Me.ctlDiff.BExBrowserInplace1.Navigate(myTextDoc.AsLocalURL, False)
    End Sub
    ''' <summary>
    ''' Item k of cmbDiff must stay aligned with slot k of mIndex1, mIndex2 and mDiffObjects.
    ''' </summary>
    Private Sub FillLabels()
        Me.cmbDiff.Items.Clear()
        If Me.Texts Is Nothing OrElse Me.Texts.Length = 0 Then
            Exit Sub
        End If
        If Me.Labels Is Nothing Then
            Me.Labels = CType(System.Array.CreateInstance(GetType(String), Me.Texts.Length), String())
        End If
        Dim labels_old() As String = Me.Labels
        ' Growing keeps existing names by copying them into a new array of Texts.Length.
        If Me.Labels.Length < Me.Texts.Length Then
            Me.Labels = CType(System.Array.CreateInstance(GetType(String), Me.Texts.Length), String())
            System.Array.Copy(labels_old, Me.Labels, labels_old.Length)
        End If
        Dim LastLabel As Integer = Me.Labels.Length - 1
        Dim i As Integer
        For i = 0 To LastLabel
            If Me.Labels(i) Is Nothing OrElse Me.Labels(i) = String.Empty Then
                Me.Labels(i) = "Text_" & i.ToString
            End If
        Next i

        ' Sized n*n, although only n*(n-1)/2 slots are filled; with 3 labels there are 9 slots and
        ' 3 items.
        ReDim Me.mIndex1(Me.Labels.Length * Me.Labels.Length - 1)
        ReDim Me.mIndex2(Me.Labels.Length * Me.Labels.Length - 1)
        ReDim Me.mDiffObjects(Me.Labels.Length * Me.Labels.Length - 1)
        ' Pairs run with i below j, so labels A, B, C give A <> B (0,1), A <> C (0,2), then B <> C
        ' (1,2).
        For i = 0 To LastLabel - 1
            For j As Integer = i + 1 To LastLabel
                Me.cmbDiff.Items.Add(Me.Labels(i) & " <> " & Me.Labels(j))
                Me.mIndex1(Me.cmbDiff.Items.Count - 1) = i
                Me.mIndex2(Me.cmbDiff.Items.Count - 1) = j
                Me.mDiffObjects(Me.cmbDiff.Items.Count - 1) = Nothing
            Next
        Next

    End Sub
    Private Sub RefreshDiff3Way()
        If Me.DiffEdit2Parse Is Nothing Then
            Exit Sub
        End If
        Dim strW As New System.IO.StringWriter
        ' The default is Orig2Parse (item 2), set under mForced so no nested refresh fires.
        If Me.cmbDiff.SelectedIndex = -1 Then
            Me.mForced = True
            Me.cmbDiff.SelectedIndex = cmbDiffIndexes.Orig2Parse
            Me.mForced = False
        End If
        Select Case Me.cmbDiff.SelectedIndex
            Case cmbDiffIndexes.Edit2Parse
                ' Colours per side: Edit Moccasin, Orig PaleTurquoise, Parse PaleGreen, the same
                ' pairs cmbDiff_Draw3Way uses for its gradients.
                Me.DiffEdit2Parse.Mismatches2HTMLBelow(strW, Me.rbtDelta.Checked, Color.Moccasin.Name, Color.PaleGreen.Name)
            Case cmbDiffIndexes.Orig2Parse
                Me.DiffOrig2Parse.Mismatches2HTMLBelow(strW, Me.rbtDelta.Checked, Color.PaleTurquoise.Name, Color.PaleGreen.Name)
            Case cmbDiffIndexes.Edit2Orig
                Me.DiffEdit2Orig.Mismatches2HTMLBelow(strW, Me.rbtDelta.Checked, Color.Moccasin.Name, Color.PaleTurquoise.Name)
        End Select
        Dim myTextDoc As New com.sap.bi.et.common.BExXMLServices.BExTextDoc(strW)
        Me.ctlDiff.BExBrowserInplace1.Navigate(myTextDoc.AsLocalURL, False)
    End Sub

    Private Sub cmbDiff_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDiff.SelectedIndexChanged
        If Not Me.mForced Then
            Me.RefreshDiff()
        End If
    End Sub
    ''' <summary>
    ''' Double-click steps to the next item and wraps to the first after the last (three-way: 0,
    ''' 1, 2, then back to 0).
    ''' </summary>
    Private Sub cmbDiff_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDiff.DoubleClick
        ' Assigning SelectedIndex fires SelectedIndexChanged, which re-renders unless mForced is
        ' set; item 0 is also the first pair in NWay mode.
        If Me.cmbDiff.SelectedIndex = Me.cmbDiff.Items.Count - 1 Then
            Me.cmbDiff.SelectedIndex = cmbDiffIndexes.Edit2Parse
        Else
            Me.cmbDiff.SelectedIndex += 1
        End If
    End Sub
    Private Sub cmbDiff_Draw(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cmbDiff.DrawItem
        Select Case Me.Mode
            Case EnumDiffMode.NWay
                Me.cmbDiff_DrawNWay(e)
            Case Else
                Me.cmbDiff_Draw3Way(e)
        End Select

    End Sub
    Private Sub cmbDiff_Draw3Way(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' A valid e.Index draws that list item; otherwise the closed box is drawn from the current
        ' selection. Gradients run left to right from the first side's colour to the second's.
        If e.Index >= 0 And e.Index < Me.cmbDiff.Items.Count Then
            Dim aText As String = CStr(Me.cmbDiff.Items.Item(e.Index))
            Select Case e.Index
                Case cmbDiffIndexes.Edit2Orig
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.Moccasin, Color.PaleTurquoise, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                Case cmbDiffIndexes.Edit2Parse
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.Moccasin, Color.PaleGreen, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                Case cmbDiffIndexes.Orig2Parse
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.PaleTurquoise, Color.PaleGreen, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End Select
            Me.DrawStringCentered(e, aText)
        Else
            Select Case Me.cmbDiff.SelectedIndex
                Case cmbDiffIndexes.Edit2Orig
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.Moccasin, Color.PaleTurquoise, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                Case cmbDiffIndexes.Edit2Parse
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.Moccasin, Color.PaleGreen, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                Case cmbDiffIndexes.Orig2Parse
                    e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Color.PaleTurquoise, Color.PaleGreen, 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End Select
            Me.DrawStringCentered(e, Me.cmbDiff.SelectedText)

        End If
    End Sub
    Private Sub cmbDiff_DrawNWay(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        If e.Index >= 0 And e.Index < Me.cmbDiff.Items.Count Then
            Dim aText As String = CStr(Me.cmbDiff.Items.Item(e.Index))
            e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Me.CFromIndex(Me.mIndex1(e.Index)), Me.CFromIndex(Me.mIndex2(e.Index)), 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))

            Me.DrawStringCentered(e, aText)
        ElseIf Me.cmbDiff.SelectedIndex >= 0 Then
            e.Graphics.FillRectangle(New System.Drawing.Drawing2D.LinearGradientBrush(e.Bounds, Me.CFromIndex(Me.mIndex1(Me.cmbDiff.SelectedIndex)), Me.CFromIndex(Me.mIndex2(Me.cmbDiff.SelectedIndex)), 0), New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            Me.DrawStringCentered(e, Me.cmbDiff.SelectedText)

        End If
    End Sub
    ''' <summary>
    ''' Wraps past the palette end; with 13 colours, text 14 gets 14 Mod 13 = 1, PaleTurquoise.
    ''' </summary>
    Private Function CFromIndex(ByVal inr As Integer) As Color
        Return Me.CList(inr Mod Me.CList.Length)
    End Function
    Private Sub DrawStringCentered( _
        ByVal e As System.Windows.Forms.DrawItemEventArgs, _
        ByVal str As String)
        ' Centres the string, but clamps it to the left edge when it is wider: X 0, width 100,
        ' text 140 gives 50 - 70 = -20, so it is drawn at 0.
        Dim xText As Integer = e.Bounds.X + e.Bounds.Width \ 2
        xText -= CInt(e.Graphics.MeasureString(str, e.Font).Width) \ 2
        If xText < e.Bounds.X Then
            xText = e.Bounds.X
        End If
        e.Graphics.DrawString(str, e.Font, System.Drawing.Brushes.Black, New PointF(xText, e.Bounds.Y))
    End Sub
#End Region 'Diff

End Class
