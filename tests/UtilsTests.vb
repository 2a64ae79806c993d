''' <summary>
''' Exercises clPELLARELUtils against the live registry and real shown controls: registry save, read
''' and delete, picture-button toggling, combo box autocomplete, the NullSafe conversions, and
''' restoring grid column widths from saved values. SaveReg with True writes under HKCU and with
''' False under HKLM, each at SOFTWARE\regpath\section, which TestKey mirrors for the "Tests"
''' section. xUnit builds a new instance per test, so the constructor wipes the keys these tests
''' write before each one, and no test depends on another's leftovers. The assembly-wide ban on
''' parallel runs keeps these tests from racing over the same keys. The Type and Grid helpers build
''' inputs the way a form's event handlers and grids would.
''' </summary>
Public Class UtilsTests

    Private Shared ReadOnly TestKey As String = "SOFTWARE\" & clPELLARELUtils.regpath & "\Tests"

    ' Each test starts without the keys the tests write.
    Public Sub New()
        ' Passing False to DeleteSubKeyTree skips a missing key instead of throwing, so a clean
        ' machine works too.
        Registry.CurrentUser.DeleteSubKeyTree(TestKey, False)
        Registry.LocalMachine.DeleteSubKeyTree(TestKey, False)
        ' Only the per-user tree is cleared here, because the column tests save with True.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\" & clPELLARELUtils.regpath & "\Columns98", False)
    End Sub

    <Fact>
    Public Sub SaveRegReadReg_PerUserAndMachineWide()
        clPELLARELUtils.SaveReg(True, "Tests", "Value", "user")
        ' The same section and value name is used in both scopes, so each scope must keep its own
        ' value.
        clPELLARELUtils.SaveReg(False, "Tests", "Value", "machine")

        Assert.Equal("user", clPELLARELUtils.ReadReg(True, "Tests", "Value"))
        Assert.Equal("machine", clPELLARELUtils.ReadReg(False, "Tests", "Value"))
        ' Run as root, machine-wide is HKLM.
        Assert.Equal("machine", Registry.LocalMachine.OpenSubKey(TestKey).GetValue("Value"))
    End Sub

    <Fact>
    Public Sub ReadReg_DefaultOnlyForMissingKeyOrValue()
        ' With no Tests key yet, the default comes back.
        Assert.Equal("def", clPELLARELUtils.ReadReg(True, "Tests", "Value", "def"))
        clPELLARELUtils.SaveReg(True, "Tests", "Empty", "")

        ' The key now exists but "Value" does not, and the default still applies.
        Assert.Equal("def", clPELLARELUtils.ReadReg(True, "Tests", "Value", "def"))
        ' A stored empty string counts as present, so it wins over the default.
        Assert.Equal("", clPELLARELUtils.ReadReg(True, "Tests", "Empty", "def"))
    End Sub

    <Fact>
    Public Sub Delregkey_DeletesNamedSubtreeWhateverItsCaseAndNothingElse()
        ' Deep sits under Child1 to show that the whole subtree goes, not just one level.
        clPELLARELUtils.SaveReg(True, "Tests\Child1\Deep", "x", "1")
        clPELLARELUtils.SaveReg(True, "Tests\Child2", "x", "2")

        ' An absent subtree, or a settings key never created, deletes nothing.
        clPELLARELUtils.delregkey(True, "Tests", "Child")
        clPELLARELUtils.delregkey(True, "Tests\Never", "Child1")
        Assert.Equal("1", clPELLARELUtils.ReadReg(True, "Tests\Child1\Deep", "x", "gone"))

        clPELLARELUtils.delregkey(True, "Tests", "Child1")
        Assert.Equal("gone", clPELLARELUtils.ReadReg(True, "Tests\Child1\Deep", "x", "gone"))
        ' The sibling Child2 must survive the deletion of Child1.
        Assert.Equal("2", clPELLARELUtils.ReadReg(True, "Tests\Child2", "x", "gone"))
    End Sub

    <Fact>
    Public Sub PictureButtons_AlignPressAndRelease()
        Dim normal As New PictureBox With {.Left = 10, .Top = 20}
        ' The two boxes start at different spots, so the alignment can be seen.
        Dim pressed As New PictureBox With {.Left = 50, .Top = 60}
        Dim tip As New ToolTip()
        Dim frm As New Form()
        frm.Controls.AddRange({normal, pressed})
        ' Visible reads False for a control whose parent is not shown, so the form is shown first.
        frm.Show()

        clPELLARELUtils.func_but_align(normal, pressed, tip, "Reset")
        Assert.Equal(normal.Location, pressed.Location)
        Assert.Equal({True, False}, {normal.Visible, pressed.Visible})
        ' Only the normal image carries the tooltip.
        Assert.Equal({"Reset", ""}, {tip.GetToolTip(normal), tip.GetToolTip(pressed)})

        clPELLARELUtils.func_but_mousedown(normal, pressed)
        Assert.Equal({False, True}, {normal.Visible, pressed.Visible})

        clPELLARELUtils.func_but_mouseup(normal, pressed)
        Assert.Equal({True, False}, {normal.Visible, pressed.Visible})
        frm.Close()
    End Sub

    ' Types key into cb as its KeyPress handler would and tells whether the key was eaten.
    Private Shared Function Type(cb As ComboBox, key As Char, Optional limitToList As Boolean = False) As Boolean
        ' Handled tells whether AutoComplete consumed the key.
        Dim e As New KeyPressEventArgs(key)
        clPELLARELUtils.AutoComplete(cb, e, limitToList)
        Return e.Handled
    End Function

    <Fact>
    Public Sub AutoComplete_MatchCompletesNoMatchAndBackspace()
        Dim cb As New ComboBox()
        cb.Items.AddRange({"Banana", "Apple"})
        Dim frm As New Form()
        frm.Controls.Add(cb)
        frm.Show()

        ' A match, in any case, completes the text and selects the tail.
        Assert.True(Type(cb, "b"c))
        ' "b" matches "Banana" regardless of case. The untyped tail "anana" is left selected, so
        ' the next key replaces it.
        Assert.Equal({"Banana", "anana"}, {cb.Text, cb.SelectedText})

        ' No match is eaten only when the list limits the text.
        Assert.True(Type(cb, "x"c, True))
        Assert.False(Type(cb, "x"c))

        ' Backspace over a selection matches on the text before it, less one character.
        cb.SelectedIndex = -1
        cb.Text = "Apxyz"
        ' This selects "yz". The text before the selection is "Apx", less one character gives
        ' "Ap", which completes to "Apple" with "ple" selected.
        cb.Select(3, 2)
        Assert.True(Type(cb, ChrW(8)))
        Assert.Equal({"Apple", "ple"}, {cb.Text, cb.SelectedText})

        ' Backspace at the start clears the text.
        cb.Select(1, 0)
        Type(cb, ChrW(8))
        Assert.Equal("", cb.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub NullSafe_ConvertsValues()
        ' The string is trimmed as well as converted.
        Assert.Equal("ab", clPELLARELUtils.NullSafeString(" ab "))
        Assert.Equal(42, clPELLARELUtils.NullSafeInteger("42"))
        ' 9876543210 exceeds the Integer range, so this checks that the Long path keeps the full
        ' value.
        Assert.Equal(9876543210L, clPELLARELUtils.NullSafeLong("9876543210"))
        Assert.Equal(2.5, clPELLARELUtils.NullSafeDouble(2.5))
        Assert.True(clPELLARELUtils.NullSafeBoolean("True"))
    End Sub

    <Fact>
    Public Sub NullSafe_EmptyOrBadInputGivesEachFunctionsFallback()
        ' The fallbacks differ by function: 1 for Integer and Double, 0 for Long, and False for
        ' Boolean unless a default is passed.
        For Each arg In New Object() {DBNull.Value, Nothing, "", "bad"}
            Assert.Equal(1, clPELLARELUtils.NullSafeInteger(arg))
            Assert.Equal(0L, clPELLARELUtils.NullSafeLong(arg))
            Assert.Equal(1.0, clPELLARELUtils.NullSafeDouble(arg))
            Assert.False(clPELLARELUtils.NullSafeBoolean(arg))
            Assert.True(clPELLARELUtils.NullSafeBoolean(arg, True))
        Next
        ' "bad" is left out here, since a non-empty string is not a missing value.
        For Each arg In New Object() {DBNull.Value, Nothing, ""}
            Assert.Equal("none", clPELLARELUtils.NullSafeString(arg, "none"))
        Next
    End Sub

    ''' <summary>
    ''' Builds a grid with one text column per given width, in order.
    ''' </summary>
    Private Shared Function Grid(ParamArray widths As Integer()) As DataGridView
        Grid = New DataGridView()
        For Each w In widths
            Grid.Columns.Add(New DataGridViewTextBoxColumn With {.Width = w})
        Next
    End Function

    <Fact>
    Public Sub ColumnWidths_RestoredFromSavedWidths()
        ' Widths are stored as Column{index}Width under Columns{grid id}, so grid "98" reads
        ' section Columns98.
        clPELLARELUtils.SaveReg(True, "Columns98", "Column0Width", "120")
        clPELLARELUtils.SaveReg(True, "Columns98", "Column1Width", "80")
        Dim dgv As DataGridView = Grid(50, 50)

        clPELLARELUtils.RestoreColumnWidths(dgv, "98")

        ' The single-column lookup takes the grid id as a number and 75 as the fallback width.
        Assert.Equal(120, clPELLARELUtils.RestoreDvgColumnWidth(98, 0, 75))
        Assert.Equal({120, 80}, dgv.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Width))
    End Sub

    <Fact>
    Public Sub ColumnWidths_ZeroOrMissingWidthFallsBack()
        ' Zero and negative widths are both treated as unusable, and column 2 has no saved value
        ' at all.
        clPELLARELUtils.SaveReg(True, "Columns98", "Column0Width", "0")
        clPELLARELUtils.SaveReg(True, "Columns98", "Column1Width", "-5")
        Dim dgv As DataGridView = Grid(50, 50, 50)

        clPELLARELUtils.RestoreColumnWidths(dgv, "98")

        ' Each of the three columns falls back to 75.
        Assert.Equal({75, 75, 75}, {0, 1, 2}.Select(Function(i) clPELLARELUtils.RestoreDvgColumnWidth(98, i, 75)))
        ' RestoreColumnWidths skips the unusable widths and leaves the grid's own 50s rather than
        ' applying the 75 fallback.
        Assert.Equal({50, 50, 50}, dgv.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Width))
    End Sub

End Class
