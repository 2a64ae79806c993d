''' <summary>
''' Dialog whose close button returns OK to a ShowDialog caller, while two reset buttons overwrite
''' stored settings with blank or default values through clPELLARELUtils.SaveReg and then confirm
''' with a message box.
''' </summary>
Public Class Form1

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butResetReg_Click(sender As Object, e As EventArgs) Handles butResetReg.Click


        ' SaveReg takes a String, so False is stored as the text "False".
        clPELLARELUtils.SaveReg(True, "Settings", "SPM Started", False)
        clPELLARELUtils.SaveReg(True, "Settings", "Ribbon Page", "0")

        clPELLARELUtils.SaveReg(True, "Settings", "PP Group Expanded", "")
        clPELLARELUtils.SaveReg(True, "Settings", "SP Group Expanded", "")
        clPELLARELUtils.SaveReg(True, "Settings", "FP Group Expanded", "")

        MsgBox("PELLAREL SPM registry keys reset completed.", MsgBoxStyle.Information, clPELLARELUtils.msgbox_title)
    End Sub

    Private Sub butResetSQL_Click(sender As Object, e As EventArgs) Handles butResetSQL.Click
        ' With HKCU False, SaveReg writes machine-wide when run as administrator, otherwise to the
        ' current user's VirtualStore copy.
        clPELLARELUtils.SaveReg(False, "SQL", "SQL Server", "")

        clPELLARELUtils.SaveReg(True, "Settings", "DB Integrated Security", False)
        clPELLARELUtils.SaveReg(True, "Settings", "DB User Login", "")
        clPELLARELUtils.SaveReg(True, "Settings", "DB User Pwd", "")

        MsgBox("PELLAREL SPM SQL Server settings reset completed.", MsgBoxStyle.Information, clPELLARELUtils.msgbox_title)
    End Sub

End Class
