<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test shows a real Form1 modally and reads and writes real registry values, so the tests run
''' one at a time.
''' </summary>
Public Class FormTests

    Private Shared ReadOnly SpmNames As String() = {"SPM Started", "Ribbon Page", "PP Group Expanded", "SP Group Expanded", "FP Group Expanded"}
    Private Shared ReadOnly DbNames As String() = {"DB Integrated Security", "DB User Login", "DB User Pwd"}

    ' Shows frm, presses the named button once the form runs, and from a second Timer closes the
    ' newest open window (the message box first, then the form if it is still open). The titles
    ' of the windows it closed are added to closed.
    Private Shared Function Press(frm As Form, button As String, closed As List(Of String)) As DialogResult
        ' Both are WinForms timers, so their Ticks run on the UI thread inside whichever modal
        ' loop is running.
        Dim presser As New Timer With {.Interval = 100}
        Dim closer As New Timer With {.Interval = 500}
        AddHandler presser.Tick, Sub()
                                     ' The presser stops first so the button is clicked once. The
                                     ' closer starts before PerformClick, since a click that opens
                                     ' a message box does not return until that box is closed.
                                     presser.Stop()
                                     closer.Start()
                                     CType(frm.Controls(button), Button).PerformClick()
                                 End Sub
        AddHandler closer.Tick, Sub()
                                    ' The newest entry in Application.OpenForms is the window to
                                    ' close. Each Tick closes one window, 500 ms apart.
                                    Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                    closed.Add(top.Text)
                                    top.Close()
                                End Sub
        presser.Start()
        ' ShowDialog blocks until the form closes, and its result becomes the return value.
        Press = frm.ShowDialog()
        ' Stopping the closer keeps it from firing inside the next test's dialog and closing
        ' windows there.
        closer.Stop()
    End Function

    <Fact>
    Public Sub Start_MainFormIsForm1WithIconAndThreeButtons()
        ' MyApplication is Friend, so reflection finds it by name and calls OnCreateMainForm as
        ' the startup path would.
        Dim appType As Type = GetType(Form1).Assembly.GetType("ResetRegKeys.My.MyApplication")
        Dim app As Object = Activator.CreateInstance(appType)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        appType.GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Dim frm As Form1 = appType.GetProperty("MainForm", flags).GetValue(app)

        frm.Show()
        ' DoEvents processes the show messages before Visible is checked.
        Application.DoEvents()
        Assert.True(frm.Visible)
        Assert.Equal("Reset Registry Keys", frm.Text)
        Assert.NotNull(frm.Icon)
        ' This compares control texts in Controls-collection order, so the order of the buttons
        ' matters as well as their captions.
        Assert.Equal({"Close", "Reset SQL Server Settings", "Reset PELLAREL SPM RegKeys"}, frm.Controls.Cast(Of Control).Select(Function(c) c.Text))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ResetRegButton_ResetsSpmSettingsAndReports()
        For Each name In SpmNames
            ' Stale values make the reset observable.
            clPELLARELUtils.SaveReg(True, "Settings", name, "stale")
        Next
        Dim closed As New List(Of String)

        Press(New Form1(), "butResetReg", closed)

        ' The first window closed must be the report box carrying msgbox_title, which proves the
        ' reset reported back.
        Assert.Equal(clPELLARELUtils.msgbox_title, closed(0))
        ' The "missing" default tells an absent value from an empty one. Each name must hold its
        ' reset value: "False", "0", then three empty strings.
        Assert.Equal({"False", "0", "", "", ""}, SpmNames.Select(Function(n) clPELLARELUtils.ReadReg(True, "Settings", n, "missing")))
    End Sub

    <Fact>
    Public Sub ResetSqlButton_ResetsServerAndLoginAndReports()
        ' The server name is machine-wide (False), unlike the per-user login values.
        clPELLARELUtils.SaveReg(False, "SQL", "SQL Server", "stale")
        For Each name In DbNames
            clPELLARELUtils.SaveReg(True, "Settings", name, "stale")
        Next
        Dim closed As New List(Of String)

        Press(New Form1(), "butResetSQL", closed)

        Assert.Equal(clPELLARELUtils.msgbox_title, closed(0))
        ' Run as root, the machine-wide value lands in HKLM.
        Assert.Equal("", Registry.LocalMachine.OpenSubKey("SOFTWARE\" & clPELLARELUtils.regpath & "\SQL").GetValue("SQL Server"))
        Assert.Equal({"False", "", ""}, DbNames.Select(Function(n) clPELLARELUtils.ReadReg(True, "Settings", n, "missing")))
    End Sub

    <Fact>
    Public Sub CloseButton_ClosesWithOK()
        Dim closed As New List(Of String)

        ' An empty list means the form closed itself within 500 ms, before the closer first
        ' ticked.
        Assert.Equal(DialogResult.OK, Press(New Form1(), "butClose", closed))
        Assert.Empty(closed)
    End Sub

End Class
