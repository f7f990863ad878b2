''' <summary>
''' Turns the clock time from the up-down control into the next occurrence of that time and keeps it
''' in shared fields. OK then calls _Sleep_Resume, while Cancel only hides the form.
''' </summary>
Public Class FormResume

    Private Sub _B_OK_Click(sender As System.Object, e As System.EventArgs) Handles _B_OK.Click

        Try

            Me.Hide()

            _ResumeTimeInt = _UD_Resume.IntTime
            ' Hours are the digits above 10000 and minutes the next two, so 143000 gives 14:30;
            ' the last two digits are ignored.
            _ResumeTime = Today.AddHours(_ResumeTimeInt \ 10000).AddMinutes((_ResumeTimeInt Mod 10000) \ 100)
            ' A time already past today moves to tomorrow, so the result is never before now.
            If _ResumeTime < Now Then _ResumeTime = _ResumeTime.AddDays(1)

            _Sleep_Resume()

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub
    Private Sub _B_Cnl_Click(sender As System.Object, e As System.EventArgs) Handles _B_Cnl.Click

        Try

            Me.Hide()

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub
    Private Sub _UD_Resume_ValueChanged(sender As Object, e As OzUD.ValueChangedEventArgs) Handles _UD_Resume.ValueChanged

        Try

            _ResumeTimeInt = _UD_Resume.IntTime
            _ResumeTime = Today.AddHours(_ResumeTimeInt \ 10000).AddMinutes((_ResumeTimeInt Mod 10000) \ 100)
            If _ResumeTime < Now Then _ResumeTime = _ResumeTime.AddDays(1)

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub
End Class
