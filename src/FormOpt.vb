''' <summary>
''' Options dialog whose handlers write each control's value straight into shared fields as the user
''' edits, so most settings take effect before OK is pressed. OK additionally turns the two
''' multiline text boxes into lists, calls _MakeRing if the ring is on, and calls _WrtIni if
''' autosave is on, then hides the form. Cancel only hides it, so values already applied by the
''' change handlers stay in force. The ring checkbox also reaches into _FormMain and _FormRing,
''' switching which of their timers runs. Every handler catches its own exceptions and passes them
''' to _LogOut, so a bad entry never closes the dialog.
''' </summary>
Public Class FormOpt

    Private Sub Me_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub _B_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _B_OK.Click
        Try
            ' A blank or whitespace-only box leaves the existing list untouched rather than
            ' emptying it, so clearing the box does not clear the list.
            If Trim(_TB_NoRing.Text) <> "" Then
                _NoRingList.Clear()
                Dim ARY() As String
                ' Splitting on vbCrLf gives one entry per line. Empty lines, including the one
                ' after a trailing newline, are dropped below, but lines of only spaces are kept.
                ARY = Split(_TB_NoRing.Text, vbCrLf)
                For Each Txt As String In ARY
                    If Txt <> "" Then _NoRingList.Add(Txt)
                Next Txt
            End If
            If Trim(_TB_NoList.Text) <> "" Then
                _NoListList.Clear()
                Dim ARY() As String
                ARY = Split(_TB_NoList.Text, vbCrLf)
                For Each Txt As String In ARY
                    If Txt <> "" Then _NoListList.Add(Txt)
                Next Txt
            End If
            ' The lists are rebuilt before _MakeRing and _WrtIni, so both see the new entries.
            If _RqRing = True Then _MakeRing()
            If _RqAutoSave = True Then _WrtIni()
            Me.Hide()
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _B_RingCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_RingCol1.Click, _B_RingCol2.Click
        Try
            ' While the ring is off, no colour can be picked.
            If _RqRing = False Then Exit Sub
            ' One handler serves both colour buttons, and the sender tells which colour field to
            ' update.
            If CType(sender, Button) Is _B_RingCol1 Then
                _ColDlg.Color = _B_RingCol1.BackColor
                ' If the dialog is cancelled, the button colour, the field and the ring are all
                ' left as they were.
                If _ColDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                _B_RingCol1.BackColor = _ColDlg.Color
                _RingCol1 = _ColDlg.Color
            Else
                _ColDlg.Color = _B_RingCol2.BackColor
                If _ColDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                _B_RingCol2.BackColor = _ColDlg.Color
                _RingCol2 = _ColDlg.Color
            End If
            _MakeRing()
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub


    Private Sub _B_Cnl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _B_Cnl.Click
        Try
            Me.Hide()
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _ChkB_Save_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ChkB_Save.CheckedChanged
        Try
            _RqSave = _ChkB_Save.Checked
            ' Unchecking calls _ClrDB at once, without waiting for OK.
            If _RqSave = False Then _ClrDB()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _ChkB_AutoSave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ChkB_AutoSave.CheckedChanged
        Try
            _RqAutoSave = _ChkB_AutoSave.Checked
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _ChkB_Comment_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ChkB_Comment.CheckedChanged
        Try
            _RqComment = _ChkB_Comment.Checked
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _ChkB_Ring_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ChkB_Ring.CheckedChanged
        Try
            _RqRing = _ChkB_Ring.Checked
            ' _RingBak keeps a copy of the ring choice alongside _RqRing.
            _RingBak = _RqRing
            _B_RingCol1.Enabled = _RqRing
            _B_RingCol2.Enabled = _RqRing
            _TB_RingSize.Enabled = _RqRing
            _TB_RingWidth.Enabled = _RqRing
            _TB_RotSpeed.Enabled = _RqRing
            _ChkB_Rot.Enabled = _RqRing
            ' Exactly one of the two timers runs: _Tim_Rev while the ring is shown, _TimChk while
            ' it is hidden.
            _FormRing.Visible = _RqRing
            If _RqRing = True Then
                _FormMain._TimChk.Stop()
                _FormRing._Tim_Rev.Start()
            Else
                _FormMain._TimChk.Start()
                _FormRing._Tim_Rev.Stop()
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _ChkB_Rot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ChkB_Rot.CheckedChanged
        Try
            _RqRot = _ChkB_Rot.Checked
            ' Rotation speed is enabled by both this box and the ring box, so its final state
            ' depends on which box changed last.
            _TB_RotSpeed.Enabled = _RqRot
            _MakeRing()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _ChkB_SendTxt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ChkB_SendTxt.CheckedChanged
        Try
            _RqSendTxt = _ChkB_SendTxt.Checked
            _ChkB_UseSendKey.Enabled = _RqSendTxt
            ' The _Inzed guard keeps _MakeCheck from running while _Inzed is still false, for
            ' example when the checkbox is set during setup.
            If _Inzed = True Then _MakeCheck()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _ChkB_UseSendKey_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ChkB_UseSendKey.CheckedChanged
        Try
            _RqSndK = _ChkB_UseSendKey.Checked
            If _Inzed = True Then _MakeCheck()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _TB_ComLen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TB_ComLen.TextChanged
        Try
            ' An empty box keeps the previous value. Non-numeric text makes CInt throw, which is
            ' logged and leaves _ComLen unchanged. Decimal text is rounded, so "12.7" gives 13.
            If _TB_ComLen.Text <> "" Then _ComLen = CInt(_TB_ComLen.Text)
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub
    Private Sub _TB_PreviewSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TB_PreviewSize.TextChanged
        Try
            ' The same parsing rules as the comment-length box apply here.
            If _TB_PreviewSize.Text <> "" Then _PreviewSize = CInt(_TB_PreviewSize.Text)
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub
    Private Sub _TB_RingWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TB_RingWidth.TextChanged
        Try
            If _TB_RingWidth.Text <> "" Then
                ' _MakeRing runs only after a successful parse, so a failed parse skips it.
                _RingWidth = CInt(_TB_RingWidth.Text)
                _MakeRing()
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _TB_RingSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TB_RingSize.TextChanged
        Try
            If _TB_RingSize.Text <> "" Then
                _RingSize = CInt(_TB_RingSize.Text)
                _MakeRing()
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _TB_RotSpeed_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TB_RotSpeed.TextChanged
        Try
            If _TB_RotSpeed.Text <> "" Then
                _RotSpeed = CInt(_TB_RotSpeed.Text)
                _MakeRing()
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Private Sub _UD_Resume_ValueChanged(ByVal sender As Object, ByVal e As OzUD.ValueChangedEventArgs) Handles _UD_Resume.ValueChanged
        Try
            ' The value is read from IntTime on the control rather than from the event arguments.
            _ResumeTimeInt = _UD_Resume.IntTime
        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

End Class
