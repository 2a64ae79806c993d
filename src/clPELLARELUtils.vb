Public Class clPELLARELUtils

    Public Shared msgbox_title As String = "PELLAREL Shared Parameter Manager"
    Public Shared productname As String = "PELLAREL Shared Parameter Manager"
    Public Shared productrelease As String = "2019"
    Public Shared productbuild As String = "1.1.922"
    Public Shared regpath As String = "PELLAREL Tools\Shared Parameter Manager\" & clPELLARELUtils.productrelease
    Public Shared appdata As String = "\PELLAREL Tools\Shared Parameter Manager " & productrelease & "\R1.0\enu\"

    ''' <summary>
    ''' pict_but0 is the normal image and pict_but1 the pressed one. Both sit at the same spot and
    ''' only one is visible at a time. The tooltip is set on pict_but0 alone.
    ''' </summary>
    Public Shared Function func_but_align(ByVal pict_but0 As System.Windows.Forms.PictureBox, pict_but1 As System.Windows.Forms.PictureBox, ttip As ToolTip, Optional tip As String = "") As Boolean

        pict_but1.Left = pict_but0.Left

        pict_but1.Top = pict_but0.Top


        pict_but0.Visible = True
        pict_but1.Visible = False

        ttip.SetToolTip(pict_but0, tip)


    End Function
    Public Shared Function func_but_mousedown(ByVal pict_but0 As System.Windows.Forms.PictureBox, pict_but1 As System.Windows.Forms.PictureBox) As Boolean

        pict_but1.Visible = True
        pict_but0.Visible = False


    End Function
    Public Shared Function func_but_mouseup(ByVal pict_but0 As System.Windows.Forms.PictureBox, pict_but1 As System.Windows.Forms.PictureBox) As Boolean

        pict_but0.Visible = True
        pict_but1.Visible = False
        ' Refresh redraws the normal image at once instead of waiting for the next paint.
        pict_but0.Refresh()

    End Function
    ''' <summary>
    ''' Writes keystr as a string value, creating the key if absent. With HKCU True and subpath
    ''' "Settings" the key is HKCU\SOFTWARE\PELLAREL Tools\Shared Parameter Manager\2019\Settings.
    ''' Non-string arguments arrive converted, so False is stored as "False".
    ''' </summary>
    Public Shared Sub SaveReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, ByVal regvalue As String)
        Dim retKey As Microsoft.Win32.RegistryKey
        Dim rootKey As Microsoft.Win32.RegistryKey
        Dim principal As System.Security.Principal.WindowsPrincipal

        If HKCU Then
            retKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
            If retKey Is Nothing Then
                rootKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
                ' CreateSubKey also creates any missing intermediate keys. Only the parent handle
                ' is closed here; retKey stays open until the value is written.
                retKey = rootKey.CreateSubKey(regpath & "\" & subpath)
                rootKey.Close()
            End If
        Else
            ' Machine-wide writes need administrator rights. Without them the value goes under the
            ' per-user VirtualStore copy of the machine key, which ReadReg checks in the same
            ' case.
            principal = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
            If Not principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator) Then
                retKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & regpath & "\" & subpath, True)
                If retKey Is Nothing Then
                    rootKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes", True)
                    retKey = rootKey.CreateSubKey("VirtualStore\MACHINE\SOFTWARE\" & regpath & "\" & subpath)
                    rootKey.Close()
                End If
            Else
                retKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
                If retKey Is Nothing Then
                    rootKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                    retKey = rootKey.CreateSubKey(regpath & "\" & subpath)
                    rootKey.Close()
                End If
            End If
        End If


        retKey.SetValue(keystr, regvalue)
        retKey.Close()

    End Sub
    Public Shared Function ReadReg(ByVal HKCU As Boolean, ByVal subpath As String, ByVal keystr As String, Optional ByVal Defvalue As String = "") As String
        Dim retKey As Microsoft.Win32.RegistryKey
        Dim strval As Object

        Dim principal As System.Security.Principal.WindowsPrincipal


        If HKCU Then
            ' Keys are opened read-only here. A missing key or a missing value both yield
            ' Defvalue, but an existing empty value is returned as empty.
            retKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, False)
        Else
            principal = New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
            If Not principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator) Then
                retKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\Classes\VirtualStore\MACHINE\SOFTWARE\" & regpath & "\" & subpath, False)
            Else
                retKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, False)
            End If
        End If


        If retKey Is Nothing Then

            Return Defvalue

        End If

        If Not (retKey.GetValue(keystr) Is Nothing) Then

            strval = retKey.GetValue(keystr)

        Else

            strval = Defvalue

        End If

        retKey.Close()

        ' The stored object is converted to String, so a numeric value comes back as its text.
        Return strval

    End Function

    Public Shared Sub delregkey(ByVal HKCU As Boolean, ByVal subpath As String, ByVal subtree As String)
        Dim i As Integer
        Dim rootkey As Microsoft.Win32.RegistryKey
        Dim subkeys() As String
        Dim lastindex As Integer

        If HKCU Then
            rootkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
        Else
            rootkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\" & regpath & "\" & subpath, True)
        End If

        ' DeleteSubKeyTree runs only when subtree is a direct child of the opened key. When the key
        ' or the subtree is absent nothing is deleted.
        If rootkey Is Nothing Then
            Return
        End If

        subkeys = rootkey.GetSubKeyNames()

        For i = LBound(subkeys) To UBound(subkeys)
            If String.Equals(subkeys(i), subtree, StringComparison.OrdinalIgnoreCase) Then
                rootkey.DeleteSubKeyTree(subtree)
            End If
        Next
        rootkey.Close()

    End Sub
    Public Shared Sub AutoComplete(ByRef cb As System.Windows.Forms.ComboBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal blnLimitToList As Boolean = False)
        ' This code quickly and easily implements an auto-complete feature
        ' for comboboxes that is very similar to the ones found in various
        ' Microsoft products, particularly Internet Explorer.
        ' This technique is case-insensitive.

        Dim strFindStr As String

        If e.KeyChar = ControlChars.Back Then
            ' The user pressed backspace. This is trickier than you might expect.
            If cb.SelectionStart <= 1 Then
                ' Everything is selected, so the user is really trying to delete the
                ' whole content of the textbox.
                cb.Text = ""
                Return
            End If

            If cb.SelectionLength = 0 Then
                ' No characters are selected. This means the user is planning to
                ' delete the character directly behind the cursor. We want to
                ' find the string that matches everything in the textbox EXCEPT
                ' this last character.
                strFindStr = cb.Text.Substring(0, cb.Text.Length - 1)
            Else
                ' Some characters are selected, so we want to keep only the
                ' characters that are NOT selected. Usually this means that the
                ' user is planning to replace the selected text.
                strFindStr = cb.Text.Substring(0, cb.SelectionStart - 1)
            End If
        Else
            ' One reason we use KeyPress and not KeyDown is so that something like SHIFT + a
            ' fires this event as a capital "A" instead of simply "a".
            If cb.SelectionLength = 0 Then
                ' No characters are selected. Just add this character to the end of
                ' of the current Text property and try to find a match.
                strFindStr = cb.Text + e.KeyChar
            Else
                ' Characters are selected. We only want to keep the text in the
                ' textbox up to the beginning of the selection, and then add this
                ' character to the end.
                strFindStr = cb.Text.Substring(0, cb.SelectionStart) + e.KeyChar
            End If
        End If

        ' Now that we have strFindStr, we use FindString to locate it.

        Dim index As Integer = -1
        ' FindString matches items that start with strFindStr and returns -1 when none does.
        index = cb.FindString(strFindStr)

        If index <> -1 Then
            ' We found the string successfully. This means we want to put the
            ' new text into the combobox and then set the selection to include
            ' everything the user hasn't yet typed.
            cb.SelectedText = ""
            cb.SelectedIndex = index
            ' Selecting from the end of the typed part to the end of the text highlights the
            ' completed tail, so the next keystroke replaces it. Typing "Ap" against "Apple"
            ' leaves "Ap" unselected and "ple" selected.
            cb.SelectionStart = strFindStr.Length
            cb.SelectionLength = cb.Text.Length
            ' The key is consumed because the matching item's text already contains it.
            e.Handled = True
        Else
            ' We didn't find the string. If blnLimitToList is True, we want to
            ' eat this keystroke so it doesn't do anything. If blnLimitToList is
            ' False, we want to let the user type whatever he or she wants.
            If blnLimitToList = True Then
                e.Handled = True
            Else
                e.Handled = False
            End If
        End If
    End Sub

    Public Shared Function NullSafeString(ByVal arg As Object, Optional ByVal returnIfEmpty As String = "") As String
        ' A whitespace-only string gets past this check and trims to "" rather than returning
        ' returnIfEmpty.
        If ((arg Is DBNull.Value) _
                    OrElse (arg Is Nothing) _
                    OrElse (arg Is String.Empty)) Then
            Return returnIfEmpty
        End If

        Try
            Return CStr(arg).Trim()
        Catch
            Return returnIfEmpty
        End Try
    End Function

    ''' <summary>
    ''' The fallback is 1, not 0, when the caller gives none.
    ''' </summary>
    Public Shared Function NullSafeInteger(ByVal arg As Object, Optional ByVal returnIfEmpty As Integer = 1) As Integer
        If ((arg Is DBNull.Value) _
                    OrElse (arg Is Nothing) _
                    OrElse (arg Is String.Empty)) Then
            Return returnIfEmpty
        End If

        Try
            ' Text that is not a number or is out of range throws here and returns returnIfEmpty.
            ' CInt rounds halves to even, so 2.5 gives 2.
            Return CInt(arg)
        Catch
            Return returnIfEmpty
        End Try
    End Function

    Public Shared Function NullSafeLong(ByVal arg As Object, Optional ByVal returnIfEmpty As Integer = 0) As Long
        If ((arg Is DBNull.Value) _
                    OrElse (arg Is Nothing) _
                    OrElse (arg Is String.Empty)) Then
            Return returnIfEmpty
        End If

        Try
            Return CLng(arg)
        Catch
            Return returnIfEmpty
        End Try
    End Function

    ''' <summary>
    ''' The fallback is 1.0, not 0, when the caller gives none.
    ''' </summary>
    Public Shared Function NullSafeDouble(ByVal arg As Object, Optional ByVal returnIfEmpty As Double = 1.0) As Double
        If ((arg Is DBNull.Value) _
                    OrElse (arg Is Nothing) _
                    OrElse (arg Is String.Empty)) Then
            Return returnIfEmpty
        End If

        Try
            Return CDbl(arg)
        Catch
            Return returnIfEmpty
        End Try
    End Function

    Public Shared Function NullSafeBoolean(ByVal arg As Object, Optional ByVal returnIfEmpty As Boolean = False) As Boolean
        If ((arg Is DBNull.Value) _
                    OrElse (arg Is Nothing) _
                    OrElse (arg Is String.Empty)) Then
            Return returnIfEmpty
        End If

        Try
            ' "True"/"False" text and any nonzero number convert. Other text falls back to
            ' returnIfEmpty.
            Return CBool(arg)
        Catch
            Return returnIfEmpty
        End Try
    End Function


    Public Shared Function RestoreDvgColumnWidth(dgvid As Integer, colid As Integer, defaultwidth As Integer) As Integer

        ' For dgvid 2 and colid 3 this reads value Column3Width under subkey Columns2. A stored
        ' width of zero or less falls back to defaultwidth.
        If ReadReg(True, "Columns" & dgvid, "Column" & colid & "Width", defaultwidth).Trim <> "" Then
            If CInt(ReadReg(True, "Columns" & dgvid, "Column" & colid & "Width", defaultwidth)) > 0 Then
                Return CInt(ReadReg(True, "Columns" & dgvid, "Column" & colid & "Width", defaultwidth))
            Else
                Return defaultwidth
            End If
        Else
            Return defaultwidth
        End If

    End Function

    Public Shared Sub RestoreColumnWidths(dgv As DataGridView, dgvid As String)
        Dim subpath As String = "\Columns" & dgvid & "\"

        For colidx = 0 To dgv.Columns.Count - 1

            ' The default of 0 leaves a column at its current width when no width was saved.
            If CInt(ReadReg(True, subpath, "Column" & colidx & "Width", 0)) > 0 Then

                dgv.Columns(colidx).Width = CInt(ReadReg(True, subpath, "Column" & colidx & "Width", 0))

            End If

        Next
    End Sub

End Class
