''' <summary>
''' Edits one menu item (supplied by the caller through _CurMI) and runs actions for it. OK renames
''' the item in the menu, the item list and the database. Re-make rebuilds the item's submenu: the
''' control panel entry is rebuilt here, and a qualifying folder is queued for a background
''' consumer. The other buttons and the drop label start the program named in _TB_File, passing
''' either switches or dropped data as arguments. DragEnter records whether the drop is a URL, and
''' DragDrop reads that flag to build its arguments, so the two must run in that order.
''' </summary>
Public Class FormMenuEdit
    ''' <summary>
    ''' Must be set before any button is used, because the OK and Re-make handlers read it without
    ''' checking for Nothing.
    ''' </summary>
    Public _CurMI As ToolStripMenuItem
    ''' <summary>
    ''' Set in DragEnter and read in DragDrop. True means the Text format is passed as a URL;
    ''' otherwise the FileDrop list is used.
    ''' </summary>
    Private _DropURL As Boolean
    Private _URL As String
    Private _Files() As String

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Owner = _FormMain

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Cnl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_Cnl.Click
        ' Clears the edited text before hiding, so nothing typed carries over.
        _TB_Text.Text = ""
        Me.Hide()
    End Sub

    Private Sub _B_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_OK.Click
        Try
            Me.Hide()
            ' Looks up the item by the full path in _TB_Full. List, visible menu and database are
            ' updated only when the item is found in _VMenuItemList1; otherwise nothing changes.
            Dim _VMI As _VMenuItem = _GetVMI(_TB_Full.Text, 1)
            Dim _VMIIdx As Integer = _VMenuItemList1.IndexOf(_VMI)
            If _VMIIdx > -1 Then
                _VMI._Text = _TB_Text.Text
                _VMenuItemList1(_VMIIdx) = _VMI
                _CurMI.Text = _TB_Text.Text
                _WriteDB()
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_ReMake_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_ReMake.Click
        Try
            Dim _Bl As Boolean
            Dim _FilePath As String
            Dim _MMC As _StrcParm
            ' If the tag key maps to a path in _DctMenuFile1, that path is used. Otherwise the key
            ' itself is treated as the path.
            Dim _MenuKey As String = _ChgStr(_CurMI.Tag)
            Dim _CIdx As Integer = -1
            Me.Hide()
            If _DctMenuFile1.ContainsKey(_MenuKey) Then
                _FilePath = _DctMenuFile1.Item(_MenuKey)
            Else
                _FilePath = _MenuKey
            End If
            ' The control panel submenu is rebuilt right here, not through the queue.
            If _MenuKey = "_MI_Other\_MI_CtrlPanel" Then
                'コントロールパネルの場合
                Dim _CPLKeyList As New List(Of String)
                Dim _CPLList As ToolStripItem()
                Dim _CPLPath As String
                Dim _VMI As _VMenuItem
                ' The visible items and their child entries in the item list are cleared first, so
                ' the rebuild does not duplicate them.
                _CurMI.DropDownItems.Clear()    '空にしておいて
                _RmvChildVMI(_GetVMI(_MenuKey, 1), 1)
                ' Matching keys are collected first and removed afterwards, because removing from
                ' a Dictionary while enumerating it throws.
                For Each _KeyVal As KeyValuePair(Of String, String) In _DctMenuFile1
                    If _KeyVal.Key.Contains("_MI_CtrlPanel") Then
                        _CPLKeyList.Add(_KeyVal.Key)
                    End If
                Next
                For Each _Key As String In _CPLKeyList
                    '入ってる1項目ずつ削除
                    _DctMenuFile1.Remove(_Key)
                Next
                _GetCPL()
                ' The array is sized from _DctCPL as filled by _GetCPL. With zero entries, ReDim
                ' to -1 gives an empty array and the loop never runs.
                ReDim _CPLList(_DctCPL.Count - 1)
                For Each _KeyVal As KeyValuePair(Of String, String) In _DctCPL
                    'あらゆるコントロールパネル項目を総当りで作成
                    _CIdx += 1
                    _CPLList(_CIdx) = New ToolStripMenuItem(_KeyVal.Value)
                    ' For example, key C:\x\timedate.cpl gives name _MI_timedate and tag
                    ' _MI_Other\_MI_CtrlPanel\_MI_timedate.
                    _CPLList(_CIdx).Name = "_MI_" & System.IO.Path.GetFileNameWithoutExtension(_KeyVal.Key)
                    _CPLPath = "_MI_Other\_MI_CtrlPanel\" & _CPLList(_CIdx).Name
                    _CPLList(_CIdx).Tag = _CPLPath
                    ' The associated icon is resized to 16x16 and converted to a bitmap. Both Icon
                    ' objects are then disposed, and the bitmap is kept.
                    Dim _SrcIcn As Icon = Icon.ExtractAssociatedIcon(_KeyVal.Key)
                    Dim _Icn As Icon = New Icon(_SrcIcn, 16, 16)
                    _CPLList(_CIdx).Image = _Icn.ToBitmap
                    _Icn.Dispose()
                    _SrcIcn.Dispose()
                    AddHandler _CPLList(_CIdx).MouseDown, AddressOf _MI_Click    'イベント追加
                    _CurMI.DropDownItems.Add(_CPLList(_CIdx))
                    ' Resets _VMI so no field value carries over from the previous pass.
                    _VMI = Nothing
                    _VMI._Name = _CPLList(_CIdx).Name
                    _VMI._Text = _CPLList(_CIdx).Text
                    _VMI._Tag = _CPLPath
                    _VMI._IsDir = False
                    _VMI._IsSep = False
                    _VMI._IsLink = False
                    _VMI._IsTop = False
                    _VMI._IsDmy = False
                    If _CPLList(_CIdx).Image IsNot Nothing Then
                        _VMI._Image = _CPLList(_CIdx).Image
                    Else
                        _VMI._Image = Nothing
                    End If
                    ' An item is added only if no equal entry exists. A path is stored only for a
                    ' new key, so when two files give the same name, the first path is kept.
                    If _VMenuItemList1.IndexOf(_VMI) = -1 Then
                        _VMenuItemList1.Add(_VMI)
                    End If
                    If _DctMenuFile1.ContainsKey(_CPLPath) = False Then
                        _DctMenuFile1.Add(_CPLPath, _KeyVal.Key)
                    End If
                Next
                _WriteDB()  'データベース更新
            Else
                ' Rebuild proceeds only for keys _MI_DT or _MI_SM, for an existing directory, or
                ' for a .lnk file whose target is a directory. Anything else exits with nothing
                ' changed.
                If _MenuKey = "_MI_DT" OrElse _MenuKey = "_MI_SM" Then
                    _Bl = True
                ElseIf System.IO.Directory.Exists(_FilePath) Then
                    _Bl = True
                ElseIf IO.Path.GetExtension(_FilePath).ToLower = ".lnk" AndAlso IO.File.Exists(_FilePath) Then
                    Dim _SL As IWshRuntimeLibrary.IWshShortcut = DirectCast(_Shell.CreateShortcut(_FilePath), IWshRuntimeLibrary.IWshShortcut)
                    If IO.Directory.Exists(_SL.TargetPath) Then
                        _Bl = True
                    End If
                End If
                If _Bl = False Then
                    Exit Sub
                End If
                _ReMake = True
                _IsDirty = True
                _RmvChildVMI(_GetVMI(_MenuKey, 1), 1)
                _MMC._MenuItem = _CurMI
                _MMC._AddObj = _FilePath
                _MMC._Target = 1    'サブメニュー取得
                ' The request is enqueued before the pulse, so the thread woken on _LockObjQ finds
                ' it waiting. _Target 1 asks for the submenu.
                _Q_MI.Enqueue(_MMC)

                SyncLock _LockObjQ
                    Threading.Monitor.Pulse(_LockObjQ)
                End SyncLock
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _B_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub _B_Switch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _B_Switch.Click
        Try
            ' Starts the program only if the file exists and switches were entered. The form hides
            ' in either case.
            If System.IO.File.Exists(_TB_File.Text) AndAlso _TB_Switch.Text <> "" Then
                Dim _Prs As New Process

                _Prs.StartInfo.FileName = _TB_File.Text
                _Prs.StartInfo.Arguments = _TB_Switch.Text
                _Prs.Start()
            End If
            Me.Hide()
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _L_Drop_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _L_Drop.DragEnter
        Try
            ' URL formats are checked before FileDrop, so data offering both is treated as a URL.
            If e.Data.GetDataPresent("UniformResourceLocator") OrElse e.Data.GetDataPresent("UniformResourceLocatorW") Then
                '投げ込まれたデータがURLならば、コピーとする
                e.Effect = DragDropEffects.Copy
                _DropURL = True
            ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
                _DropURL = False
            Else
                '上記以外のときは、受け入れない
                e.Effect = System.Windows.Forms.DragDropEffects.None
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    Private Sub _L_Drop_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _L_Drop.DragDrop
        Try
            Dim _DroProc As New Process
            Dim _Str As String = ""
            ' Nothing is launched unless _TB_File names an existing file or directory. The hide
            ' step below still runs.
            If System.IO.Directory.Exists(_TB_File.Text) OrElse IO.File.Exists(_TB_File.Text) Then
                _DroProc.StartInfo.FileName = _TB_File.Text
                If _DropURL Then
                    _URL = e.Data.GetData(DataFormats.Text).ToString
                    _DroProc.StartInfo.Arguments = _URL
                Else
                    _Files = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
                    For Each _File As String In _Files
                        ' Each path is quoted and followed by a space, and the last space is then
                        ' cut. For example, a.txt and b c.txt become "a.txt" "b c.txt".
                        _Str &= """" & _File & """ "
                    Next
                    _Str = _Str.Substring(0, _Str.Length - 1)
                    If _TB_Switch.Text <> "" Then
                        ' Any switches come before the file list.
                        _DroProc.StartInfo.Arguments = _TB_Switch.Text & " " & _Str
                    Else
                        _DroProc.StartInfo.Arguments = _Str
                    End If
                End If
                _DroProc.Start()
            End If
            ' When the hold box is checked, the form stays open for further drops.
            If _ChkB_Hold.Checked = False Then
                Me.Hide()
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub
End Class
