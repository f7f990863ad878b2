Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Data.SQLite

Partial Module Module1

#Region "メニュー作成"

    ''' <summary>
    ''' The worker: waits until _FormMain has its window (so settings are read and Invoke works),
    ''' builds the menu with _MakeCheck, then serves the rebuild requests that FormMenuEdit queues
    ''' on _Q_MI and pulses on _LockObjQ, writing the DB after each one. Menu items are made on the
    ''' UI thread, where their drop-downs must be created.
    ''' </summary>
    Private Sub _BGW_MenuItem_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles _BGW_MenuItem.DoWork
        Dim _Parm As _StrcParm

        Try
            Do Until _FormMain.IsHandleCreated OrElse _BGW_MenuItem.CancellationPending
                Thread.Sleep(50)
            Loop
            _SetInWork(True)
            _UI(New _Dlg(AddressOf _MakeCheck))
            _SetInWork(False)

            Do Until _BGW_MenuItem.CancellationPending
                SyncLock _LockObjQ
                    If _Q_MI.Count = 0 Then Monitor.Wait(_LockObjQ, 1000)
                    If _Q_MI.Count = 0 Then Continue Do
                    _Parm = _Q_MI.Dequeue
                End SyncLock
                _SetInWork(True)
                _UI(New _Dlg(Sub() _AddSubMI(_Parm)))
                If _ReMake Then
                    _ReMake = False
                    _IsDirty = False
                    _WriteDB()
                End If
                _SetInWork(False)
            Loop

        Catch ex As ThreadAbortException
            ' The program is ending while the worker waits.
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' While the worker builds, the tray shows the _NI_IconD icon.
    ''' </summary>
    Private Sub _SetInWork(ByVal _Flag As Boolean)
        _InWork = _Flag
        If _Flag Then
            _UI(New _Dlg(AddressOf _FormMain._SetNIIconD))
        Else
            _UI(New _Dlg(AddressOf _FormMain._SetNIIconN))
        End If
    End Sub

    ''' <summary>
    ''' Runs UI work on _FormMain's thread: through Invoke from another thread, directly otherwise.
    ''' </summary>
    Private Sub _UI(ByVal _D As [Delegate], ByVal ParamArray _Args() As Object)
        If _FormMain.InvokeRequired Then
            _FormMain.Invoke(_D, _Args)
        Else
            _D.DynamicInvoke(_Args)
        End If
    End Sub

    ''' <summary>
    ''' Builds the menu from the folders: task list, snippets (only with send text on), Desktop,
    ''' Programs, Startup, Administrative Tools, Accessories, Other with the Control Panel, then the
    ''' options, sleep and exit entries. The result is saved with _WriteDB.
    ''' </summary>
    Public Sub _MakeFirst()
        Dim _Dir As String

        Try
            _ClrMenu()

            _AddTopMI("_MI_Tsk", "タスク", False)
            _AddTopMI("_Sep_1", "-", False)
            _AddSubMI(_AddTopMI("_MI_DT", "デスクトップ", True), "_MI_DT")
            _AddSubMI(_AddTopMI("_MI_SM", "プログラム", True), "_MI_SM")
            ' Each of these gathers the all-users and current-user folders, in both spellings.
            For Each _Dir In _StrUp
                _AddSubMI(_AddTopMI("_MI_StartUp", "スタートアップ", True), _Dir)
            Next
            For Each _Dir In _AdmTl
                _AddSubMI(_AddTopMI("_MI_AdminTool", "管理ツール", True), _Dir)
            Next
            For Each _Dir In _Acc
                _AddSubMI(_AddTopMI("_MI_Accessories", "アクセサリ", True), _Dir)
            Next
            _AddTopMI("_MI_Other", "その他", True)
            _AddVMI(New _VMenuItem("_MI_CtrlPanel", "コントロールパネル", "_MI_Other\_MI_CtrlPanel", _SysIcon.ToBitmap, False, True, False, False, False), 1)
            _AddTopMI("_Sep_2", "-", False)
            _AddTopMI("_MI_Opt", "オプション", False)
            _AddTopMI("_MI_Sleep", "スリープ", False)
            _AddTopMI("_MI_Exit", "終了", False)

            _MI2VMI(1)
            _WriteDB()
            _AddCpTxtMI()

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a top item of _CMS1 once and returns it; a name starting with "_Sep" is a separator.
    ''' </summary>
    Private Function _AddTopMI(ByVal _Name As String, ByVal _Text As String, ByVal _IsDir As Boolean) As ToolStripMenuItem
        Dim _VMI As New _VMenuItem(_Name, _Text, _Name, Nothing, _Name.StartsWith("_Sep"), _IsDir, False, True, False)

        If _IsDir Then _VMI._Image = _FolderIcon.ToBitmap
        If Not _FndVMI(_Name, 1) Then
            _AddVMI(_VMI, 1)
        End If
        Return _GetMI(_VMI, 0, 1)
    End Function

    Private Sub _AddSubMI(ByVal _MI As ToolStripMenuItem, ByVal _Obj As String)
        Dim _Parm As _StrcParm

        _Parm._MenuItem = _MI
        _Parm._AddObj = _Obj
        _Parm._Target = 1
        _AddSubMI(_Parm)
    End Sub

    ''' <summary>
    ''' The snippet menu follows the option, not the DB: while it is on, _MI_CpTxt stands after the
    ''' task list, filled by _AdTask when the menu opens.
    ''' </summary>
    Private Sub _AddCpTxtMI()
        Dim _MI As ToolStripMenuItem

        If Not _RqSendTxt Then Exit Sub
        _MI = New ToolStripMenuItem("定型文") With {.Name = "_MI_CpTxt", .Tag = "_MI_CpTxt"}
        _MI_CopyText = _MI
        _UI(New _Dlg(Sub() _FormMain._CMS1.Items.Insert(Math.Min(1, _FormMain._CMS1.Items.Count), _MI)))
    End Sub

    ''' <summary>
    ''' Empties _CMS1 and everything that mirrors it, so a rebuild does not add the menu twice.
    ''' </summary>
    Private Sub _ClrMenu()
        _TSIList.Clear()
        _VMenuItemList1.Clear()
        _DctMenuFile1.Clear()
        _MI_CopyText = Nothing
        _UI(New _Dlg(AddressOf _FormMain._CMS1ClrDlg))
    End Sub

    ''' <summary>
    ''' Adds _VMI to the list chosen by _Tgt and makes its menu item under the item its tag points
    ''' to; a tag without "\" makes a top item of _CMS1 (1) or _CMS2 (other).
    ''' </summary>
    Public Sub _AddVMI(ByVal _VMI As _VMenuItem, ByVal _Tgt As Integer)
        Dim _TSI As ToolStripItem
        Dim _MIP As ToolStripMenuItem

        Try
            If _Tgt = 1 Then
                If _VMenuItemList1.IndexOf(_VMI) = -1 Then _VMenuItemList1.Add(_VMI)
            Else
                If _VMenuItemList2.IndexOf(_VMI) = -1 Then _VMenuItemList2.Add(_VMI)
            End If

            _TSI = _MakeMI(_VMI, _Tgt)
            If _VMI._Tag.IndexOf("\"c) = -1 Then
                If _Tgt = 1 Then
                    _TSIList.Add(_TSI)
                    _UI(New _DlgMI(AddressOf _FormMain._CMS1AddDlg), _TSI)
                Else
                    _UI(New _DlgMI(AddressOf _FormMain._CMS2AddDlg), _TSI)
                End If
            Else
                _MIP = _GetMI(_VMI, 1, _Tgt)
                If TypeOf _TSI Is ToolStripMenuItem Then
                    _UI(New _DlgMIMI(AddressOf _FormMain._MIAddDDDlg), _MIP, _TSI)
                Else
                    _UI(New _DlgMIMI2(AddressOf _FormMain._MIAddDDDlg2), _MIP, _TSI)
                End If
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the menu item for _VMI with the item handlers; its Tag is the full tag.
    ''' </summary>
    Private Function _MakeMI(ByVal _VMI As _VMenuItem, ByVal _Tgt As Integer) As ToolStripItem
        Dim _MI As ToolStripMenuItem

        If _VMI._IsSep Then
            Return New ToolStripSeparator With {.Name = _VMI._Name}
        End If
        _MI = New ToolStripMenuItem(_VMI._Text, _VMI._Image)
        _MI.Name = _VMI._Name
        _MI.Tag = _VMI._Tag
        _SetMIEvent(_MI, _Tgt)
        Return _MI
    End Function

    Private Sub _SetMIEvent(ByVal _MI As ToolStripMenuItem, ByVal _Tgt As Integer)
        AddHandler _MI.MouseDown, AddressOf _MI_MouseDownBase
        AddHandler _MI.Paint, AddressOf _MI_Paint
        AddHandler _MI.MouseEnter, AddressOf _MI_MouseEnterBase
        AddHandler _MI.MouseLeave, AddressOf _MI_MouseLeaveBase
        ' In the desktop icon menu a right click passes on to the icon.
        If _Tgt <> 1 Then AddHandler _MI.MouseUp, AddressOf _MI_MouseUp
    End Sub

    ''' <summary>
    ''' Walks _VMI's tag down _CMS1 (1) or _CMS2 (other) by item names and returns the item (_Mode
    ''' 0) or its parent (1); Nothing when a name is not found or a top item has no parent item.
    ''' </summary>
    Public Function _GetMI(ByVal _VMI As _VMenuItem, ByVal _Mode As Integer, ByVal _Tgt As Integer) As ToolStripMenuItem
        Dim _Tags() As String
        Dim _Items As ToolStripItemCollection
        Dim _MI As ToolStripMenuItem = Nothing
        Dim _I As Integer

        Try
            _Tags = _VMI._Tag.Split("\"c)
            If _Tgt = 1 Then
                _Items = _FormMain._CMS1.Items
            Else
                _Items = _FormMain._CMS2.Items
            End If
            For _I = 0 To _Tags.Length - 1 - _Mode
                _MI = TryCast(_Items(_Tags(_I)), ToolStripMenuItem)
                If _MI Is Nothing Then Return Nothing
                _Items = _MI.DropDownItems
            Next
            Return _MI

        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills _Parm._MenuItem with the entries of folder _Parm._AddObj ("_MI_DT" and "_MI_SM" stand
    ''' for the current-user and all-users Desktop and Programs), folders first, each folder as a
    ''' submenu filled the same way. A plain file or a missing folder adds nothing.
    ''' </summary>
    Public Sub _AddSubMI(ByVal _Parm As _StrcParm)
        Dim _Srcs() As String
        Dim _Src As String
        Dim _Ent As String
        Dim _Lnk As String
        Dim _VMI As _VMenuItem
        Dim _Dct As Dictionary(Of String, String)
        Dim _Sub As _StrcParm

        Try
            If _Parm._MenuItem Is Nothing Then Exit Sub
            Select Case _Parm._AddObj
                Case "_MI_DT"
                    _Srcs = {_CUDskTop, _AllDskTop}
                Case "_MI_SM"
                    _Srcs = {_CUPgm, _AllPgm}
                Case Else
                    _Srcs = {_Parm._AddObj}
            End Select
            If _Parm._Target = 1 Then _Dct = _DctMenuFile1 Else _Dct = _DctMenuFile2

            For Each _Src In _Srcs
                If String.IsNullOrEmpty(_Src) OrElse Not (Directory.Exists(_Src) OrElse File.Exists(_Src)) Then Continue For
                For Each _Ent In _GetSubDir(_Src)
                    _VMI = New _VMenuItem
                    _VMI._Name = "_MI_" & Path.GetFileName(_Ent)
                    _VMI._Tag = _ChgStr(_Parm._MenuItem.Tag) & "\" & _VMI._Name
                    _VMI._Text = Path.GetFileNameWithoutExtension(_Ent)
                    _VMI._IsDir = Directory.Exists(_Ent)
                    If _VMI._IsDir Then
                        _VMI._Text = Path.GetFileName(_Ent)
                        _VMI._Image = _FolderIcon.ToBitmap
                    ElseIf Path.GetExtension(_Ent).ToLower = ".lnk" Then
                        _Lnk = CType(_Shell.CreateShortcut(_Ent), IWshRuntimeLibrary.IWshShortcut).TargetPath
                        _VMI._IsLink = Directory.Exists(_Lnk)
                        _VMI._IsDir = _VMI._IsLink
                    End If
                    If _VMI._IsLink Then
                        _VMI._Image = _LinkFolderIcon.ToBitmap
                    ElseIf Not _VMI._IsDir Then
                        _VMI._Image = _GetFileImg(_Ent)
                    End If
                    ' The same name in the current-user and all-users folder is listed once.
                    If _FndVMI(_VMI._Tag, _Parm._Target) Then Continue For
                    _Dct(_VMI._Tag) = _Ent
                    _AddVMI(_VMI, _Parm._Target)
                    If _VMI._IsDir Then
                        _Sub._MenuItem = _GetMI(_VMI, 0, _Parm._Target)
                        _Sub._AddObj = _Ent
                        _Sub._Target = _Parm._Target
                        _AddSubMI(_Sub)
                    End If
                Next
            Next

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The file's own 16 x 16 icon; Nothing when it cannot be had.
    ''' </summary>
    Private Function _GetFileImg(ByVal _File As String) As Image
        Try
            Using _Icon As New Icon(Icon.ExtractAssociatedIcon(_File), 16, 16)
                Return _Icon.ToBitmap
            End Using
        Catch exIcon As Exception
        End Try
        Return Nothing
    End Function

#End Region

#Region "DB"

    Private Function _OpenDB() As SQLiteConnection
        Dim _SLC As New SQLiteConnection("Version=3;Data Source=" & _MyPath & "\TalmeTia_Menu.sqlite;New=True;Compress=True;")

        _SLC.Open()
        Using _SLCMD As New SQLiteCommand("Create Table If Not Exists Menu (Idx Integer, Name Text, Text Text, Tag Text, Image Blob, IsSep Integer, IsDir Integer, IsLink Integer, IsTop Integer, IsDmy Integer); Create Table If Not Exists Menu_File (Tag Text, Path Text)", _SLC)
            _SLCMD.ExecuteNonQuery()
        End Using
        Return _SLC
    End Function

    ''' <summary>
    ''' Saves _VMenuItemList1 (in menu order, images as bytes) to table Menu and _DctMenuFile1 to
    ''' Menu_File, replacing what was there. Nothing is written while Save is off.
    ''' </summary>
    Public Sub _WriteDB()
        Dim _IC As New ImageConverter
        Dim _I As Integer
        Dim _VMI As _VMenuItem

        Try
            If Not _RqSave Then Exit Sub
            SyncLock _LockObjWork
                Using _SLC As SQLiteConnection = _OpenDB(), _Tr As SQLiteTransaction = _SLC.BeginTransaction
                    Using _SLCMD As New SQLiteCommand("Delete From Menu; Delete From Menu_File", _SLC, _Tr)
                        _SLCMD.ExecuteNonQuery()
                    End Using
                    Using _SLCMD As New SQLiteCommand("Insert Into Menu Values (@Idx, @Name, @Text, @Tag, @Image, @IsSep, @IsDir, @IsLink, @IsTop, @IsDmy)", _SLC, _Tr)
                        For _I = 0 To _VMenuItemList1.Count - 1
                            _VMI = _VMenuItemList1(_I)
                            _SLCMD.Parameters.Clear()
                            _SLCMD.Parameters.AddWithValue("@Idx", _I)
                            _SLCMD.Parameters.AddWithValue("@Name", _VMI._Name)
                            _SLCMD.Parameters.AddWithValue("@Text", _VMI._Text)
                            _SLCMD.Parameters.AddWithValue("@Tag", _VMI._Tag)
                            If _VMI._Image Is Nothing Then
                                _SLCMD.Parameters.AddWithValue("@Image", DBNull.Value)
                            Else
                                _SLCMD.Parameters.AddWithValue("@Image", _IC.ConvertTo(_VMI._Image, GetType(Byte())))
                            End If
                            _SLCMD.Parameters.AddWithValue("@IsSep", _VMI._IsSep)
                            _SLCMD.Parameters.AddWithValue("@IsDir", _VMI._IsDir)
                            _SLCMD.Parameters.AddWithValue("@IsLink", _VMI._IsLink)
                            _SLCMD.Parameters.AddWithValue("@IsTop", _VMI._IsTop)
                            _SLCMD.Parameters.AddWithValue("@IsDmy", _VMI._IsDmy)
                            _SLCMD.ExecuteNonQuery()
                        Next
                    End Using
                    Using _SLCMD As New SQLiteCommand("Insert Into Menu_File Values (@Tag, @Path)", _SLC, _Tr)
                        For Each _KV As KeyValuePair(Of String, String) In _DctMenuFile1
                            _SLCMD.Parameters.Clear()
                            _SLCMD.Parameters.AddWithValue("@Tag", _KV.Key)
                            _SLCMD.Parameters.AddWithValue("@Path", _KV.Value)
                            _SLCMD.ExecuteNonQuery()
                        Next
                    End Using
                    _Tr.Commit()
                End Using
            End SyncLock

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds _CMS1 from tables Menu and Menu_File: top rows become items of _CMS1, the others
    ''' are placed under their parent by _AddReadMISub.
    ''' </summary>
    Public Sub _ReadDB()
        Dim _IC As New ImageConverter
        Dim _VMI As _VMenuItem
        Dim _TSI As ToolStripItem

        Try
            _ClrMenu()
            SyncLock _LockObjWork
                Using _SLC As SQLiteConnection = _OpenDB()
                    Using _SLCMD As New SQLiteCommand("Select Name, Text, Tag, Image, IsSep, IsDir, IsLink, IsTop, IsDmy From Menu Order By Idx", _SLC), _DR As SQLiteDataReader = _SLCMD.ExecuteReader
                        Do While _DR.Read
                            _VMI = New _VMenuItem(_ChgStr(_DR(0)), _ChgStr(_DR(1)), _ChgStr(_DR(2)), Nothing, CBool(_DR(4)), CBool(_DR(5)), CBool(_DR(6)), CBool(_DR(7)), CBool(_DR(8)))
                            If _VMI._Tag.Split("\"c)(0) = "_MI_CpTxt" Then Continue Do
                            If Not IsDBNull(_DR(3)) Then
                                _VMI._Image = CType(_IC.ConvertFrom(CType(_DR(3), Byte())), Image)
                            End If
                            _VMenuItemList1.Add(_VMI)
                            _TSI = _MakeMI(_VMI, 1)
                            If _VMI._IsTop Then
                                _TSIList.Add(_TSI)
                            Else
                                _AddReadMISub(_VMI._Tag, _TSI)
                            End If
                        Loop
                    End Using
                    Using _SLCMD As New SQLiteCommand("Select Tag, Path From Menu_File", _SLC), _DR As SQLiteDataReader = _SLCMD.ExecuteReader
                        Do While _DR.Read
                            _DctMenuFile1(_ChgStr(_DR(0))) = _ChgStr(_DR(1))
                        Loop
                    End Using
                End Using
            End SyncLock
            For Each _TSI In _TSIList
                _UI(New _DlgMI(AddressOf _FormMain._CMS1AddDlg), _TSI)
            Next
            _AddCpTxtMI()

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties both tables; the menu in memory stays.
    ''' </summary>
    Public Sub _ClrDB()
        Try
            SyncLock _LockObjWork
                Using _SLC As SQLiteConnection = _OpenDB(), _SLCMD As New SQLiteCommand("Delete From Menu; Delete From Menu_File", _SLC)
                    _SLCMD.ExecuteNonQuery()
                End Using
            End SyncLock
            _UI(New _Dlg(AddressOf _FormMain._NISetTT3))

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

#End Region

#Region "メニュー操作"

    ''' <summary>
    ''' Item click: the left button starts the item's file, or opens the options or sleep form, or
    ''' ends the program; the right button opens FormMenuEdit for the item.
    ''' </summary>
    Public Sub _MI_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim _CurMI As ToolStripMenuItem
        Dim _Tag As String
        Dim _File As String = ""

        Try
            _CurMI = CType(sender, ToolStripMenuItem)
            _Tag = _ChgStr(_CurMI.Tag)
            If _DctMenuFile1.ContainsKey(_Tag) Then
                _File = _DctMenuFile1(_Tag)
            ElseIf _DctMenuFile2.ContainsKey(_Tag) Then
                _File = _DctMenuFile2(_Tag)
            End If

            If e.Button = MouseButtons.Right Then
                _FormMenuEdit._CurMI = _CurMI
                _FormMenuEdit._TB_Full.Text = _Tag
                _FormMenuEdit._TB_Text.Text = _CurMI.Text
                _FormMenuEdit._TB_File.Text = _File
                _FormMenuEdit.Show()
            ElseIf e.Button = MouseButtons.Left Then
                Select Case _CurMI.Name
                    Case "_MI_Opt"
                        _MakeOpt()
                        _FormOpt.Show()
                    Case "_MI_Sleep"
                        _FormResume.Show()
                    Case "_MI_Exit"
                        _FormMain._FormMain_Close()
                    Case Else
                        If File.Exists(_File) Then
                            Process.Start(_File)
                        End If
                End Select
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens _CMS1 at the cursor, as the tray click does.
    ''' </summary>
    Public Sub _ShowCMS1()
        Try
            If _MnuAct Then Exit Sub
            _MnuAct = True
            _PrvMI = ""
            _RqIdx = -1
            _FormMain.TopMost = True
            _FormMain._CMS1.Show(Cursor.Position)
            _FormMain.TopMost = False

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Right click at _RClickPoint, the twin of _LClick. _ThroughRB lets the hook pass this one
    ''' release on.
    ''' </summary>
    Public Sub _RClick()
        Dim _Input As INPUT
        Dim _RV As Integer

        Try
            _ThroughRB = True
            Cursor.Position = _RClickPoint
            _Input = New INPUT()
            _Input.type = INPUT_MOUSE
            _Input.mi.dwFlags = MOUSEEVENTF_RIGHTDOWN
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))
            Application.DoEvents()
            _Input.mi.dwFlags = MOUSEEVENTF_RIGHTUP
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills _CMS2 for a desktop icon under one item named after it: a folder lists its entries
    ''' (list 2), an image or a text file in _TxtList gets its preview, an .exe runs on a click.
    ''' </summary>
    Public Sub _DTIconSubMenu(ByVal _Path As String)
        Dim _VMI As _VMenuItem
        Dim _MI As ToolStripMenuItem
        Dim _Ext As String

        Try
            _UI(New _Dlg(AddressOf _FormMain._CMS2ClrDlg))
            _UI(New _Dlg(AddressOf _FormMain._CMS2MgnDlg2))
            _VMenuItemList2.Clear()
            _DctMenuFile2.Clear()
            _DTIcon = True
            _Ext = Path.GetExtension(_Path).ToLower

            _VMI = New _VMenuItem("_MI_DTIcon", Path.GetFileName(_Path), "_MI_DTIcon", Nothing, False, Directory.Exists(_Path), False, True, False)
            If _VMI._IsDir Then _VMI._Image = _FolderIcon.ToBitmap Else _VMI._Image = _GetFileImg(_Path)
            _DctMenuFile2(_VMI._Tag) = _Path
            _AddVMI(_VMI, 2)
            _MI = _GetMI(_VMI, 0, 2)

            If _VMI._IsDir Then
                _AddSubMI(New _StrcParm With {._MenuItem = _MI, ._AddObj = _Path, ._Target = 2})
            ElseIf Array.IndexOf(_TxtList, _Ext) > -1 OrElse Array.IndexOf(_ExtList, _Ext) > -1 OrElse Array.IndexOf(_SPIExtList, _Ext) > -1 Then
                _PVTxt = Array.IndexOf(_TxtList, _Ext) > -1
                _PVFile = _Path
                _PVSrc = _Path
                _FormMain._ShowPreview(_MI, EventArgs.Empty)
                _CurPVTxt = TryCast(_MI.DropDownItems(0), _ToolStripText)
                _CurPVPic = TryCast(_MI.DropDownItems(0), _ToolStripPicture)
                _InShow = True
                Exit Sub
            End If
            _UI(New _Dlg(AddressOf _FormMain._ShwCMS2Dlg))

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

#End Region

#Region "タスク 定型文"

    ''' <summary>
    ''' Runs on its own thread each time _CMS1 opens: reloads the snippet menu, then fills _MI_Task
    ''' with one item per window that EnumWindows reports, less the programs in _NoListList.
    ''' </summary>
    Public Sub _AdTask()
        Dim _Prc As String
        Dim _Fld() As String
        Dim _MI As ToolStripMenuItem
        Dim _I As Integer

        Try
            If _RqSendTxt AndAlso _MI_CopyText IsNot Nothing Then
                _UI(New _Dlg(Sub() _AdCopyText(_MI_CopyText, False)))
            End If
            If _MI_Task Is Nothing Then Exit Sub

            SyncLock _PrcList
                _PrcList.Clear()
                EnumWindows(AddressOf _EnumerateWindow, IntPtr.Zero)
                _UI(New _DlgMI(AddressOf _FormMain._MIDDClrDlg), _MI_Task)
                For Each _Prc In _PrcList
                    ' name, title, pid, hwnd, path
                    _Fld = Split(_Prc, vbCrLf)
                    If _NoListList.Exists(Function(_S) String.Compare(_S, Path.GetFileName(_Fld(4)), True) = 0) Then Continue For
                    _I += 1
                    _MI = New ToolStripMenuItem(_Fld(1))
                    _MI.Name = "_MI_Tsk_" & _I.ToString
                    _MI.Tag = _Fld(2) & vbCrLf & _Fld(3) & vbCrLf & _Fld(1)
                    _SetMIEvent(_MI, 1)
                    _UI(New _DlgMIMI(AddressOf _FormMain._MIAddDDDlg), _MI_Task, _MI)
                Next
            End SyncLock

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pastes the clipboard text into the active window.
    ''' </summary>
    Public Sub _MI_Click_PasteClipTxt(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            _FormMain._CMS1HideDlg()
            SendKeys.SendWait("^v")

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends snippet _CpyStr(Tag) to the active window; a right click edits it in FormAdText. In
    ''' "title## text" only the text is sent. %ENTER% and %Tab% (any case) become Enter and Tab,
    ''' %New% clears the box, %pass:n:text% sends its text. With _RqSndK it is typed by SendKeys,
    ''' else the text goes through the clipboard and a paste.
    ''' </summary>
    Public Sub _MI_Click_SendKeyCode(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim _Idx As Integer
        Dim _Str As String
        Dim _Part As String
        Dim _Len As Integer

        Try
            _Idx = CInt(CType(sender, ToolStripMenuItem).Tag)
            _Str = _CpyStr(_Idx)
            If e.Button = MouseButtons.Right Then
                _CpTxtPos = _Idx
                _FormAdText._TB_Title.Text = ""
                If _Str.Contains("## ") Then
                    _FormAdText._TB_Title.Text = _Str.Substring(0, _Str.IndexOf("## "))
                    _Str = _Str.Substring(_Str.IndexOf("## ") + 3)
                End If
                _FormAdText._TB_AddText.Text = _Str
                _FormAdText.Show()
                Exit Sub
            End If

            _FormMain._CMS1HideDlg()
            If _Str.Contains("## ") Then _Str = _Str.Substring(_Str.IndexOf("## ") + 3)
            _Len = -1
            For Each _Part In System.Text.RegularExpressions.Regex.Split(_Str, "(%enter%|%tab%|%new%|%pass:\d+:)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If _Len > -1 Then
                    ' A password field's text has its given length and is closed by "%".
                    _SendText(_Part.Substring(0, _Len))
                    _Part = _Part.Substring(_Len + 1)
                    _Len = -1
                End If
                Select Case _Part.ToLower
                    Case "%enter%"
                        SendKeys.SendWait("{ENTER}")
                    Case "%tab%"
                        SendKeys.SendWait("{TAB}")
                    Case "%new%"
                        SendKeys.SendWait("^{HOME}^+{END}{BS}")
                    Case ""
                    Case Else
                        If _Part.ToLower.StartsWith("%pass:") Then
                            _Len = CInt(_Part.Substring(6, _Part.Length - 7))
                        Else
                            _SendText(_Part)
                        End If
                End Select
            Next

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _SendText(ByVal _Text As String)
        If _RqSndK Then
            SendKeys.SendWait(System.Text.RegularExpressions.Regex.Replace(_Text, "[+^%~(){}\[\]]", "{$0}"))
        Else
            Clipboard.SetText(_Text)
            SendKeys.SendWait("^v")
        End If
    End Sub

#End Region

End Module
