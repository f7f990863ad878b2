' Runs a tray-resident form that watches system-wide keyboard and mouse input through a hook
' object and turns desktop clicks into its own menus. A right-click on a desktop folder,
' previewable file or .exe is held back, and the second context menu (_CMS2) is built for that
' icon instead. A double-click on empty desktop opens the first menu (_CMS1), and a left-click on
' a file icon adds it to the stored menu list. Scroll Lock switches on a ring that follows the
' cursor until _TimRingCall turns it off again, and while the ring is off a watchdog re-arms the
' hook when it stops reporting movement. Each press handler records whether it let the press
' through, and the matching release handler reads that to treat the release the same way; the *Dlg
' members wrap menu changes so other code can run them through Me.Invoke.
Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.IO
Imports OzKMHook

Public Partial Class FormMain

  ''' <summary>
  ''' Some hook events are wired with Handles clauses and the others in New; this one instance is
  ''' disposed in _FormMain_Close.
  ''' </summary>
  Private WithEvents _MH As New MyKeyMouseHook
  ''' <summary>
  ''' The cursor position and the hook's hover position seen at the previous watchdog check, used to
  ''' spot a hook that has stopped reporting moves.
  ''' </summary>
  Private _PrvChkPoint As Point, _PrvHovPoint As Point
  ''' <summary>
  ''' _TempObj holds the icon target that _IsIconMenu resolved, with shortcuts followed, and _WkExt
  ''' holds that target's lower-case extension.
  ''' </summary>
  Private _TempObj As String, _WkExt As String
  ''' <summary>
  ''' _RBtnDn and _LBtnDn are True when a press was passed on, so the matching release is swallowed
  ''' exactly when its press was.
  ''' </summary>
  Private _IsFile As Boolean, _IsDir As Boolean, _IsExe As Boolean, _IsPV As Boolean, _RBtnDn As Boolean, _LBtnDn As Boolean
  ''' <summary>
  ''' Counts consecutive checks in which the cursor moved but the hook's hover point did not.
  ''' </summary>
  Private _ChkCnt As Integer

  Public Sub New()
    InitializeComponent()
    ' These two handlers have no Handles clause, so this wiring is the only thing that connects
    ' them.
    AddHandler _MH.MouseMove, AddressOf _MH_MouseMove
    AddHandler _MH.RButtonDown, AddressOf _MH_RButtonDown
  End Sub

#Region "Ui Event"
  Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    Try
      AddHandler Me.MouseWheel, AddressOf Me_MouseWheel
      ' On resume _SysResume re-arms the waitable timer.
      AddHandler SystemEvents.PowerModeChanged, AddressOf _SysResume
      ' The hook watchdog runs while the ring, which has its own check, is off.
      _TimChk.Enabled = Not _RqRing
      _SetTopMost()
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub Me_MouseWheel(sender As Object, e As MouseEventArgs)
    Try
      ' Marking the wheel event handled stops the form's own default scrolling.
      CType(e, HandledMouseEventArgs).Handled = True
      If _SelMI Is Nothing Then
        Exit Sub
      End If
      ' The wheel is applied to the list that holds the selected item, which is the drop-down of
      ' its owner item.
      Dim _MI As ToolStripMenuItem = CType(_SelMI.OwnerItem, ToolStripMenuItem)
      If _MI.DropDownItems.Count > 0 Then
        Dim pHwnd As IntPtr = _MI.DropDown.Handle
        If _SelMI.DropDownItems.Count > 0 AndAlso _SelMI.DropDown.Visible Then
          ' Left first closes the submenu that is open under the selected item, so the next key
          ' moves within the parent list.
          PostMessage(pHwnd, WM_KEYDOWN, VK_LEFT, IntPtr.Zero)
        End If
        ' Wheel down posts Down and wheel up posts Up, so one notch moves the selection by one item.
        If e.Delta < 0 Then
          PostMessage(pHwnd, WM_KEYDOWN, VK_DOWN, IntPtr.Zero)
        Else
          PostMessage(pHwnd, WM_KEYDOWN, VK_UP, IntPtr.Zero)
        End If
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _SetTopMost()
    Try
      ' Only the z-order changes, and the form does not take focus.
      SetWindowPos(CInt(Me.Handle), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW Or SWP_NOSENDCHANGING)
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' A positive due time makes SetWaitableTimer treat the value as an absolute UTC file time, here
  ''' one second from now; a period of 0 makes it fire once, and the last argument asks it to wake
  ''' the system. Nothing is re-armed if no timer handle exists.
  ''' </summary>
  Private Sub _SysResume(ByVal sender As Object, ByVal e As PowerModeChangedEventArgs)
    Select Case e.Mode
      Case PowerModes.Resume
        If _HTimer <> IntPtr.Zero Then
          Dim _Lng As Long
          _Lng = Now.AddSeconds(1).ToFileTimeUtc
          _ResumeTime = Now.AddSeconds(1)
          SetWaitableTimer(_HTimer, _Lng, 0, Nothing, Nothing, True)
        End If
    End Select
  End Sub

