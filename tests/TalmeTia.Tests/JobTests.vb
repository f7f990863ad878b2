Imports System.Data.SQLite
Imports System.Threading

''' <summary>
''' One test a job of the program, through the program's own code as it joins it.
''' </summary>
Partial Public Class TalmeTiaTests

    ''' <summary>
    ''' Opens its own connection on each call, so it also works outside Run, as in J02 and J11. The
    ''' table name is pasted into the SQL, so only the fixed names Menu and Menu_File are passed.
    ''' Count(*) comes back as a 64-bit integer and is narrowed with CInt.
    ''' </summary>
    Private Shared Function Rows(ByVal _Table As String) As Integer
        Using _C As New SQLiteConnection("Data Source=" & Path.Combine(Dir, "TalmeTia_Menu.sqlite")), _Cmd As New SQLiteCommand("Select Count(*) From " & _Table, _C)
            _C.Open()
            Return CInt(_Cmd.ExecuteScalar)
        End Using
    End Function

    ''' <summary>
    ''' Waits for chmod, so the script can be run as soon as this returns. J05 and J08 then only
    ''' watch for the marker to know that it ran. Both paths sit inside single quotes, so they may
    ''' hold spaces but not a single quote.
    ''' </summary>
    Private Shared Sub Script(ByVal _File As String, ByVal _Marker As String)
        File.WriteAllText(_File, "#!/bin/sh" & vbLf & "touch '" & _Marker & "'" & vbLf)
        Process.Start("chmod", "+x '" & _File & "'").WaitForExit()
    End Sub

    ''' <summary>
    ''' Runs the built program as a real process, from a private copy of its folder and with HOME
    ''' set to a private home whose Desktop holds a.txt. The folder name carries the test process
    ''' id, so separate runs of the suite do not share it. The database and Err.log are looked for
    ''' in that folder.
    ''' </summary>
    <Fact>
    Public Sub J01_StartRunsOneInstanceWithTheMenuBuilt()
        Dim _App As String = Path.Combine(Path.GetTempPath(), "TalmeTiaApp" & Process.GetCurrentProcess.Id)
        Directory.CreateDirectory(Path.Combine(_App, "home", "Desktop"))
        For Each _F As String In Directory.GetFiles(Path.GetDirectoryName(GetType(FormMain).Assembly.Location))
            File.Copy(_F, Path.Combine(_App, Path.GetFileName(_F)), True)
        Next
        File.WriteAllText(Path.Combine(_App, "home", "Desktop", "a.txt"), "a")
        Dim _Psi As New ProcessStartInfo("mono", """" & Path.Combine(_App, "TalmeTia.exe") & """ /preview:150") With {.WorkingDirectory = _App, .UseShellExecute = False}
        _Psi.EnvironmentVariables("HOME") = Path.Combine(_App, "home")
        Using _First As Process = Process.Start(_Psi)
            Try
                ' Polls at most 300 times every 100 ms, about 30 seconds, and leaves as soon as
                ' the file appears. The extra second gives the first instance time past that point
                ' before the second one starts.
                For _I As Integer = 1 To 300
                    If File.Exists(Path.Combine(_App, "TalmeTia_Menu.sqlite")) Then Exit For
                    Thread.Sleep(100)
                Next
                Thread.Sleep(1000)
                Assert.True(File.Exists(Path.Combine(_App, "TalmeTia_Menu.sqlite")))
                ' Set only after the first process has started, so only the second one's error
                ' output is captured and read.
                _Psi.RedirectStandardError = True
                Using _Second As Process = Process.Start(_Psi)
                    Assert.True(_Second.WaitForExit(10000))
                    Assert.Equal(0, _Second.ExitCode)
                    ' Mono's X11 driver itself may print this one line when it opens the display.
                    Assert.Equal("", _Second.StandardError.ReadToEnd.Replace("Could not set X locale modifiers" & Environment.NewLine, ""))
                End Using
                Assert.False(_First.HasExited)
                Assert.False(File.Exists(Path.Combine(_App, "Err.log")))
            Finally
                If Not _First.HasExited Then _First.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Item texts drop the extension (a.txt shows as a), while keys are the parent key, a backslash
    ''' and _MI_ plus the full name. The top strip must hold exactly these twelve names in this
    ''' order. After Run the database must hold exactly 17 Menu rows and 4 Menu_File rows, so any
    ''' added default entry or saved file changes the counts.
    ''' </summary>
    <Fact>
    Public Sub J02_FirstRunBuildsTheMenuFromTheFoldersAndSavesIt()
        NewDesktop()
        Directory.CreateDirectory(Path.Combine(Desk, "Zdir"))
        File.WriteAllText(Path.Combine(Desk, "Zdir", "in.txt"), "x")
        File.WriteAllText(Path.Combine(Desk, "a.txt"), "a")
        File.WriteAllText(Path.Combine(Desk, "b.txt"), "b")
        Run(Sub()
                _MakeCheck()
                Assert.Equal({"Zdir", "a", "b"}, Texts(Item("_MI_DT")))
                Assert.Equal({"in"}, Texts(Item("_MI_DT\_MI_Zdir")))
                Assert.Equal({"_MI_Tsk", "_Sep_1", "_MI_DT", "_MI_SM", "_MI_StartUp", "_MI_AdminTool", "_MI_Accessories", "_MI_Other", "_Sep_2", "_MI_Opt", "_MI_Sleep", "_MI_Exit"},
                             _FormMain._CMS1.Items.Cast(Of ToolStripItem).Select(Function(x) x.Name).ToArray)
                Assert.NotNull(Item("_MI_Other\_MI_CtrlPanel"))
            End Sub)
        Assert.Equal(17, Rows("Menu"))
        Assert.Equal(4, Rows("Menu_File"))
        Assert.Equal("", ErrLog)
    End Sub

    <Fact>
    Public Sub J03_LaterRunReadsTheSameMenuFromTheDB()
        NewDesktop()
        Directory.CreateDirectory(Path.Combine(Desk, "Gone"))
        File.WriteAllText(Path.Combine(Desk, "Gone", "in.txt"), "i")
        File.WriteAllText(Path.Combine(Desk, "a.txt"), "a")
        Run(Sub()
                _MakeCheck()
                ' A separator saved in a submenu before a folder that has entries of its own.
                Using _C As New SQLiteConnection("Data Source=" & Path.Combine(Dir, "TalmeTia_Menu.sqlite")), _Cmd As New SQLiteCommand("Insert Into Menu Select Idx + 0.5, '_Sep_D', '-', '_MI_DT\_Sep_D', Null, 1, 0, 0, 0, 0 From Menu Where Tag = '_MI_DT'", _C)
                    _C.Open()
                    _Cmd.ExecuteNonQuery()
                End Using
                ' The folder is removed from disk before the second build. Gone and its entry in
                ' must still be listed, so the later menu comes from the database, and _MI_DT must
                ' not be added to the top strip a second time.
                Directory.Delete(Path.Combine(Desk, "Gone"), True)
                _MakeCheck()
                Assert.Equal({"", "Gone", "a"}, Texts(Item("_MI_DT")))
                Assert.Equal({"in"}, Texts(Item("_MI_DT\_MI_Gone")))
                Assert.Equal(1, _FormMain._CMS1.Items.Cast(Of ToolStripItem).Count(Function(x) x.Name = "_MI_DT"))
                Assert.Equal(Path.Combine(Desk, "a.txt"), _DctMenuFile1("_MI_DT\_MI_a.txt"))
            End Sub)
        Assert.Equal("", ErrLog)
    End Sub

    ''' <summary>
    ''' Two left clicks on the bare desktop with no icon path, 2 pixels apart, must open the
    ''' launcher menu. Two clicks 10 pixels apart must not. The clicks go back to back, so only
    ''' their distance differs between the pairs.
    ''' </summary>
    <Fact>
    Public Sub J04_DoubleClickOnEmptyDesktopOpensTheMenu()
        Run(Sub()
                Dim _H As OzKMHook.MyKeyMouseHook = Hook()
                _FirstClick = False
                For Each _X As Integer In {100, 102}
                    _H.Send(WM_LBUTTONDOWN, HookArgs(_X, 100, "*desktop*", ""))
                    _H.Send(WM_LBUTTONUP, HookArgs(_X, 100, "*desktop*", ""))
                Next
                Assert.True(_FormMain._CMS1.Visible)
                _FormMain._CMS1.Close()
                For Each _X As Integer In {100, 110}
                    _H.Send(WM_LBUTTONDOWN, HookArgs(_X, 100, "*desktop*", ""))
                    _H.Send(WM_LBUTTONUP, HookArgs(_X, 100, "*desktop*", ""))
                Next
                Assert.False(_FormMain._CMS1.Visible)
            End Sub)
    End Sub

    ''' <summary>
    ''' The marker is deleted first, so only a start made here can create it. The wait sits outside
    ''' Run and polls, because the script runs as a separate process.
    ''' </summary>
    <Fact>
    Public Sub J05_ClickOnAFileItemStartsIt()
        NewDesktop()
        Dim _Marker As String = Path.Combine(Dir, "started")
        File.Delete(_Marker)
        Script(Path.Combine(Desk, "run.sh"), _Marker)
        Run(Sub()
                _MakeCheck()
                _SelMI = Item("_MI_DT\_MI_run.sh")
                _MI_MouseDownBase(_SelMI, Mouse(MouseButtons.Left))
            End Sub)
        Assert.True(WaitFor(Function() File.Exists(_Marker)))
    End Sub

    ''' <summary>
    ''' A right mouse-down opens the edit form filled with the item key, the text without extension
    ''' and the full path. After OK and a rebuild the item keeps its key but shows the new text.
    ''' </summary>
    <Fact>
    Public Sub J06_EditRenamesIntoTheDBAndRebuildsASubmenu()
        NewDesktop()
        Directory.CreateDirectory(Path.Combine(Desk, "Dir"))
        File.WriteAllText(Path.Combine(Desk, "a.txt"), "a")
        Run(Sub()
                _MakeCheck()
                _SelMI = Item("_MI_DT\_MI_a.txt")
                _MI_MouseDownBase(_SelMI, Mouse(MouseButtons.Right))
                Assert.Equal("_MI_DT\_MI_a.txt", _FormMenuEdit._TB_Full.Text)
                Assert.Equal("a", _FormMenuEdit._TB_Text.Text)
                Assert.Equal(Path.Combine(Desk, "a.txt"), _FormMenuEdit._TB_File.Text)
                _FormMenuEdit._TB_Text.Text = "renamed"
                _FormMenuEdit._B_OK.PerformClick()
                _MakeCheck()
                Assert.Equal("renamed", Item("_MI_DT\_MI_a.txt").Text)

                ' new.txt is written after the build, so it can reach the Dir submenu only through
                ' ReMake. The wait sits outside Run and also requires _InWork to be False, so the
                ' rebuild may end after the click returns.
                File.WriteAllText(Path.Combine(Desk, "Dir", "new.txt"), "n")
                _SelMI = Item("_MI_DT\_MI_Dir")
                _MI_MouseDownBase(_SelMI, Mouse(MouseButtons.Right))
                _FormMenuEdit._B_ReMake.PerformClick()
            End Sub)
        Assert.True(WaitFor(Function() Item("_MI_DT\_MI_Dir").DropDownItems.Count = 1 AndAlso Not _InWork))
        Run(Sub()
                _MakeCheck()
                Assert.Equal({"new"}, Texts(Item("_MI_DT\_MI_Dir")))
            End Sub)
    End Sub

    ''' <summary>
    ''' The icon file lies in Dir, not on the desktop, and is clicked twice as a desktop icon. It
    ''' must be listed exactly once, both at once and after another build.
    ''' </summary>
    <Fact>
    Public Sub J07_ClickOnADesktopFileIconAddsItOnce()
        NewDesktop()
        Dim _New As String = Path.Combine(Dir, "icon.txt")
        File.WriteAllText(_New, "i")
        Run(Sub()
                _MakeCheck()
                For _I As Integer = 1 To 2
                    Hook.Send(WM_LBUTTONDOWN, HookArgs(50, 50, "*desktop*", _New))
                    Hook.Send(WM_LBUTTONUP, HookArgs(50, 50, "*desktop*", _New))
                Next
                Assert.Equal({"icon"}, Texts(Item("_MI_DT")))
                _MakeCheck()
                Assert.Equal({"icon"}, Texts(Item("_MI_DT")))
            End Sub)
    End Sub

    <Fact>
    Public Sub J08_RightClickOnDesktopIconsShowsEntriesAndPreviews()
        NewDesktop()
        Dim _Fold As String = Path.Combine(Desk, "Fold")
        Directory.CreateDirectory(Path.Combine(_Fold, "Sub"))
        File.WriteAllText(Path.Combine(_Fold, "f.txt"), "f")
        Dim _Png As String = Path.Combine(Desk, "p.png")
        Using _B As New Bitmap(40, 20)
            _B.Save(_Png, Imaging.ImageFormat.Png)
        End Using
        Dim _Txt As String = Path.Combine(Desk, "note.txt")
        Dim _Marker As String = Path.Combine(Dir, "opened")
        File.Delete(_Marker)
        Script(_Txt, _Marker)
        Dim _Click = Sub(_Icon As String)
                         _FormMain._CMS2ClrDlg()
                         Hook.Send(WM_RBUTTONDOWN, HookArgs(60, 60, "*desktop*", _Icon))
                         Hook.Send(WM_RBUTTONUP, HookArgs(60, 60, "*desktop*", _Icon))
                     End Sub
        Run(Sub()
                ' With a preview size of 120, the 40 by 20 PNG must get a 120 by 120 picture and a
                ' 120-wide box, so the preview takes the set size and not the image's own.
                _PreviewSize = 120
                _Click(_Fold)
                Assert.True(_FormMain._CMS2.Visible)
                ' The icon menu's first item lists the folder's entries: the subfolder, then f.txt
                ' without its extension.
                Assert.Equal({"Sub", "f"}, Texts(CType(_FormMain._CMS2.Items(0), ToolStripMenuItem)))
                ' Once the icon menu has closed, a tray click opens the launcher menu again.
                _FormMain._CMS2.Close()
                ' _NI_Click is not public, so it is invoked through reflection with no sender.
                GetType(FormMain).GetMethod("_NI_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(_FormMain, {Nothing, EventArgs.Empty})
                Assert.True(_FormMain._CMS1.Visible)
                _FormMain._CMS1.Close()
                _Click(_Png)
                Assert.Equal(New Size(120, 120), _CurPVPic.PicSize)
                Assert.Equal(120, _CurPVPic.Width)
                _Click(_Txt)
                ' The script was written with LF line ends, and the preview must show them as
                ' CRLF.
                Assert.Equal("#!/bin/sh" & vbCrLf & "touch '" & _Marker & "'" & vbCrLf, _CurPVTxt.TB.Text)
                ' While the pointer is marked as over the text preview, a left press must be
                ' swallowed and, after the release, nothing must be shown. The marker awaited
                ' after Run appears only once note.txt, the previewed script, has run.
                _CurPVTxt.OnMouse = True
                Assert.True(Hook.Send(WM_LBUTTONDOWN, HookArgs(60, 60, "*desktop*", "")))
                Hook.Send(WM_LBUTTONUP, HookArgs(60, 60, "*desktop*", ""))
                Assert.False(_InShow)
            End Sub)
        Assert.True(WaitFor(Function() File.Exists(_Marker)))
    End Sub

    ''' <summary>
    ''' _AdTask is called outside Run. Afterwards the hand-added entry must be gone and the list
    ''' empty, so any window listed on the test machine would fail this test.
    ''' </summary>
    <Fact>
    Public Sub J09_TaskListIsFilledAnewFromEnumWindows()
        Run(Sub()
                _MakeCheck()
                _MI_Task.DropDownItems.Add("stale")
            End Sub)
        _AdTask()
        Run(Sub() Assert.Empty(_MI_Task.DropDownItems.Cast(Of ToolStripItem)))
    End Sub

    <Fact>
    Public Sub J10_SnippetsAreAddedProtectedAndSentToTheFocusedBox()
        NewDesktop()
        Dim _File As String = Path.Combine(Dir, "TalmeTia_定型文.txt")
        File.WriteAllLines(_File, {"Title## hello%ENTER%world", "id %pass:4:abcd%", ""}, Text.Encoding.GetEncoding(932))
        Run(Sub()
                _RqSendTxt = True
                _MakeCheck()
                Clipboard.SetText("clip")
                _AdTask()
                ' The expected menu is the clipboard text, two fixed entries, an empty separator,
                ' then one entry per file line. The titled line shows only its title, and the
                ' password line loses its space.
                Assert.Equal({"clip", "クリップボード↑を定型文に追加", "定型文.txtを再読み込み", "", "Title", "id%pass:4:abcd%", ""}, Texts(_MI_CopyText))
                ' A left click on the add entry appends the clipboard text as a fourth line and
                ' rewrites the password so that abcd is no longer stored in clear.
                _MI_Click_AdCopyText(_MI_CopyText.DropDownItems(1), Mouse(MouseButtons.Left))
                Dim _Lines As String() = File.ReadAllLines(_File, Text.Encoding.GetEncoding(932))
                Assert.Equal(4, _Lines.Length)
                Assert.DoesNotContain("abcd", _Lines(1))
                ' A password may hold "%": its length, not the first "%", ends it.
                Assert.Equal("x %pass:5:a%b%c% y", _DecPas(_EncPas("x %pass:5:a%b%c% y")))
                Assert.Equal("clip", _Lines(3))
                Clipboard.SetText("more")
                _AdTask()
                _MI_Click_AdCopyText(_MI_CopyText.DropDownItems(1), Mouse(MouseButtons.Right))
                Assert.True(_FormAdText.Visible)
                Assert.Equal("more", _FormAdText._TB_AddText.Text)
                _FormAdText.Hide()

                Using _F As New Form
                    Dim _TB As TextBox = FocusedBox(_F)
                    ' Both send modes must type the same text after old: hello, a line break and
                    ' world, then id and the decoded password. Line ends are normalized to CRLF
                    ' before the compare, so LF or CRLF from the box both pass.
                    For Each _Snd As Boolean In {True, False}
                        _RqSndK = _Snd
                        _TB.Text = "old"
                        _TB.Select(3, 0)
                        _MI_Click_SendKeyCode(_MI_CopyText.DropDownItems(4), Mouse(MouseButtons.Left))
                        _MI_Click_SendKeyCode(_MI_CopyText.DropDownItems(5), Mouse(MouseButtons.Left))
                        Application.DoEvents()
                        Assert.Equal("oldhello" & vbCrLf & "worldid abcd", _TB.Text.Replace(vbCr, "").Replace(vbLf, vbCrLf))
                    Next
                End Using
                _RqSndK = True
                _RqSendTxt = False
            End Sub)
    End Sub

    ''' <summary>
    ''' Unchecking Save after Run must leave both tables empty. Save is checked again afterwards
    ''' because _FormOpt is used by later tests.
    ''' </summary>
    <Fact>
    Public Sub J11_OptionsSaveTheSettingsAndSaveOffClearsTheDB()
        NewDesktop()
        File.WriteAllText(Path.Combine(Desk, "a.txt"), "a")
        Run(Sub()
                _MakeCheck()
                _MakeOpt()
                _FormOpt.Show()
                _FormOpt._TB_PreviewSize.Text = "180"
                _FormOpt._B_OK.PerformClick()
                Assert.Contains("Preview Size=180", File.ReadAllText(Path.Combine(Dir, "TalmeTia.txt")))
                _FormOpt._ChkB_Save.Checked = False
            End Sub)
        Assert.Equal(0, Rows("Menu"))
        Assert.Equal(0, Rows("Menu_File"))
        Run(Sub() _FormOpt._ChkB_Save.Checked = True)
    End Sub

    <Fact>
    Public Sub J12_ScrollLockShowsTheRingAndTheOptionMakesItFollow()
        Run(Sub()
                ' 145 is the Windows virtual-key code of Scroll Lock. The ring is centered with
                ' integer halves: a 150-pixel ring with the cursor at x = 500 gives Left 500 - 75
                ' = 425.
                Hook.Send(WM_KEYUP, New OzKMHook.MyHookEventArgs With {.vkCode = 145})
                Assert.True(_FormRing.Visible)
                Assert.Equal(New Point(Cursor.Position.X - _FormRing.Width \ 2, Cursor.Position.Y - _FormRing.Height \ 2), _FormRing.Location)
            End Sub)
        ' Slept outside Run; within these 2.5 seconds the ring must hide itself.
        Thread.Sleep(2500)
        Run(Sub()
                Assert.False(_FormRing.Visible)
                _FormOpt._ChkB_Ring.Checked = True
                ' With the follow option on, a move over another program centers the ring on the
                ' reported point, for example 400 - 150 \ 2 = 325 for a 150-pixel ring.
                Hook.Send(WM_MOUSEMOVE, HookArgs(400, 300, "/usr/bin/app", ""))
                Assert.Equal(New Point(400 - _FormRing.Width \ 2, 300 - _FormRing.Height \ 2), _FormRing.Location)
                _FormOpt._ChkB_Ring.Checked = False
            End Sub)
    End Sub

    ''' <summary>
    ''' The wake time is 4 seconds ahead. In the second pass a thread holds _LockSleep1 from about
    ''' 1.5 to 2.5 seconds in. Each pass must return in under 9 seconds, and the timer handle must
    ''' go back to zero with at least 4 seconds passed.
    ''' </summary>
    <Fact>
    Public Sub J13_SleepArmsTheWakeTimerAndReleasesIt()
        NewDesktop()
        For Each _Held As Boolean In {False, True}
            Dim _Sw As Stopwatch = Stopwatch.StartNew
            _ResumeTime = Now.AddSeconds(4)
            If _Held Then
                ' The answer lock is busy when the worker answers, as while a thread is on its way
                ' into Monitor.Wait: the answer must still arrive.
                Call New Thread(Sub()
                                    Thread.Sleep(1500)
                                    SyncLock _LockSleep1
                                        Thread.Sleep(1000)
                                    End SyncLock
                                End Sub).Start()
            End If
            _Sleep_Resume()
            Assert.True(_Sw.ElapsedMilliseconds < 9000)
            Assert.True(WaitFor(Function() _HTimer = IntPtr.Zero))
            Assert.True(_Sw.ElapsedMilliseconds >= 4000)
        Next
    End Sub

    <Fact>
    Public Sub J14_WheelOverTheMenuIsTakenAsKeys()
        Run(Sub()
                _MakeCheck()
                ' SendInput reads 16-bit key codes, then the flags.
                Assert.Equal(4, Runtime.InteropServices.Marshal.OffsetOf(GetType(KEYBDINPUT), "dwFlags").ToInt32)
                _SelMI = Item("_MI_DT")
                ' With an item selected, one notch down (-120) is swallowed over TalmeTia.exe and
                ' passed on over any other program; only the file name in the path differs.
                Assert.True(Hook.Send(&H20A, New OzKMHook.MyHookEventArgs With {.Delta = -120, .ProcessPath = "\bin\TalmeTia.exe"}))
                Assert.False(Hook.Send(&H20A, New OzKMHook.MyHookEventArgs With {.Delta = -120, .ProcessPath = "\bin\other.exe"}))
                _SelMI = Nothing
            End Sub)
    End Sub

    ''' <summary>
    ''' Clicking Exit must end the UI thread within 5 seconds and leave the tray icon hidden.
    ''' </summary>
    <Fact>
    Public Sub Z15_ExitEntryEndsTheProgram()
        Run(Sub() _MI_Click(Item("_MI_Exit"), Mouse(MouseButtons.Left)))
        Assert.True(Ui._Thread.Join(5000))
        Assert.False(_FormMain._NI.Visible)
    End Sub

End Class
