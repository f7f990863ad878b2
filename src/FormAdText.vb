' A dialog for adding or editing one entry in the shared template list _CpyStr. Its buttons insert
' %New%, %Tab% or %Pass:length:text% markers into the text box. OK joins the title and text into
' one line, replaces the entry at _CpTxtPos or appends it when that is -1, and rewrites the whole
' list to a code page 932 file.
Imports System.IO
Imports System.Text.Encoding

Public Class FormAdText

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub _B_OK_Click(sender As Object, e As EventArgs) Handles _B_OK.Click
        Try
            Dim i As Integer
            Dim s, s1 As String
            Me.Hide()
            If Trim(_TB_Title.Text) <> "" Then
                ' Title "A" with text "b" becomes "A## b".
                s = Trim(_TB_Title.Text) & "## " & _TB_AddText.Text
            Else
                s = _TB_AddText.Text
            End If
            ' Line breaks become %Enter% so each entry takes one line of the file.
            s = Replace(s, vbCrLf, "%Enter%", 1, , CompareMethod.Text)

            ' A new entry equal to an existing one is dropped, and the file is not rewritten.
            If _CpTxtPos = -1 AndAlso _CpyStr.Contains(s) Then Exit Sub
            If _CpTxtPos = -1 Then _CpyStr.Add(s) Else _CpyStr(_CpTxtPos) = s

            Using w As New StreamWriter(Application.StartupPath & "\TalmeTia_定型文.txt", False, GetEncoding(932))
                For i = 0 To _CpyStr.Count - 1
                    s1 = Trim(_CpyStr(i))
                    If s1 <> "" AndAlso s1.ToLower.Contains("%pass:") Then
                        s1 = _EncPas(s1)
                        ' If _EncPas returns an empty string, the plain trimmed entry is written
                        ' instead.
                        If s1 = "" Then s1 = Trim(_CpyStr(i))
                    End If
                    w.WriteLine(s1)
                Next
            End Using
            '
            If _MI_CopyText IsNot Nothing Then _AdCopyText(_MI_CopyText, True)
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_New_Click(sender As Object, e As EventArgs) Handles _B_New.Click
        Try
            _TB_AddText.Text = "%New%" & _TB_AddText.Text
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Tab_Click(sender As Object, e As EventArgs) Handles _B_Tab.Click
        Try
            Dim s As String
            Dim i As Integer

            s = _TB_AddText.Text
            i = _TB_AddText.SelectionStart
            ' The marker goes in at the caret, and any selected text stays in place.
            s = s.Substring(0, i) & "%Tab%" & s.Substring(i)
            _TB_AddText.Text = s
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Pass_Click(sender As Object, e As EventArgs) Handles _B_Pass.Click
        Try
            Dim s, s1, s2, s3 As String
            Dim i, selL As Integer

            s = _TB_AddText.Text
            i = _TB_AddText.SelectionStart
            selL = _TB_AddText.SelectionLength
            s1 = s.Substring(i, selL)
            s2 = s.Substring(0, i)
            s3 = s.Substring(i + selL)

            ' Selecting "abc" gives %Pass:3:abc%.
            s = s2 & "%Pass:" & selL.ToString & ":" & s1 & "%" & s3
            _TB_AddText.Text = s
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Cnl_Click(sender As Object, e As EventArgs) Handles _B_Cnl.Click
        Try
            Me.Hide()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

End Class
