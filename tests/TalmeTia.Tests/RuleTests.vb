Imports System.Data.SQLite
Imports System.Text

''' <summary>
''' The rules, branches and error paths that the jobs rest on.
''' </summary>
Partial Public Class TalmeTiaTests

    ''' <summary>
    ''' Entries are lowercased (A.exe becomes a.exe) and the bad line is passed over. Save=False
    ''' lands in the list, so _RqSave stays True. The second read must give the same values back
    ''' from what _WrtIni wrote. The original state is then restored and the file deleted.
    ''' </summary>
    <Fact>
    Public Sub R01_SettingsListsAreReadAndWrittenBack()
        Run(Sub()
                Dim _Size As Integer = _RingSize
                File.WriteAllLines(Path.Combine(Dir, "TalmeTia.txt"), {"Ring Size=150", "Bad Line", "<No Ring Process>", "A.exe", "<No List Process>", "b.exe", "Save=False"}, Encoding.GetEncoding(932))
                _ReadIni()
                Assert.Equal(150, _RingSize)
                Assert.Equal({"a.exe"}, _NoRingList)
                ' After <No List Process> every line is a list entry, even a setting.
                Assert.Equal({"b.exe", "save=false"}, _NoListList)
                Assert.True(_RqSave)
                _WrtIni()
                _NoRingList.Clear()
                _NoListList.Clear()
                _RingSize = 0
                _ReadIni()
                Assert.Equal(150, _RingSize)
                Assert.Equal({"a.exe"}, _NoRingList)
                Assert.Equal({"b.exe", "save=false"}, _NoListList)
                _RingSize = _Size
                _NoRingList.Clear()
                _NoListList.Clear()
                File.Delete(Path.Combine(Dir, "TalmeTia.txt"))
            End Sub)
    End Sub

    <Fact>
    Public Sub R02_EmptyMenuFileTableRebuildsAndSaveOffWritesNothing()
        NewDesktop()
        Run(Sub()
                _MakeCheck()
                File.WriteAllText(Path.Combine(Desk, "late.txt"), "l")
                ' No file rows were saved, so the menu is made again from the folders.
                _MakeCheck()
                Assert.Equal({"late"}, Texts(Item("_MI_DT")))
                ' With saving off, an icon handed to _ChkNewIcon must not reach the menu: the next
                ' build still lists only late.
                _RqSave = False
                _FormMain._ChkNewIcon(Path.Combine(Dir, "TalmeTia_TxtExt.txt"))
                _RqSave = True
                _MakeCheck()
                Assert.Equal({"late"}, Texts(Item("_MI_DT")))
            End Sub)
    End Sub

    <Fact>
    Public Sub R03_ShortcutToAFolderIsASubmenuOfItsTarget()
        NewDesktop()
        Dim _Target As String = Path.Combine(Dir, "Target")
        Directory.CreateDirectory(_Target)
        File.WriteAllText(Path.Combine(_Target, "t.txt"), "t")
        ' A Shell Link file: header with HasLinkInfo, then LinkInfo holding the local base path.
        Dim _Base As Byte() = Encoding.ASCII.GetBytes(_Target & ChrW(0) & ChrW(0))
        ' 76 zero bytes of header: offset 0 gets the header size 0x4C, and offset 0x14 gets the
        ' link flags, where 2 is HasLinkInfo.
        Dim _Lnk As New List(Of Byte)(New Byte(&H4B) {})
        _Lnk(0) = &H4C
        _Lnk(&H14) = 2
        ' Seven 32-bit fields fill 7 × 4 = 0x1C bytes: the total size, the header size, flag 1 for
        ' volume ID and local base path, the volume ID offset, the base path offset right after
        ' them, no network part, and the suffix offset at the second trailing null, giving an
        ' empty suffix. A 20-character target gives a 22-byte base and a size of 50.
        For Each _V As Integer In {&H1C + _Base.Length, &H1C, 1, 0, &H1C, 0, &H1C + _Base.Length - 1}
            _Lnk.AddRange(BitConverter.GetBytes(_V))
        Next
        _Lnk.AddRange(_Base)
        File.WriteAllBytes(Path.Combine(Desk, "Link.lnk"), _Lnk.ToArray)
        Run(Sub()
                _MakeCheck()
                ' The shortcut becomes a submenu of the target's entry and shows as Link, without
                ' .lnk.
                Assert.Equal({"t"}, Texts(Item("_MI_DT\_MI_Link.lnk")))
                Assert.Equal("Link", Item("_MI_DT\_MI_Link.lnk").Text)
            End Sub)
    End Sub

    ''' <summary>
    ''' Right presses over another program, or over a plain .doc icon, must not be swallowed and
    ''' must leave the icon menu closed. The list entry is lowercase while the path is mixed case,
    ''' so the match is expected on the file name, ignoring case.
    ''' </summary>
    <Fact>
    Public Sub R04_RightClickPassesOffDesktopIconsAndRingHidesOverListedPrograms()
        Dim _Doc As String = Path.Combine(Dir, "plain.doc")
        File.WriteAllText(_Doc, "d")
        Run(Sub()
                _FormMain._CMS2ClrDlg()
                Assert.False(Hook.Send(WM_RBUTTONDOWN, HookArgs(70, 70, "/usr/bin/editor", "")))
                Assert.False(Hook.Send(WM_RBUTTONUP, HookArgs(70, 70, "/usr/bin/editor", "")))
                Assert.False(Hook.Send(WM_RBUTTONDOWN, HookArgs(70, 70, "*desktop*", _Doc)))
                Assert.False(Hook.Send(WM_RBUTTONUP, HookArgs(70, 70, "*desktop*", _Doc)))
                Assert.False(_FormMain._CMS2.Visible)

                _NoRingList.Add("hidden.exe")
                _FormOpt._ChkB_Ring.Checked = True
                Hook.Send(WM_MOUSEMOVE, HookArgs(200, 200, "\Programs\Hidden.exe", ""))
                Assert.False(_FormRing.Visible)
                Hook.Send(WM_MOUSEMOVE, HookArgs(200, 200, "\Programs\shown.exe", ""))
                Assert.True(_FormRing.Visible)
                _FormOpt._ChkB_Ring.Checked = False
                _NoRingList.Clear()
            End Sub)
    End Sub

    ''' <summary>
    ''' %New% must clear the old text and %tab% must type a tab. Item 0, holding pasted after
    ''' _Read_CopyText, then pastes at the caret, giving a, tab, b, pasted.
    ''' </summary>
    <Fact>
    Public Sub R05_SnippetNewClearsTheBoxTabIsTypedAndTheClipboardEntryPastes()
        NewDesktop()
        File.WriteAllLines(Path.Combine(Dir, "TalmeTia_定型文.txt"), {"%New%a%tab%b"}, Encoding.GetEncoding(932))
        Run(Sub()
                _RqSendTxt = True
                _MakeCheck()
                Clipboard.SetText("pasted")
                _Read_CopyText(_MI_CopyText)
                Using _F As New Form
                    Dim _TB As TextBox = FocusedBox(_F)
                    _TB.Text = "old text"
                    _MI_Click_SendKeyCode(_MI_CopyText.DropDownItems(4), Mouse(MouseButtons.Left))
                    _MI_Click_PasteClipTxt(_MI_CopyText.DropDownItems(0), Mouse(MouseButtons.Left))
                    Application.DoEvents()
                    Assert.Equal("a" & vbTab & "bpasted", _TB.Text)
                End Using
                ' The option is turned off and the menu built again for the tests that follow.
                _RqSendTxt = False
                _MakeCheck()
            End Sub)
    End Sub

End Class
