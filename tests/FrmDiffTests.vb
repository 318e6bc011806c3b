Imports System.Drawing
Imports System.Windows.Forms
Imports com.sap.bi.et.common.BExDiffViewer
Imports Xunit

' Each test drives frmDiff as a calling program does and reads what a user sees: the page in the
' browser control, the pair list and the dialog's result.
Public Class FrmDiffTests
    ''' <summary>
    ''' Every text has two lines and all of them share the first, "same", so each pair's diff is one
    ''' shared line and then a one-line run of differing lines, which is what the assertions below
    ''' look for.
    ''' </summary>
    Private Const Orig As String = "same" & vbLf & "orig" & vbLf
    Private Const Edit As String = "same" & vbLf & "edit" & vbLf
    Private Const Parse As String = "same" & vbLf & "parse" & vbLf

    ''' <summary>
    ''' Fills the three text properties that give the three-text view, without showing the form, so
    ''' each test chooses Show or ShowDialog itself.
    ''' </summary>
    Private Shared Function ThreeWay() As frmDiff
        Dim frm As New frmDiff
        frm.TextOrig = Orig
        frm.TextEdit = Edit
        frm.TextParse = Parse
        Return frm
    End Function

    ''' <summary>
    ''' Show returns at once, without a modal loop; DoEvents pumps the pending messages so the
    ''' form's load and first drawing have run before a test reads the page.
    ''' </summary>
    Private Shared Function Shown(ByVal frm As frmDiff) As frmDiff
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' The True argument makes Find search nested containers too; the (0) index throws when no
    ''' control has that name, which fails the test.
    ''' </summary>
    Private Shared Function Find(ByVal frm As Form, ByVal name As String) As Control
        Return frm.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' The page a test reads is the Text of the control named BExBrowserInplace1.
    ''' </summary>
    Private Shared Function Page(ByVal frm As Form) As String
        Return Find(frm, "BExBrowserInplace1").Text
    End Function

    Private Shared Function List(ByVal frm As Form) As ComboBox
        Return CType(Find(frm, "cmbDiff"), ComboBox)
    End Function

    ''' <summary>
    ''' The page shows the pair's two colours and the first text's line above the second's.
    ''' </summary>
    Private Shared Sub AssertShowsPair(ByVal frm As Form, ByVal colour1 As String, ByVal colour2 As String, ByVal line1 As String, ByVal line2 As String)
        ' The style line names the pair's two colours in order; the next assertion expects the
        ' first text's line directly followed by the second's on the next line.
        Assert.Contains(".text1{background-color:" & colour1 & "} .text2{background-color:" & colour2 & "}", Page(frm))
        Assert.Contains("<div class=""text1"">" & line1 & "</div>" & vbLf & "<div class=""text2"">" & line2 & "</div>", Page(frm))
    End Sub

    ''' <summary>
    ''' Invokes a non-public instance handler such as OnDoubleClick or OnDrawItem by reflection, so
    ''' the control reacts as if a user had caused the event.
    ''' </summary>
    Private Shared Sub Raise(ByVal ctl As Control, ByVal method As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {e})
    End Sub

    <Fact>
    Public Sub ThreeWayShowsOriginalAgainstParsedFirst()
        Using frm As frmDiff = Shown(ThreeWay())
            ' Of the three pairs listed for three texts, index 2 is the one asserted here as
            ' original against parsed.
            Assert.Equal(2, List(frm).SelectedIndex)
            AssertShowsPair(frm, "PaleTurquoise", "PaleGreen", "orig", "parse")
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAPairShowsItsDiff()
        Using frm As frmDiff = Shown(ThreeWay())
            ' Setting SelectedIndex in code must be enough to redraw the page for the new pair.
            List(frm).SelectedIndex = 1
            AssertShowsPair(frm, "Moccasin", "PaleTurquoise", "edit", "orig")
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickStepsThroughEveryItemAndWrapsInBothViews()
        Dim nWay As New frmDiff
        ' Nothing for the names, with four texts, gives a longer list than the three-text view.
        nWay.Diff({Orig, Edit, Parse, "four"}, Nothing)
        For Each frm As frmDiff In {ThreeWay(), nWay}
            Using Shown(frm)
                Dim count As Integer = List(frm).Items.Count
                Dim start As Integer = List(frm).SelectedIndex
                Dim seen As New List(Of Integer)
                ' The loop runs count + 1 times, so the last double-click goes past the end; with
                ' count 3 and start 2 the expected indices are 2, 0, 1, 2.
                For i As Integer = 0 To count
                    seen.Add(List(frm).SelectedIndex)
                    Raise(List(frm), "OnDoubleClick", EventArgs.Empty)
                Next
                Assert.Equal(Enumerable.Range(start, count + 1).Select(Function(i) i Mod count), seen)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub NWayListsEachPairAndDiffsTheChosenOne()
        Using frm As New frmDiff
            ' Two names for three texts, one of them empty: the list shows "A" where a name is
            ' given and Text_1, Text_2 for the empty and the missing one.
            frm.Diff({Orig, Edit, Parse}, {"A", ""})
            Shown(frm)
            Assert.Equal({"A <> Text_1", "A <> Text_2", "Text_1 <> Text_2"}, List(frm).Items.Cast(Of String)())
            Assert.Equal(0, List(frm).SelectedIndex)
            AssertShowsPair(frm, "Moccasin", "PaleTurquoise", "orig", "edit")
            List(frm).SelectedIndex = 2
            AssertShowsPair(frm, "PaleTurquoise", "PaleGreen", "edit", "parse")
        End Using
    End Sub

    <Fact>
    Public Sub DeltaDropsTheSharedLinesAndAllBringsThemBack()
        Using frm As frmDiff = Shown(ThreeWay())
            Assert.Contains(">same<", Page(frm))
            CType(Find(frm, "rbtDelta"), RadioButton).Checked = True
            Assert.DoesNotContain(">same<", Page(frm))
            Assert.Contains(">parse<", Page(frm))
            CType(Find(frm, "rbtAll"), RadioButton).Checked = True
            Assert.Contains(">same<", Page(frm))
        End Using
    End Sub

    ''' <summary>
    ''' The list paints an item, and the closed box (index -1) from the selection, from the first
    ''' text's colour to the second's; with more texts than colours, the list and the page wrap alike.
    ''' </summary>
    <Fact>
    Public Sub ListAndPageShareEachTextsColour()
        Dim nWay As New frmDiff
        nWay.Diff(Enumerable.Range(0, 14).Select(Function(i) "text " & i).ToArray(), Nothing)
        For Each frm As frmDiff In {ThreeWay(), nWay}
            Using Shown(frm)
                List(frm).SelectedIndex = List(frm).Items.Count - 1
                ' Splitting the page on vbLf makes entry 1 the style line with both colours.
                Dim colours As String = Page(frm).Split({vbLf}, StringSplitOptions.None)(1)
                ' Index -1 is the closed box, which paints the selected pair.
                For Each index As Integer In {-1, List(frm).SelectedIndex}
                    Using bmp As New Bitmap(100, 20), g As Graphics = Graphics.FromImage(bmp)
                        ' Draws into a 100 by 20 bitmap; the leftmost pixel must carry the first
                        ' text's colour and the rightmost the second's.
                        Raise(List(frm), "OnDrawItem", New DrawItemEventArgs(g, List(frm).Font, New Rectangle(0, 0, 100, 20), index, DrawItemState.None))
                        Assert.Equal(".text1{background-color:" & Named(bmp.GetPixel(0, 10)) & "} .text2{background-color:" & Named(bmp.GetPixel(99, 10)) & "}</style></head><body>", colours)
                    End Using
                Next
            End Using
        Next
    End Sub

    Private Shared Function Named(ByVal pixel As Color) As String
        ' Maps a pixel to the listed colour whose summed RGB distance is under 12, allowing for
        ' blending; when none is that close, First throws and the test fails.
        Return {Color.Moccasin, Color.PaleTurquoise, Color.PaleGreen, Color.MediumAquamarine}.First(Function(c) Math.Abs(CInt(c.R) - pixel.R) + Math.Abs(CInt(c.G) - pixel.G) + Math.Abs(CInt(c.B) - pixel.B) < 12).Name
    End Function

    <Fact>
    Public Sub AcceptAndRejectCloseTheDialogWithOKAndCancel()
        For Each button As String In {"Button1", "Button2"}
            Using frm As frmDiff = ThreeWay()
                ' ShowDialog blocks until the form closes, so the click is made from the Shown
                ' handler.
                AddHandler frm.Shown, Sub() CType(Find(frm, button), Button).PerformClick()
                Assert.Equal(If(button = "Button1", DialogResult.OK, DialogResult.Cancel), frm.ShowDialog())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub NWayWithNoPairShowsNothingAndDoesNotThrow()
        Dim thrown As Exception = Nothing
        ' An exception raised inside the message loop goes to Application.ThreadException instead
        ' of reaching the test, so the handler keeps it for the final assertion.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(s, e) thrown = e.Exception
        AddHandler Application.ThreadException, handler
        Try
            ' Neither no text nor a single text makes any pair.
            For Each texts As String() In {New String() {}, New String() {Orig}}
                Using frm As New frmDiff
                    frm.Diff(texts, Nothing)
                    Shown(frm).Refresh()
                    ' Dropping the list down makes it draw with no items.
                    List(frm).DroppedDown = True
                    Application.DoEvents()
                    Assert.Equal("", Page(frm))
                    Assert.Empty(List(frm).Items)
                End Using
            Next
        Finally
            ' Removed in Finally so that a failed assertion does not leave the handler attached
            ' for later tests.
            RemoveHandler Application.ThreadException, handler
        End Try
        Assert.Null(thrown)
    End Sub
End Class