#End Region
#Region "CMS1 Event"
  ''' <summary>
  ''' Focusing the form and the menu lets keys reach the menu. The _AdTask work runs on a fresh
  ''' thread each time the menu opens, so the opening itself is not held up.
  ''' </summary>
  Private Sub _CMS1_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles _CMS1.Opening
    Try
      Focus()
      Me.Activate()
      _CMS1.Focus()
      _SelMI = Nothing
      _MnuAct = True
      Dim _AdTH As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf _AdTask))
      _AdTH.Start()
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _CMS2_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles _CMS2.Opening
    Try
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _CMS1_Closing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles _CMS1.Closing
    Try
      _MnuAct = False
      ' If the ring was switched off while the menu was open but _RingBak still records it as
      ' wanted, it is shown again.
      If Not _RqRing AndAlso _RingBak Then
        _FormRing.Visible = True
        _RqRing = _RingBak
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _CMS2_Closing(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs) Handles _CMS2.Closing
    Try
      _MnuAct = False
      _CMS2.Visible = False
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "NI Event"
  Private Sub _NI_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _NI.Click
    Try
      If _MnuAct Then
        Exit Sub
      End If
      _MnuAct = True
      _PrvMI = ""
      _RqIdx = -1
      If Not _CMS1.Visible Then
        _CMS1.Visible = True
      End If
      ' TopMost is raised only for the Show call and cleared straight after.
      TopMost = True
      _CMS1.Show(Cursor.Position)
      TopMost = False
      Dim pChkP As Point = Cursor.Position
      ' Same watchdog check as _TimChk_Tick, also run on a tray click. Example: the cursor moves
      ' on two checks in a row while _HovPoint stays put; _ChkCnt goes to 1 and then 2, the hook
      ' is reset, and the counter goes back to 0.
      If pChkP <> _PrvChkPoint AndAlso _HovPoint = _PrvHovPoint Then
        _ChkCnt += 1
        If _ChkCnt Mod 2 = 0 Then
          _HovPoint = pChkP
          _NewHook()
          _ChkCnt = 0
        End If
      Else
        _ChkCnt = 0
      End If
      _PrvChkPoint = pChkP
      _PrvHovPoint = _HovPoint
      ' Restarting the ring's timer makes it count from zero again.
      If _FormRing.Visible Then
        _FormRing._Tim_Rev.Stop()
        _FormRing._Tim_Rev.Start()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "Timer Event"

#End Region
#Region "Rtn"
  ''' <summary>
  ''' A shortcut is first resolved to its target. A missing target does nothing, a text extension
  ''' gets a fixed 210 by 205 text drop-down, and an image or SPI extension gets a picture drop-down
  ''' that is 10 px wider and 5 px taller than the picture. Refreshing and showing _CMS2 go through
  ''' Me.Invoke so they run on the form's thread.
  ''' </summary>
  Friend Sub _ShowPreview(ByVal sender As Object, ByVal e As EventArgs)
    Try
      Dim _MI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
      Dim _Ext As String = Path.GetExtension(_PVSrc).ToLower
      If _Ext = ".lnk" Then
        Dim _Shortcut As IWshRuntimeLibrary.IWshShortcut = CType(_Shell.CreateShortcut(_PVSrc), IWshRuntimeLibrary.IWshShortcut)
        _PVSrc = _Shortcut.TargetPath
        _Ext = Path.GetExtension(_PVSrc).ToLower
      End If
      If Not File.Exists(_PVSrc) Then
      ElseIf Array.IndexOf(_TxtList, _Ext) > -1 Then
        Dim _TST As New _ToolStripText
        _TST.SrcFile = _PVSrc
        _MI.DropDown = New ContextMenuStrip
        CType(_MI.DropDown, ContextMenuStrip).ShowCheckMargin = False
        CType(_MI.DropDown, ContextMenuStrip).ShowImageMargin = False
        _MI.DropDown.AutoSize = False
        _MI.DropDown.Margin = Padding.Empty
        _MI.DropDown.Padding = Padding.Empty
        _MI.DropDown.Width = 210
        _MI.DropDown.Height = 205
        _MI.DropDownItems.Add(_TST)
        Me.Invoke(New _Dlg(AddressOf _CMS2RefreshDlg))
        Me.Invoke(New _Dlg(AddressOf _ShwCMS2Dlg))
      ElseIf Array.IndexOf(_ExtList, _Ext) > -1 OrElse Array.IndexOf(_SPIExtList, _Ext) > -1 Then
        Dim _TSP As New _ToolStripPicture
        _TSP.SrcFile = _PVSrc
        _TSP.PicSize = New Size(_PreviewSize, _PreviewSize)
        _MI.DropDown = New ContextMenuStrip
        CType(_MI.DropDown, ContextMenuStrip).ShowCheckMargin = False
        CType(_MI.DropDown, ContextMenuStrip).ShowImageMargin = False
        _MI.DropDown.AutoSize = False
        _MI.DropDown.Margin = Padding.Empty
        _MI.DropDown.Padding = Padding.Empty
        _MI.DropDown.Width = _TSP.Width + 10
        _MI.DropDown.Height = _TSP.Height + 5
        _MI.DropDownItems.Add(_TSP)
        Me.Invoke(New _Dlg(AddressOf _CMS2RefreshDlg))
        Me.Invoke(New _Dlg(AddressOf _ShwCMS2Dlg))
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

#End Region
#Region "Delegate Rtn"
#Region "NI_Timer"
  ''' <summary>
  ''' Runs while the ring is off. The hook counts as stalled when the cursor moved but _HovPoint,
  ''' which only the hook's MouseMove updates, did not; after every second such check in a row the
  ''' hover point is synced and the hook is reset.
  ''' </summary>
  Private Sub _TimChk_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _TimChk.Tick
    Try
      Dim pChkP As Point = Cursor.Position
      If pChkP <> _PrvChkPoint AndAlso _HovPoint = _PrvHovPoint Then
        _ChkCnt += 1
        If _ChkCnt Mod 2 = 0 Then
          _HovPoint = pChkP
          _NewHook()
          _ChkCnt = 0
        End If
      Else
        _ChkCnt = 0
      End If
      _PrvChkPoint = pChkP
      _PrvHovPoint = _HovPoint
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' A one-shot timer started when the ring is switched on: it stops itself, switches the ring off,
  ''' greys out the ring options and hands control back to the watchdog.
  ''' </summary>
  Private Sub _TimRingCall_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _TimRingCall.Tick
    Try
      _TimRingCall.Stop()
      _RqRing = False
      _RingBak = False
      _FormRing.Visible = False
      With _FormOpt
        ._ChkB_Ring.Checked = False
        ._B_RingCol1.Enabled = False
        ._B_RingCol2.Enabled = False
        ._TB_RingSize.Enabled = False
        ._TB_RingWidth.Enabled = False
        ._TB_RotSpeed.Enabled = False
        ._ChkB_Rot.Enabled = False
      End With
      _FormMain._TimChk.Start()
      _FormRing._Tim_Rev.Stop()
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "_MH"
  Private Sub _MH_KeyDown(sender As Object, e As MyHookEventArgs) Handles _MH.KeyDown
    Try
      ' Scroll Lock: both down and up are swallowed so its toggle state never changes.
      If e.vkCode = Keys.Scroll Then
        e.Handled = True
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _MH_KeyUp(sender As Object, e As MyHookEventArgs) Handles _MH.KeyUp
    Try
      ' The release, not the press, turns the ring on, and only when it is off; pressing again
      ' while the ring is on does nothing. CInt rounds halves to even, so a 101 px wide ring gives
      ' 101 / 2 = 50.5, which becomes 50.
      If e.vkCode = Keys.Scroll Then
        e.Handled = True
        If Not _RqRing Then
          _RqRing = True
          _RingBak = True
          _HovPoint = Cursor.Position
          _FormRing.Location = New Point(_HovPoint.X - CInt(_FormRing.Width / 2), _HovPoint.Y - CInt(_FormRing.Height / 2))
          _FormRing.Visible = _RqRing
          With _FormOpt
            ._ChkB_Ring.Checked = _RqRing
            ._B_RingCol1.Enabled = _RqRing
            ._B_RingCol2.Enabled = _RqRing
            ._TB_RingSize.Enabled = _RqRing
            ._TB_RingWidth.Enabled = _RqRing
            ._TB_RotSpeed.Enabled = _RqRing
            ._ChkB_Rot.Enabled = _RqRing
          End With
          ' The watchdog stops while the ring runs, and _TimRingCall is started to end the ring
          ' later.
          _FormMain._TimChk.Stop()
          _FormRing._Tim_Rev.Start()
          _TimRingCall.Start()
        End If
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _MH_RButtonDown(ByVal sender As Object, ByVal e As MyHookEventArgs)
    Try
      Me._NI.Icon = _NI_IconR
      _InClk = True
      _IsRBDn = True
      _PrvClick = "R"
      _RClickPoint = e.Point
      _RCPBackPoint = e.Point
      ' A press on a desktop icon that gets the icon menu is held back, and so is its release, which
      ' opens the menu; any other press and its release pass.
      _RBtnDn = Not (e.ProcessPath.ToLower = "*desktop*" AndAlso e.IconPath <> "" AndAlso _IsIconMenu(e.IconPath)) OrElse _ThroughRB OrElse _ToDesktop OrElse _LDn OrElse _InShow
      e.Handled = Not _RBtnDn
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Private Sub _MH_MouseMove(ByVal sender As Object, ByVal e As MyHookEventArgs)
    Try
      _HovPoint = e.Point
      ' The ring follows the cursor, hidden over the programs in <No Ring Process>.
      If _RqRing Then
        _FormRing.Location = New Point(_HovPoint.X - CInt(_FormRing.Width / 2), _HovPoint.Y - CInt(_FormRing.Height / 2))
        ' Only the file name of the process is compared, ignoring case.
        _FormRing.Visible = Not _NoRingList.Exists(Function(_S As String) String.Compare(_S, Path.GetFileName(e.ProcessPath), True) = 0)
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ' The icon menu opens only for a folder, a previewable file or an .exe. Other icons keep their
  ' normal right-click behaviour. _TempObj is left as the icon's target.
  Private Function _IsIconMenu(ByVal _Icon As String) As Boolean
    ' Example: a .lnk whose target is a folder ends with _IsDir True and _IsPV False. An existing
    ' .exe starts with _IsPV True, loses it because .exe is in none of the preview lists, and
    ' keeps _IsExe, so the result is True.
    _TempObj = _Icon
    _IsDir = False
    _IsPV = False
    If File.Exists(_TempObj) Then
      _IsPV = True
      If Path.GetExtension(_TempObj).ToLower = ".lnk" Then
        _TempObj = CType(_Shell.CreateShortcut(_TempObj), IWshRuntimeLibrary.IWshShortcut).TargetPath
        If File.Exists(_TempObj) Then
        ElseIf Directory.Exists(_TempObj) Then
          _IsPV = False
          _IsDir = True
        End If
      End If
    ElseIf Directory.Exists(_TempObj) Then
      _IsDir = True
    End If
    _WkExt = Path.GetExtension(_TempObj).ToLower
    ' _IsExe starts from "a file exists" and is then narrowed to the .exe extension.
    _IsExe = _IsPV
    If _IsPV AndAlso Array.IndexOf(_ExtList, _WkExt) = -1 AndAlso Array.IndexOf(_SPIExtList, _WkExt) = -1 AndAlso Array.IndexOf(_TxtList, _WkExt) = -1 Then
      _IsPV = False
    End If
    If _WkExt <> ".exe" Then
      _IsExe = False
    End If
    Return _IsDir OrElse _IsPV OrElse _IsExe
  End Function

  Public Sub _MH_RButtonUp(ByVal sender As Object, ByVal e As MyHookEventArgs) Handles _MH.RButtonUp
    Try
      Try
        If _InWork Then
          Me._NI.Icon = _NI_IconD
        Else
          Me._NI.Icon = _NI_Icon
        End If
        ' Mirrors the press: a press held back in _MH_RButtonDown has its release held back too,
        ' and _RBtnDn is reset for the next click.
        If Not _RBtnDn Then
          e.Handled = True
        End If
        _RBtnDn = False
        ' The pass-through flags cover one click only and are cleared here; while the left button
        ' is down nothing else is done.
        If _ThroughRB OrElse _ToDesktop Then
          _ThroughRB = False
          _ToDesktop = False
        ElseIf _LDn Then
        Else
          _IsRBDn = False
          If Not _InShow Then
            ' _IsIconMenu is called again so _TempObj is fresh for the submenu built from it.
            If e.ProcessPath.ToLower = "*desktop*" AndAlso e.IconPath <> "" Then
              If _IsIconMenu(e.IconPath) Then
                _CMS2.Show(_RClickPoint.X, _RClickPoint.Y)
                _MnuAct = True
                _DTIconSubMenu(_TempObj)
              End If
            End If
          Else
            _InShow = False
            If _DTIcon Then
              ' With a preview showing, the right-click counts only when the cursor is over the
              ' active preview, text or picture as _PVTxt says; otherwise Exit Try skips it, and
              ' Finally still clears _InClk.
              If _PVTxt AndAlso _CurPVTxt IsNot Nothing AndAlso _CurPVTxt.OnMouse Then
              ElseIf Not _PVTxt AndAlso _CurPVPic IsNot Nothing AndAlso _CurPVPic.OnMouse Then
              Else
                Exit Try
              End If
            Else
              Exit Try
            End If
            ' _RClick runs at the point where the button was pressed.
            _RClickPoint = _RCPBackPoint
            _RClick()
          End If
        End If
      Catch ex As Exception
        _LogOut(ex)
      End Try
    Finally
      _InClk = False
    End Try
  End Sub

  Public Sub _MH_LButtonDown(ByVal sender As Object, ByVal e As MyHookEventArgs) Handles _MH.LButtonDown
    Try
      Me._NI.Icon = _NI_IconL
      _LBtnDn = True
      _IsLBDn = True
      _PrvClick = "L"
      ' A press on the open preview is swallowed, and clearing _LBtnDn makes its release swallowed
      ' as well. AndAlso binds tighter than OrElse, so each side pairs the preview kind with its
      ' own OnMouse check.
      If _InShow Then
        If _PVTxt AndAlso _CurPVTxt.OnMouse OrElse Not _PVTxt AndAlso _CurPVPic.OnMouse Then
          e.Handled = True
          _LBtnDn = False
          Exit Sub
        End If
      End If
      ' A click outside this process closes whichever menu is open; only when no menu is open does
      ' the click count toward desktop handling and set _LDn.
      If _CMS1.Visible Then
        If Not e.ProcessPath.ToLower.EndsWith("\" & _MyPrcName.ToLower) Then
          _CMS1.Hide()
        End If
      ElseIf _CMS2 IsNot Nothing AndAlso _CMS2.Visible Then
        If Not e.ProcessPath.ToLower.EndsWith("\" & _MyPrcName.ToLower) Then
          _InShow = False
          _CMS2.Hide()
        End If
      Else
        If e.ProcessPath.ToLower = "*desktop*" Then
          If e.IconPath = "" Then
            If Not _FirstClick Then
              _FirstClick = True
              _FT = Now
              _FCPoint = e.Point
            Else
              ' Two clicks on empty desktop make a double-click when they are under 5 px apart and
              ' under 500 ms apart. Example: clicks at (100,100) and (103,104) are 5 px apart, so
              ' the second click starts a new pair instead.
              Dim _Dist As Integer = CInt(Math.Sqrt((e.Point.X - _FCPoint.X) ^ 2 + (e.Point.Y - _FCPoint.Y) ^ 2))
              If _Dist < 5 AndAlso Now.Subtract(_FT).TotalMilliseconds < 500 Then
                _DblClick = True
                _FirstClick = False
              Else
                _FirstClick = True
                _FT = Now
                _FCPoint = e.Point
              End If
            End If
          ElseIf File.Exists(e.IconPath) Then
            ' A left-click on a desktop file icon registers that file in the menu list.
            _ChkNewIcon(e.IconPath)
          End If
        End If
        _LDn = True
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _MH_LButtonUp(ByVal sender As Object, ByVal e As MyHookEventArgs) Handles _MH.LButtonUp
    Try
      Try
        Dim _pFile As New Process
        If Me._NI IsNot Nothing Then
          If _InWork Then
            Me._NI.Icon = _NI_IconD
          Else
            Me._NI.Icon = _NI_Icon
          End If
        End If
        If Not _LBtnDn Then
          e.Handled = True
        End If
        _LBtnDn = False
        ' A double-click found in _MH_LButtonDown opens the first menu on release; a release over
        ' the open preview opens _PVFile with its default handler.
        If _DblClick Then
          _DblClick = False
          _ShowCMS1()
        ElseIf _InShow Then
          If _PVTxt AndAlso _CurPVTxt.OnMouse Then
          ElseIf Not _PVTxt AndAlso _CurPVPic.OnMouse Then
          Else
            Exit Try
          End If
          _InShow = False
          _pFile.StartInfo.FileName = _PVFile
          _pFile.Start()
          _pFile.Dispose()
        End If
      Catch ex As Exception
        _LogOut(ex)
      End Try
    Finally
      _IsLBDn = False
      _LDn = False
    End Try
  End Sub

  Public Sub _MH_MouseWheel(ByVal sender As Object, ByVal e As MyHookEventArgs) Handles _MH.MouseWheel
    Try
      ' Only the wheel over this process's own menus is taken over, turned into Down or Up keys
      ' while a menu item is selected.
      If e.ProcessPath.ToLower.EndsWith("\" & _MyPrcName.ToLower) AndAlso (_SelMI IsNot Nothing OrElse _BaseMI IsNot Nothing) Then
        e.Handled = True
        If (e.Delta < 0) Then
          _SndKey(Keys.Down)
        Else
          _SndKey(Keys.Up)
        End If
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Each _NISetTT method shows a fixed tray balloon for 4 seconds.
  ''' </summary>
  Public Sub _NISetTT1()
    Try
      _NI.ShowBalloonTip(4000, "TalmeTia", "書込みが終了しました", ToolTipIcon.None)
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _NISetTT2()
    Try
      _NI.ShowBalloonTip(4000, "TalmeTia", "フックをリセットしました", ToolTipIcon.None)
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _NISetTT3()
    Try
      _NI.ShowBalloonTip(4000, "TalmeTia", "クリアしました", ToolTipIcon.None)
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _SetNIIconD()
    Try
      _NI.Icon = _NI_IconD
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _SetNIIconN()
    Try
      _NI.Icon = _NI_Icon
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "Timer"
  ''' <summary>
  ''' Setting CheckMouse off and back on is the reset step the watchdog and tray click rely on;
  ''' MoveEvent is set afterwards so MouseMove events keep coming.
  ''' </summary>
  Public Sub _NewHook()
    Try
      _MH.CheckMouse = False
      _MH.CheckMouse = True
      _MH.MoveEvent = True
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "_ChkNewIcon"
  Public Sub _ChkNewIcon(ByVal _Path As String)
    Try
      Dim _VMI As _VMenuItem = Nothing
      Dim _StrcP As New _StrcParm
      ' The tag depends only on the file name, for example D:\w\a.txt gives _MI_DT\_MI_a.txt. A
      ' file is skipped when an item already has that tag or its stored path matches, ignoring
      ' case.
      Dim _Tag As String = "_MI_DT\_MI_" & Path.GetFileName(_Path)
      For Each _VMI In _VMenuItemList1
        If _VMI._Tag = _Tag OrElse _DctMenuFile1.ContainsKey(_VMI._Tag) AndAlso _DctMenuFile1.Item(_VMI._Tag).ToLower = _Path.ToLower Then
          Exit Sub
        End If
      Next
      _DctMenuFile1.Add(_Tag, _Path)
      _VMI = Nothing
      _VMI._Name = "_MI_" & Path.GetFileName(_Path)
      _VMI._Text = Path.GetFileNameWithoutExtension(_Path)
      _VMI._Tag = _Tag
      _VMI._IsDir = False
      _VMI._IsSep = False
      _VMI._IsLink = False
      _VMI._IsTop = False
      _VMI._IsDmy = False
      _VMI._Image = Nothing
      Try
        ' The icon is cut down to 16 by 16, and the first image seen for each extension is cached
        ' in _DctExtImg. If icon extraction fails, the item is still added, with no image.
        Dim _SrcIcon As Icon = Icon.ExtractAssociatedIcon(_Path)
        Dim _Icon As New Icon(_SrcIcon, 16, 16)
        _VMI._Image = _Icon.ToBitmap
        If Not _DctExtImg.ContainsKey(Path.GetExtension(_Path).ToLower) Then
          _DctExtImg.Add(Path.GetExtension(_Path).ToLower, _VMI._Image)
        End If
        _Icon.Dispose()
        _SrcIcon.Dispose()
      Catch exIcon As Exception
      End Try
      ' The item goes into list 1, gets a menu item and submenu entry, and the database is written
      ' at once, so each new icon is saved by itself.
      _AddVMI(_VMI, 1)
      _StrcP._MenuItem = _GetMI(_VMI, 1, 1)
      _StrcP._AddObj = _Path
      _StrcP._Target = 1
      _AddSubMI(_StrcP)
      _WriteDB()
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "MI"
  ''' <summary>
  ''' Clears _IsPreview before opening the item's drop-down.
  ''' </summary>
  Public Sub _DDShowDlg(ByVal _MI As Object)
    Try
      If _MI IsNot Nothing AndAlso TypeOf _MI Is ToolStripMenuItem Then
        _IsPreview = False
        CType(_MI, ToolStripMenuItem).DropDown.Show()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _MIDDClrDlg(ByVal _MI As Object)
    Try
      If _MI IsNot Nothing AndAlso TypeOf _MI Is ToolStripMenuItem Then
        CType(_MI, ToolStripMenuItem).DropDownItems.Clear()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _MIAddDDDlg(ByVal _BaseTSMI As ToolStripMenuItem, ByVal _SubTSMI As ToolStripMenuItem)
    Try
      If _BaseTSMI IsNot Nothing AndAlso _SubTSMI IsNot Nothing Then
        _BaseTSMI.DropDownItems.Add(_SubTSMI)
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _MIAddDDDlg2(ByVal _BaseTSMI As ToolStripMenuItem, ByVal _MISep As ToolStripSeparator)
    Try
      If _BaseTSMI IsNot Nothing AndAlso _MISep IsNot Nothing Then
        _BaseTSMI.DropDownItems.Add(_MISep)
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' The tray icon is hidden and the hook disposed before closing, so the hook sends no callbacks
  ''' into a closed form.
  ''' </summary>
  Public Sub _FormMain_Close()
    Try
      _NI.Visible = False
      _MH.Dispose()
      Close()
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub
#End Region
#Region "CMS1"
  Public Sub _CMS1AddDlg(ByVal _MI As Object)
    Try
      If _MI Is Nothing OrElse _CMS1 Is Nothing Then
        Exit Sub
      End If
      ' References to the task, copy-text and SM items are kept when they are added, looked up by
      ' Name. Anything not matched by type is cast to an item array; a failed cast is caught and
      ' logged.
      If TypeOf _MI Is ToolStripMenuItem Then
        Dim _TSMI As ToolStripMenuItem = CType(_MI, ToolStripMenuItem)
        If _TSMI.Name = "_MI_Tsk" Then
          _MI_Task = _TSMI
        ElseIf _TSMI.Name = "_MI_CpTxt" Then
          _MI_CopyText = _TSMI
        ElseIf _TSMI.Name = "_MI_SM" Then
          _MI_SM = _TSMI
        End If
        _CMS1.Items.Add(_TSMI)
      ElseIf TypeOf _MI Is ToolStripSeparator Then
        _CMS1.Items.Add(CType(_MI, ToolStripSeparator))
      ElseIf TypeOf _MI Is _ToolStripText Then
        _CMS1.Items.Add(CType(_MI, _ToolStripText))
      ElseIf TypeOf _MI Is _ToolStripPicture Then
        _CMS1.Items.Add(CType(_MI, _ToolStripPicture))
      Else
        _CMS1.Items.AddRange(CType(_MI, ToolStripItem()))
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _CMS1ClrDlg()
    Try
      If _CMS1 IsNot Nothing Then
        _CMS1.Items.Clear()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _CMS1RefreshDlg()
    Try
      If _CMS1 IsNot Nothing Then
        _CMS1.Refresh()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _CMS1HideDlg()
    Try
      If _CMS1 IsNot Nothing AndAlso _CMS1.Visible Then
        _CMS1.Hide()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Function _FuncGetCMS1Dlg() As ContextMenuStrip
    Return _CMS1
  End Function

  Public Function _FuncGetCMS1VisDlg() As Boolean
    Return _CMS1.Visible
  End Function
#End Region
#Region "CMS2"
  Public Sub _ShwCMS2Dlg()
    Try
      _IsPreview = False
      Cursor.Current = Cursors.Default
      If _CMS2 IsNot Nothing Then
        _CMS2.Show(_RClickPoint.X, _RClickPoint.Y)
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Same dispatch by type as _CMS1AddDlg, without keeping named references.
  ''' </summary>
  Public Sub _CMS2AddDlg(ByVal _MI As Object)
    Try
      If _MI Is Nothing OrElse _CMS2 Is Nothing Then
        Exit Sub
      End If
      If TypeOf _MI Is ToolStripMenuItem Then
        _CMS2.Items.Add(CType(_MI, ToolStripMenuItem))
      ElseIf TypeOf _MI Is ToolStripSeparator Then
        _CMS2.Items.Add(CType(_MI, ToolStripSeparator))
      ElseIf TypeOf _MI Is _ToolStripText Then
        _CMS2.Items.Add(CType(_MI, _ToolStripText))
      ElseIf TypeOf _MI Is _ToolStripPicture Then
        _CMS2.Items.Add(CType(_MI, _ToolStripPicture))
      Else
        _CMS2.Items.AddRange(CType(_MI, ToolStripItem()))
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Clearing also ends any preview and restores AutoSize, which _CMS2MgnDlg turns off.
  ''' </summary>
  Public Sub _CMS2ClrDlg()
    Try
      _InShow = False
      If _CMS2 IsNot Nothing Then
        _CMS2.Items.Clear()
        _CMS2.AutoSize = True
        _CMS2.Hide()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Sub _CMS2RefreshDlg()
    Try
      If _CMS2 IsNot Nothing Then
        _CMS2.Refresh()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub


  Public Sub _CMS2HideDlg()
    Try
      If _CMS2 IsNot Nothing AndAlso _CMS2.Visible Then
        _InShow = False
        _CMS2.Hide()
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Fixed-size layout with no margins and a transparent background, used when _CMS2 holds a
  ''' preview.
  ''' </summary>
  Public Sub _CMS2MgnDlg(ByVal _W As Integer, ByVal _H As Integer)
    Try
      If _CMS2 IsNot Nothing Then
        _CMS2.ShowCheckMargin = False
        _CMS2.ShowImageMargin = False
        _CMS2.AutoSize = False
        _CMS2.Margin = Padding.Empty
        _CMS2.Padding = Padding.Empty
        _CMS2.Width = _W
        _CMS2.Height = _H
        _CMS2.BackColor = Color.Transparent
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Puts _CMS2 back to the normal auto-sized menu layout with an image margin.
  ''' </summary>
  Public Sub _CMS2MgnDlg2()
    Try
      If _CMS2 IsNot Nothing Then
        _CMS2.ShowCheckMargin = False
        _CMS2.ShowImageMargin = True
        _CMS2.AutoSize = True
        _CMS2.Margin = Padding.Empty
        _CMS2.Padding = Padding.Empty
      End If
    Catch ex As Exception
      _LogOut(ex)
    End Try
  End Sub

  Public Function _FuncGetCMS2Dlg() As ContextMenuStrip
    Return _CMS2
  End Function

  Public Function _FuncGetCMS2VisDlg() As Boolean
    Return _CMS2.Visible
  End Function
#End Region
#End Region
End Class
