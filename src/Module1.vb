' Holds the shared state, Win32 declarations and helper routines of a tray-resident desktop menu
' program. Main allows only one running instance through a named mutex. It then sets defaults,
' applies command-line switches and then TalmeTia.txt settings, loads embedded icons and starts
' the menu background worker before running FormMain. Menu items exist twice: as ToolStrip items
' and as _VMenuItem records in two lists keyed by a backslash-joined path of item names, which the
' add, convert and remove routines keep in step. Other routines build a clipboard snippet submenu
' whose %pass: parts are protected per user, list visible windows, name control panel applets and
' arm a wake timer before suspending.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports Accessibility
Imports System.Threading
Imports IWshRuntimeLibrary
Imports System.ComponentModel
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.SQLite


Partial Module Module1
#Region "構造体 API Const"

#Region "API Const Option"

    ''' <summary>
    ''' HWND_TOPMOST is the insert-after value _SetTopMost passes so the main form stays above
    ''' non-topmost windows.
    ''' </summary>
    Public Const HWND_TOP As Integer = 0
    Public Const HWND_TOPMOST As Integer = -1

    Public Const SPI_GETFOREGROUNDLOCKTIMEOUT As Integer = &H2000
    Public Const SPI_SETFOREGROUNDLOCKTIMEOUT As Integer = &H2001

    ''' <summary>
    ''' Folder IDs for SHGetFolderPath; _MakeCheck uses the common desktop and common programs
    ''' values to fill the all-users paths.
    ''' </summary>
    Public Const CSIDL_COMMON_DESKTOPDIRECTORY As Integer = 25
    Public Const CSIDL_COMMON_PROGRAMS As Integer = 23
    Public Const CSIDL_COMMON_STARTMENU As Integer = 22
    Public Const CSIDL_COMMON_STARTUP As Integer = 24
    Public Const CSIDL_FLAG_CREATE As Integer = &H8000

    Public Const FILE_ATTRIBUTE_ARCHIVE As Integer = &H20
    Public Const FILE_ATTRIBUTE_COMPRESSED As Integer = &H800
    Public Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
    Public Const FILE_ATTRIBUTE_HIDDEN As Integer = &H2
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const FILE_ATTRIBUTE_READONLY As Integer = &H1
    Public Const FILE_ATTRIBUTE_REPARSE_POINT As Integer = &H400
    Public Const FILE_ATTRIBUTE_SPARSE_FILE As Integer = &H200
    Public Const FILE_ATTRIBUTE_SYSTEM As Integer = &H4
    Public Const FILE_ATTRIBUTE_TEMPORARY As Integer = &H100

    Public Const HDM_GETITEMCOUNT As Integer = &H1200
    Public Const HORZRES As Integer = 8
    Public Const HORZSIZE As Integer = 4
    Public Const VERTRES As Integer = 10
    Public Const VERTSIZE As Integer = 6

    Public Const LVIF_TEXT As Integer = 1
    Public Const LVM_FIRST As Integer = &H1000
    Public Const LVM_GETHEADER As Integer = 4127
    Public Const LVM_GETITEMW As Integer = 4101
    Public Const LVM_GETITEMCOUNT As Integer = 4100

    Public Const MAX_PATH As Integer = 256

    Public Const MEM_COMMIT As Integer = &H1000
    Public Const MEM_DECOMMIT As Integer = &H4000
    Public Const MEM_RELEASE As Integer = &H8000
    Public Const MEM_RESERVE As Integer = &H2000
    Public Const PAGE_READWRITE As Integer = 4
    Public Const PROCESS_VM_OPERATION As Integer = &H8
    Public Const PROCESS_VM_READ As Integer = &H10
    Public Const PROCESS_VM_WRITE As Integer = &H20

    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_LARGEICON As Integer = 0
    Public Const SHGFI_SMALLICON As Integer = 1
    Public Const SHGFP_TYPE_CURRENT As Integer = 0
    Public Const SHGFP_TYPE_DEFAULT As Integer = 1
#End Region

#Region " Mouse Event "

    ''' <summary>
    ''' Flag values for MOUSEINPUT.dwFlags; _LClick sends LEFTDOWN and LEFTUP as two separate
    ''' SendInput calls.
    ''' </summary>
    Public Const MOUSEEVENTF_ABSOLUTE As Integer = &H8000
    Public Const MOUSEEVENTF_LEFTDOWN As Integer = &H2
    Public Const MOUSEEVENTF_LEFTUP As Integer = &H4
    Public Const MOUSEEVENTF_MIDDLEDOWN As Integer = &H20
    Public Const MOUSEEVENTF_MIDDLEUP As Integer = &H40
    Public Const MOUSEEVENTF_MOVE As Integer = &H1
    Public Const MOUSEEVENTF_RIGHTDOWN As Integer = &H8
    Public Const MOUSEEVENTF_RIGHTUP As Integer = &H10
    Public Const MOUSEEVENTF_WHEEL As Integer = &H800

#End Region

#Region " Key Event "

    ''' <summary>
    ''' Flag values for KEYBDINPUT.dwFlags; _SndKey sends KEYDOWN (zero) and then KEYUP for each
    ''' key.
    ''' </summary>
    Public Const KEYEVENTF_KEYDOWN As Integer = &H0
    Public Const KEYEVENTF_KEYUP As Integer = &H2
    Public Const KEYEVENTF_EXTENDEDKEY As Integer = &H1

    Public Const VK_SHIFT As Integer = &H10

#End Region

#Region " Input "

    ''' <summary>
    ''' INPUT.type tells SendInput which member of the INPUT union to read: mi for INPUT_MOUSE, ki
    ''' for INPUT_KEYBOARD.
    ''' </summary>
    Public Const INPUT_MOUSE As Integer = 0
    Public Const INPUT_KEYBOARD As Integer = 1

#End Region

#Region "WindowsMessage"

    Public Const WM_KEYDOWN As Integer = &H100
    Public Const WM_KEYUP As Integer = &H101

    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_LBUTTONUP As Integer = &H202
    Public Const WM_MOUSEMOVE As Integer = &H200
    Public Const WM_RBUTTONDOWN As Integer = &H204
    Public Const WM_RBUTTONUP As Integer = &H205

    Public Const VK_DOWN As Integer = &H28
    Public Const VK_LEFT As Integer = &H25
    Public Const VK_RIGHT As Integer = &H27
    Public Const VK_UP As Integer = &H26

    Public Const WHEEL_DELTA As Integer = 120

#End Region

    Public Const MK_LBUTTON As Integer = 1
    Public Const MK_RBUTTON As Integer = 2

    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_NOMOVE As Integer = 2
    Public Const SWP_NOSENDCHANGING As Integer = &H400
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_SHOWWINDOW As Integer = &H40

    ''' <summary>
    ''' _MakeCheck accepts a folder path only when SHGetFolderPath returns S_OK.
    ''' </summary>
    Public Const S_OK As Integer = 0
    Public Const S_FALSE As Integer = 1

    ''' <summary>
    ''' Sets the fixed length of SHFILEINFO.szTypeName.
    ''' </summary>
    Public Const TEXT_SIZE As Integer = 80

    Public Const WS_EX_NOACTIVATE As Integer = &H8000000

    Public Const SW_RESTORE As Integer = 9 '// ウィンドウを復元する

#End Region

    Public Const SRCAND As Integer = &H8800C6 'ビット単位の AND 演算を行う。

    Public Const SRCPAINT As Integer = &HEE0086 'ビット単位の OR 演算を行う。

    Public Const SRCCOPY As Integer = &HCC0020 ' コピーのみ

    Public Const LVM_SUBITEMHITTEST As Integer = 4153
    '押されたリストエントリ（行または列）

    Public Const CPL_DYNAMIC_RES As UInteger = 0
    ''' <summary>
    ''' CPlApplet message codes sent by _GetCPL: INIT first, then GETCOUNT, then INQUIRE or
    ''' NEWINQUIRE for each applet, and EXIT at the end.
    ''' </summary>
    Public Const CPL_INIT As UInteger = 1
    Public Const CPL_GETCOUNT As UInteger = 2
    Public Const CPL_NEWINQUIRE As UInteger = 8
    Public Const CPL_INQUIRE As UInteger = 3
    Public Const CPL_EXIT As UInteger = 7

    Public Const SHERB_NOCONFIRMATION As Integer = 1
    Public Const SHERB_NOPROGRESSUI As Integer = 2
    Public Const SHERB_NOSOUND As Integer = 4

    Public Const LVM_GETITEMTEXTA As Decimal = 4101 + 40 '指定した座標にあるリストのアイテム情報（XP SP2から使用不可）

    ''' <summary>
    ''' _SwitchIME sends WM_IME_CONTROL with IMC_SETOPENSTATUS to a window's IME window, and the
    ''' lParam decides open or closed.
    ''' </summary>
    Public Const WM_IME_CONTROL As Integer = &H283
    Public Const IMC_SETOPENSTATUS As Integer = &H6
    ''' <summary>
    ''' As a wait time, -1 makes WaitForSingleObject block until the handle is signalled;
    ''' _ThrWaitSleep waits this way on the wake timer.
    ''' </summary>
    Public Const INFINITE As Integer = -1

    Public Const WC_LISTVIEW As String = "SysListView32"

    ''' <summary>
    ''' The forms are created once, when the module is first used, and shared for the program's
    ''' life; routines here write to their controls directly, such as _FormOpt in _MakeOpt and
    ''' _FormRing in _MakeRing.
    ''' </summary>
    Public _FormMain As New FormMain
    Public _FormFileExec As New FormFileExec
    Public _FormMenuEdit As New FormMenuEdit
    Public _FormOpt As New FormOpt
    Public _FormRing As New FormRing
    Public _FormAdText As New FormAdText
    Public _FormResume As New FormResume

#Region "変数"

    Public _CUDskTop As String
    Public _AllDskTop As String

    Public _CUPgm As String
    Public _AllPgm As String

    ''' <summary>
    ''' Each of these arrays holds four folder paths: indices 0 and 1 come from the all-users
    ''' programs folder in _MakeCheck, 2 and 3 from the current user's programs folder in Main, and
    ''' each pair holds the English and the Japanese folder name.
    ''' </summary>
    Public _StrUp(3) As String
    Public _AdmTl(3) As String
    Public _Acc(3) As String

    Public _PrvMI As String
    Public _PrvMI2 As String 'Up用
    Public _PrvWnd As String
    Public _PrvPrc As String
    Public _PVSrc As String
    Public _PrvClick As String
    Public _PrvObj As String
    Public _SPIExtList() As String

    Public _MyPath As String
    Public _MyPrcName As String
    Public _PVFile As String
    Public _Requester As String
    Public _ClipText As String

    Public _ScrnW As Integer
    Public _ScrnH As Integer

    Public _RqIdx As Integer
    Public _RqIdx2 As Integer
    Public _MyPID As Integer
    Public _ComLen As Integer
    Public _DTIIdx As Integer
    Public _hWndDT As Integer
    Public _ActTim As Integer
    Public _PrvHWnd As Integer
    Public _ActHWnd As Integer
    Public _LnkFoldIconIdx As Integer
    Public _ThrCnt As Integer
    Public _RingWidth As Integer
    Public _RingSize As Integer
    Public _RotSpeed As Integer
    Public _CpTxtPos As Integer
    Public _ResumeTimeInt As Integer

    Public _RqSave As Boolean
    Public _RqAutoSave As Boolean
    Public _RqRing As Boolean
    Public _RqComment As Boolean
    Public _RqSendTxt As Boolean
    Public _RqLvl2 As Boolean
    Public _RqRot As Boolean
    Public _RqSndK As Boolean
    Public _InClk As Boolean
    Public _InWork As Boolean
    Public _InShow As Boolean
    Public _IsPreview As Boolean
    Public _IsRBDn As Boolean
    Public _IsLBDn As Boolean
    Public _IsDirty As Boolean
    Public _IsForce As Boolean
    Public _MnuAct As Boolean
    Public _LDn As Boolean
    Public _ThroughRB As Boolean
    Public _FirstClick As Boolean
    Public _DblClick As Boolean
    Public _Terminate As Boolean
    Public _ReMake As Boolean
    Public _ToDesktop As Boolean
    Public _PVTxt As Boolean
    Public _DTIcon As Boolean
    Public _RingBak As Boolean
    Public _SleepRdy As Boolean
    Public _SleepFail As Boolean
    Public _Inzed As Boolean

    Public _Zoom As Single

    Public _RingCol1 As Color
    Public _RingCol2 As Color
    Public _RingBr As SolidBrush
    Public _TxtList() As String
    Public _ExtList() As String = {".jpg", ".jpeg", ".bmp", ".png", ".gif"}
    ''' <summary>
    ''' Set in Main only when the constructor succeeds; _SpiEnb is True just in that case, and
    ''' _SPIExtList is filled at the same moment.
    ''' </summary>
    Public _SPI As OzSPI.OzSpi
    Public _SpiEnb As Boolean
    ''' <summary>
    ''' Maps a .cpl file's full path to its display name; _GetCPL clears and refills it.
    ''' </summary>
    Public _DctCPL As New Dictionary(Of String, String)
    ''' <summary>
    ''' _EnumerateWindow appends one entry per listed window, made of five CRLF-joined fields.
    ''' Nothing in this module clears it before an enumeration.
    ''' </summary>
    Public _PrcList As New List(Of String)
    ''' <summary>
    ''' Process names for the two exclusion lists, stored lower-cased by _ReadIni and written back
    ''' by _WrtIni.
    ''' </summary>
    Public _NoRingList As New List(Of String)
    Public _NoListList As New List(Of String)
    ''' <summary>
    ''' Snippet lines with %pass: parts already decrypted; _Read_CopyText fills it, and
    ''' _MI_Click_AdCopyText appends to it and writes it back encrypted.
    ''' </summary>
    Public _CpyStr As New List(Of String)

    Public _PreviewSize As Integer = 300
    Public _CurPVTxt As _ToolStripText
    Public _CurPVPic As _ToolStripPicture
    Public _MI_CopyText As ToolStripMenuItem
    Public _MI_CpTxtBase As ToolStripMenuItem

    Public _MI_Task As ToolStripMenuItem
    Public _MI_SM As ToolStripMenuItem
    Public _MI_SU As ToolStripMenuItem
    Public _MI_AT As ToolStripMenuItem
    Public _MI_Ac As ToolStripMenuItem

    Public _SelMI As ToolStripMenuItem
    Public _BaseMI As ToolStripMenuItem

    Public _Scrn As Bitmap
    Public _HovPoint As Point
    Public _MenuPoint As Point
    Public _FCPoint As Point
    Public _RClickPoint As Point
    Public _RCPBackPoint As Point
    Public _FT As Date
    Public _ResumeTime As Date
    Public _NI_Icon As Icon
    Public _NI_IconR As Icon
    Public _NI_IconL As Icon
    Public _NI_IconD As Icon
    Public _SysIcon As Icon
    Public _MyIcon As Icon
    Public _FolderIcon As Icon
    Public _LinkFolderIcon As Icon
    ''' <summary>
    ''' Used by _GetSubDir to read a shortcut's target path.
    ''' </summary>
    Public _Shell As WshShell = New WshShellClass
    ''' <summary>
    ''' Handle of the wake timer; _ThrWaitSleep creates it, and its Finally block cancels and closes
    ''' it and resets it to zero.
    ''' </summary>
    Public _HTimer As IntPtr
    Public _Q_MI As New Queue(Of _StrcParm)
    Public _LockObjQ As New Object
    Public _LockObjAdd As New Object
    Public _LockObjWork As New Object
    ''' <summary>
    ''' Two monitors for the handshake between _Sleep_Resume and its worker: _LockSleep2 carries the
    ''' caller's go signal, and _LockSleep1 the answer that the timer is armed.
    ''' </summary>
    Public _LockSleep1 As New Object
    Public _LockSleep2 As New Object

    Public _DctMenuFile1 As New Dictionary(Of String, String)
    Public _DctMenuFile2 As New Dictionary(Of String, String)

    Public _DctExtImg As New Dictionary(Of String, Image)

    ''' <summary>
    ''' Top-level items searched by name in _AddReadMISub to find where a new item is attached.
    ''' </summary>
    Public _TSIList As New List(Of ToolStripItem)

    ''' <summary>
    ''' Started once in Main and cancelled after the message loop ends; progress reporting and
    ''' cancellation are switched on before the first RunWorkerAsync.
    ''' </summary>
    Public WithEvents _BGW_MenuItem As New BackgroundWorker

    ''' <summary>
    ''' Flat records of the menu trees, each keyed by _Tag, the item names on the path joined by
    ''' backslashes. Routines taking _Tgt use list 1 when it is 1 and list 2 for any other value.
    ''' </summary>
    Public _VMenuItemList1 As New List(Of _VMenuItem)
    Public _VMenuItemList2 As New List(Of _VMenuItem)

#End Region

#Region "構造体宣言"

    ''' <summary>
    ''' A menu entry record. Equality and ordering look only at _Tag, so List.IndexOf and Contains
    ''' treat two records with the same path as one, whatever their text, image or flags.
    ''' </summary>
    Public Structure _VMenuItem
        Implements IComparable
        Implements IEquatable(Of _VMenuItem)

        Public _Name As String
        Public _Text As String
        Public _Tag As String
        Public _Image As Image
        Public _IsSep As Boolean
        Public _IsDir As Boolean
        Public _IsLink As Boolean
        Public _IsTop As Boolean
        Public _IsDmy As Boolean

        Public Sub New(ByVal Name As String, ByVal Text As String, ByVal Tag As String, ByVal Image As Image, ByVal IsSep As Boolean, ByVal IsDir As Boolean, ByVal IsLink As Boolean, ByVal IsTop As Boolean, ByVal IsDmy As Boolean)
            _Name = Name
            _Text = Text
            _Tag = Tag
            _Image = Image
            _IsSep = IsSep
            _IsDir = IsDir
            _IsLink = IsLink
            _IsTop = IsTop
            _IsDmy = IsDmy
        End Sub

        ''' <summary>
        ''' Orders by _Tag with String.CompareTo. If _Tag is Nothing or the argument is not a
        ''' _VMenuItem, the exception is swallowed and the two count as equal.
        ''' </summary>
        Function CompareTo(ByVal _obj As Object) As Integer Implements IComparable.CompareTo
            Try
                Return _Tag.CompareTo(CType(_obj, _VMenuItem)._Tag)
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' List(Of _VMenuItem).IndexOf reaches this overload through IEquatable, which is how
        ''' _MI2VMI2 skips a path already present in a list.
        ''' </summary>
        Public Overloads Function Equals(ByVal other As _VMenuItem) As Boolean Implements IEquatable(Of Module1._VMenuItem).Equals
            If other._Tag = _Tag Then
                Return True
            Else
                Return False
            End If
        End Function
    End Structure

    Public Structure _StrcParm
        Public _MenuItem As ToolStripMenuItem
        Public _AddObj As String
        Public _Target As Integer
    End Structure

#End Region

#Region "構造体"

    ''' <summary>
    ''' Field order matches the Win32 RECT that GetWindowRect fills: left, top, right, bottom.
    ''' </summary>
    Public Structure RECT
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    ''' <summary>
    ''' Explicit layout puts mi and ki at the same offset, like the C union, and Marshal.SizeOf
    ''' gives the union's size, which SendInput expects in cbSize.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Public Structure INPUT
        <FieldOffset(0)> Public type As Integer
        <FieldOffset(4)> Public mi As MOUSEINPUT
        <FieldOffset(4)> Public ki As KEYBDINPUT
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure MOUSEINPUT
        Dim dx As Integer
        Dim dy As Integer
        Dim mouseData As Integer
        Dim dwFlags As Integer
        Dim time As Integer
        Dim dwExtraInfo As IntPtr
    End Structure

    Public Structure KEYBDINPUT
        Dim wVk As Short
        Dim wScan As Short
        Dim dwFlags As Integer
        Dim time As Integer
        Dim dwExtraInfo As IntPtr
    End Structure

    ''' <summary>
    ''' Both strings are inline fixed-length buffers, of 260 and TEXT_SIZE characters, inside the
    ''' structure that SHGetFileInfo fills.
    ''' </summary>
    Public Structure SHFILEINFO
        Dim hIcon As Integer
        Dim iIcon As Integer
        Dim dwAttributes As Integer
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=TEXT_SIZE)> Public szTypeName As String
    End Structure

#End Region

#Region "デリゲート"

    Public Delegate Sub _Dlg()
    Public Delegate Sub _DlgInt(ByVal Int As Integer)
    Public Delegate Sub _DlgIntInt(ByVal Int1 As Integer, ByVal Int2 As Integer)
    Public Delegate Sub _DlgPnt(ByVal _Pnt As Point)
    Public Delegate Sub _DlgMI(ByVal MI As Object)
    Public Delegate Function _DlgFncBool() As Boolean
    Public Delegate Function _DlgFncCMS() As ContextMenuStrip
    Public Delegate Sub _DlgMIMI(ByVal BaseMI As ToolStripMenuItem, ByVal AddMI As ToolStripMenuItem)
    Public Delegate Sub _DlgMIMI2(ByVal BaseMI As ToolStripMenuItem, ByVal AddMI As ToolStripSeparator)
    Public Delegate Sub _DlgMIL(ByVal Idx As Integer, ByVal _Txt As String, ByVal MI As List(Of ToolStripMenuItem), ByVal Clr As Boolean)
    Public Delegate Sub _DlgMIL2(ByVal Idx As Integer, ByVal MI As List(Of ToolStripMenuItem), ByVal Clr As Boolean)

#End Region

#Region "CPL_PresentationMode用"

    ''' <summary>
    ''' Signature of the CPlApplet export that _GetCPL binds with
    ''' Marshal.GetDelegateForFunctionPointer.
    ''' </summary>
    Public Delegate Function CPlAppletDelegate(ByVal hwndCPl As IntPtr, ByVal uMsg As UInteger, ByVal lParam1 As IntPtr, ByVal lParam2 As IntPtr) As Integer

    ''' <summary>
    ''' The structure an applet fills for CPL_INQUIRE; idName is a string resource id inside the
    ''' .cpl, read with LoadResString.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)> _
    Private Class CPLINFO
        Public idIcon As Integer
        Public idName As Integer
        Public idInfo As Integer
        Public lData As IntPtr
    End Class

    ''' <summary>
    ''' The ANSI and Unicode forms differ only in character size, so their marshalled sizes differ.
    ''' _GetCPL compares the dwSize an applet writes with both sizes to choose which layout to read.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)> _
    Public Class NEWCPLINFOA
        Public dwSize As Integer
        Public dwFlags As Integer
        Public dwHelpContext As Integer
        Public lData As IntPtr
        Public hIcon As IntPtr
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=32)> Public szName As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=64)> Public szInfo As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=128)> Public szHelpFile As String
    End Class

    <StructLayout(LayoutKind.Sequential, Pack:=4, CharSet:=CharSet.Unicode)> _
    Public Class NEWCPLINFOW
        Public dwSize As Integer
        Public dwFlags As Integer
        Public dwHelpContext As Integer
        Public lData As IntPtr
        Public hIcon As IntPtr
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=32)> Public szName As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=64)> Public szInfo As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=128)> Public szHelpFile As String
    End Class

#End Region

#Region "CPL_PresentationMode用API呼び出し"

    Public Structure LVHITTESTINFO

        Dim pt As Point
        Dim flags As UInteger
        Dim iItem As Integer
        Dim iSubItem As Integer

    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=4)> _
    Public Structure LV_ITEM

        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim state As Integer
        Dim stateMask As Integer
        Dim lpszText As Integer
        Dim cchTextMax As Integer
        Dim iImage As Integer
        Dim lParam As Integer '* パラメータ
        Dim iIndent As Integer

    End Structure

#End Region

#Region "API関数"

    ''' <summary>
    ''' Wake timer functions used by _ThrWaitSleep. pDueTime is passed by reference as a 64-bit
    ''' FILETIME value, and fResume True asks the system to wake when the timer expires.
    ''' </summary>
    Declare Function CreateWaitableTimer Lib "kernel32" _
       Alias "CreateWaitableTimerW" _
       (ByVal lpTimerAttributes As IntPtr, ByVal bManualReset As Boolean, _
       <MarshalAs(UnmanagedType.LPWStr)> ByVal lpTimerName As String) As IntPtr
    Declare Function SetWaitableTimer Lib "kernel32" _
            (ByVal hTimer As IntPtr, ByRef pDueTime As Long, _
            ByVal lPeriod As Integer, ByVal pfnCompletionRoutine As IntPtr, _
            ByVal lpArgToCompletionRoutine As IntPtr, ByVal fResume As Boolean) As Boolean

    Declare Function CancelWaitableTimer Lib "kernel32" (ByVal hTimer As IntPtr) As Boolean

    Declare Function WaitForSingleObject Lib "kernel32" (ByVal Hobj As IntPtr, _
                ByVal dwMilliseconds As Integer) As Integer

    Public Declare Function GetDesktopWindow Lib "user32" () As Integer

    Public Declare Function FindWindowEx Lib "user32" _
        Alias "FindWindowExA" _
    (ByVal parentHandle As IntPtr, _
    ByVal childAfter As IntPtr, _
    ByVal lclassName As String, _
    ByVal windowTitle As String) As IntPtr

    Public Declare Function SHGetFolderPath Lib "shell32" _
   Alias "SHGetFolderPathA" _
  (ByVal hwndOwner As Integer, _
   ByVal nFolder As Integer, _
   ByVal hToken As Integer, _
   ByVal dwFlags As Integer, _
   ByVal pszPath As String) As Integer

    Public Declare Function SHGetFileInfo Lib "shell32" _
   Alias "SHGetFileInfo" _
  (ByVal pszPath As String, _
   ByVal dwFileAttributes As Integer, _
   ByRef psfi As SHFILEINFO, _
   ByVal cbFileInfo As Integer, _
   ByVal uFlags As Integer) As Integer

    ''' <summary>
    ''' Callers send one INPUT at a time: nInputs is 1 and the structure is passed by reference as
    ''' the first array element.
    ''' </summary>
    Public Declare Function SendInput Lib "user32" _
   Alias "SendInput" _
  (ByVal nInputs As Integer, _
   ByRef pInput As INPUT, _
   ByVal cbsize As Integer) As Integer

    Public Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hWnd As Integer) As Boolean
    Public Declare Function AttachThreadInput Lib "user32" Alias "AttachThreadInput" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Boolean) As Boolean
    Public Declare Function GetCurrentThreadId Lib "kernel32" Alias "GetCurrentThreadId" () As Integer
    Public Declare Sub SwitchToThisWindow Lib "user32" Alias "SwitchToThisWindow" (ByVal hWnd As Integer, ByVal fAltTab As Boolean)
    Public Declare Function SystemParametersInfoSet Lib "user32" Alias "SystemParametersInfoA" (ByVal action As Integer, ByVal param As Integer, ByVal vparam As Integer, ByVal init As Integer) As Boolean

    Public Declare Function DestroyIcon Lib "user32" (ByVal hIcon As Integer) As Boolean

    Public Declare Function SetWindowPos Lib "user32" _
(ByVal hWnd As Integer, _
ByVal hWndInsertAfter As Integer, _
ByVal X As Integer, _
ByVal Y As Integer, _
ByVal CX As Integer, _
ByVal CY As Integer, _
ByVal uFlag As Integer) As Boolean

    Public Declare Function ChildWindowFromPoint Lib "user32" _
    (ByVal lpPoint As Point) As IntPtr

    Public Declare Function WindowFromPoint Lib "user32" _
    (ByVal lpPoint As Point) As IntPtr

    Public Declare Function AccessibleObjectFromPoint Lib "oleacc" _
       (ByVal xScreen As Integer, _
       ByVal yScreen As Integer, _
       ByRef ppvObject As IAccessible, _
       ByRef pvarChild As Object) As Integer

    Public Declare Function AccessibleObjectFromPoint Lib "oleacc" _
       (ByVal Point As Point, _
       ByRef ppvObject As IAccessible, _
       ByRef pvarChild As Object) As Integer

    Public Declare Function PostMessage Lib "user32" _
    Alias "PostMessageA" _
    (ByVal hwnd As IntPtr, ByVal wMsg As Integer, _
    ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr

    Public Declare Function MapVirtualKey Lib "user32" _
  Alias "MapVirtualKeyA" _
 (ByVal wCode As Integer, _
  ByVal wMapType As Integer) As Integer

    ''' <summary>
    ''' LoadLibrary, GetProcAddress and FreeLibrary let _GetCPL call each .cpl file's CPlApplet
    ''' export.
    ''' </summary>
    Public Declare Unicode Function LoadLibrary Lib "kernel32" _
        Alias "LoadLibraryW" (ByVal lpFileName As String) As IntPtr

    Public Declare Function GetProcAddress Lib "kernel32" _
        (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr

    Public Declare Unicode Function FreeLibrary Lib "kernel32" _
        (ByVal hModule As IntPtr) As Boolean

    Public Declare Unicode Function LoadString Lib "user32" _
   Alias "LoadStringW" _
  (ByVal hInstance As IntPtr, _
   ByVal uID As Integer, _
   ByVal lpBuffer As System.Text.StringBuilder, _
   ByVal nBufferMax As Integer) As Integer

    Public Declare Function ClientToScreen Lib "user32" _
    (ByVal hWnd As IntPtr, _
    ByRef lpPoint As Point) As Boolean

    Public Declare Function IsIconic Lib "user32" _
   (ByVal hWnd As IntPtr) As Boolean

    Public Declare Function ShowWindowAsync Lib "user32" _
    (ByVal hWnd As IntPtr, _
    ByVal nCmdShow As Integer) As Boolean

    Public Declare Function IsWindowVisible Lib "user32" _
    (ByVal hWnd As IntPtr) As Boolean

    ''' <summary>
    ''' EnumWindows calls the delegate once per top-level window and stops as soon as it returns
    ''' False.
    ''' </summary>
    Public Declare Function EnumWindows Lib "user32" _
   (ByVal lpEnumFunc As WNDENUMPROC, ByVal lParam As IntPtr) As Boolean
    Public Delegate Function WNDENUMPROC(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    Public Declare Function GetWindowText Lib "user32" _
     Alias "GetWindowTextA" _
   (ByVal hWnd As IntPtr, _
    ByVal lpString As System.Text.StringBuilder, _
    ByVal nMaxCount As Integer) As Integer

    Public Declare Function GetWindowThreadProcessId Lib "user32" _
    (ByVal hWnd As IntPtr, _
    <Out()> ByRef lpdwProcessId As Integer) As Integer

    Public Declare Function GetWindowRect Lib "user32" _
    (ByVal hWnd As IntPtr, _
    ByRef lprc As RECT) As Boolean

    Public Declare Function SHEmptyRecycleBin Lib "shell32" _
          Alias "SHEmptyRecycleBinA" _
        (ByVal hWnd As IntPtr, _
          ByVal pszRootPath As String, _
          ByVal dwFlags As Integer) As Integer

    Public Declare Function GetDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As IntPtr
    Public Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Integer

    Public Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer

    Public Declare Function SelectObject Lib "gdi32" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr

    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal className As String, ByVal windowName As String) As Integer

    Declare Function ImmGetDefaultIMEWnd Lib "Imm32" (ByVal hwnd As Integer) As Integer

    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam() As Byte) As Integer

#End Region

#Region "共通 関数、サブ"

    ''' <summary>
    ''' STAThread is required for Windows Forms, the clipboard and COM objects such as WshShell.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()

        Try

            ' The named mutex marks a running instance. It is not requested as initially owned, so
            ' only the WaitOne below takes ownership.
            Dim _Ms As New System.Threading.Mutex(False, "_DTMMutex")
            Dim _Chk As Boolean
            Dim _StrCL As String
            Dim _Asm As Reflection.Assembly

            ' Defaults for every setting; _ReadIni later overwrites any key it finds in
            ' TalmeTia.txt.
            _SelMI = Nothing
            _BaseMI = Nothing
            _RqRing = False
            _RingBak = False
            _RqRot = False
            _RqSave = True
            _RqAutoSave = True
            _RqComment = False
            _RqSendTxt = False
            _RqSndK = True
            _PreviewSize = 200
            _RingWidth = 3
            _RotSpeed = 3
            _RingSize = 200
            _RingCol1 = Color.Yellow
            _RingCol2 = Color.Red
            _ComLen = 20
            _MyPrcName = System.IO.Path.GetFileName(Application.ExecutablePath)
            _MyPath = My.Application.Info.DirectoryPath
            ' WaitOne(0) tests the mutex without blocking, and False means another instance holds
            ' it. AbandonedMutexException means a previous holder ended without releasing the
            ' mutex; ownership then passes to this thread, so the mutex counts as acquired.
            Try
                _Chk = _Ms.WaitOne(0, False) '２重起動しているか
            Catch ex As AbandonedMutexException
                _Chk = True
            End Try
            If Not _Chk Then
                ' The designer already shows the tray icon; hide it, or Mono removes it after exit.
                _FormMain._NI.Visible = False
                Exit Sub
            End If

            ' These switches hold only when TalmeTia.txt is missing or lacks the key, because
            ' _ReadIni runs later. For example, /preview:400 together with "Preview Size=250" in
            ' the file ends at 250. The text after the nine-character prefix must be an integer;
            ' otherwise CInt throws, and the outer handler logs it and Main returns without
            ' showing the form.
            For Each _StrCL In My.Application.CommandLineArgs

                If _StrCL.ToLower.StartsWith("/comment:") Then
                    _RqComment = True
                    _ComLen = CInt(_StrCL.Substring(9))
                End If
                If _StrCL.ToLower.StartsWith("/preview:") Then
                    _PreviewSize = CInt(_StrCL.Substring(9))
                End If

            Next

            ' A failure here only disables the plug-in support: startup continues with _SpiEnb
            ' False.
            Try
                _SPI = New OzSPI.OzSpi("\spi")
                _SPIExtList = _SPI.CorrespondingType
                _SpiEnb = True
            Catch ex As Exception
                _SpiEnb = False
            End Try

            _ReadTxt()

            _Asm = Reflection.Assembly.GetExecutingAssembly()

            ' Icons are read from embedded resources once at start and kept in module fields;
            ' _MyIcon starts as the tray icon.
            Dim Resource As Stream = _Asm.GetManifestResourceStream("TalmeTia.TalmeTia.ico")
            _NI_Icon = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.OzDTML.ico")
            _NI_IconL = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.OzDTMR.ico")
            _NI_IconR = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.OzDTMD.ico")
            _NI_IconD = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.WinLogo.ico")
            _SysIcon = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.FolderIcon.ico")
            _FolderIcon = New Icon(Resource, New Size(New Point(16)))

            Resource = _Asm.GetManifestResourceStream("TalmeTia.LinkFolderIcon.ico")
            _LinkFolderIcon = New Icon(Resource, New Size(New Point(16)))

            _MyIcon = _NI_Icon

            ' Only the current user's folders are known here; the all-users ones need
            ' SHGetFolderPath and are found in _MakeCheck.
            _CUDskTop = My.Computer.FileSystem.SpecialDirectories.Desktop
            _CUPgm = My.Computer.FileSystem.SpecialDirectories.Programs
            _StrUp(2) = _CUPgm & "\Startup"
            _StrUp(3) = _CUPgm & "\スタートアップ"
            _AdmTl(2) = _CUPgm & "\Administrative Tools"
            _AdmTl(3) = _CUPgm & "\管理ツール"
            _Acc(2) = _CUPgm & "\Accessories"
            _Acc(3) = _CUPgm & "\アクセサリ"

            ' The bitmap takes the primary screen's size, and _ScrnW and _ScrnH are read back from
            ' it.
            _Scrn = New Bitmap(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width, System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height)
            _ScrnW = _Scrn.Width
            _ScrnH = _Scrn.Height

            ' The worker is configured before its single start, and IsBusy guards against starting
            ' it twice.
            _BGW_MenuItem.WorkerReportsProgress = True
            _BGW_MenuItem.WorkerSupportsCancellation = True
            If Not _BGW_MenuItem.IsBusy Then
                _BGW_MenuItem.RunWorkerAsync()
            End If

            _MyPID = System.Diagnostics.Process.GetCurrentProcess.Id
            _hWndDT = GetDesktopWindow()

            _StrCL = "BelvaraDeskTopMenu Ver " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
            _StrCL = _StrCL.Substring(0, _StrCL.Length - 2)
            _FormMain._NI.Text = _StrCL

            ' Runs after the defaults and the command-line pass, so file values win; it also shows
            ' the ring form when Ring is True.
            _ReadIni()

            ' Blocks in the main form's message loop until the application exits; the lines after
            ' it run at shutdown.
            Application.Run(_FormMain)
            ' Holds the mutex until the program ends; unreferenced, it could be finalized and freed.
            GC.KeepAlive(_Ms)

            ' Asks the worker to stop without waiting for it.
            _BGW_MenuItem.CancelAsync()

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads TalmeTia.txt (code page 932). Lines start as "key=value" settings. A line "&lt;ng
    ''' process&gt;" or "&lt;no ring process&gt;" switches to the ring exclusion list, and "&lt;no
    ''' list process&gt;" switches to the list exclusion list. Keys and list entries are matched
    ''' lower-case.
    ''' </summary>
    Public Sub _ReadIni()

        Dim _Bf As String
        Dim _StrKey As String
        Dim _StrVal As String
        Dim _Flg1 As Boolean
        Dim _Flg2 As Boolean


        Try
            _Flg1 = False
            _Flg2 = False
            ' With no file, both lists keep their contents and _Inzed is left as it was.
            If Not File.Exists(_MyPath & "\TalmeTia.txt") Then
                Exit Sub
            End If
            ' The lists are cleared only once the file is known to exist, so a reload replaces
            ' them instead of appending to them.
            _NoRingList.Clear()
            _NoListList.Clear()

            Using _SR As New StreamReader(_MyPath & "\TalmeTia.txt", System.Text.Encoding.GetEncoding(932))
                Do Until _SR.Peek() < 0
                    _Bf = Trim(_SR.ReadLine())
                    If _Bf = "" Then
                    ElseIf _Bf.ToLower = "<ng process>" OrElse _Bf.ToLower = "<no ring process>" Then
                        _Flg1 = True
                    ElseIf _Bf.ToLower = "<no list process>" Then
                        _Flg1 = False
                        _Flg2 = True
                    Else
                        If _Flg2 Then
                            If Not _Bf = "" Then
                                _NoListList.Add(_Bf.ToLower)
                            End If
                        ElseIf _Flg1 Then
                            If Not _Bf = "" Then
                                _NoRingList.Add(_Bf.ToLower)
                            End If
                        Else
                            ' The key ends at the first "=", so a value may itself contain "=". In
                            ' the settings section, lines without "=" are ignored, as are lines
                            ' whose key or value is empty.
                            If _Bf.IndexOf("=") > -1 Then
                                _StrKey = Trim(_Bf.Substring(0, _Bf.IndexOf("="))).ToLower
                                _StrVal = Trim(_Bf.Substring(_Bf.IndexOf("=") + 1))
                                If _StrKey = "" OrElse _StrVal = "" Then
                                    Continue Do
                                End If
                                ' Unknown keys are ignored. CBool accepts True and False in any
                                ' case, and numbers, where zero is False. A value that cannot be
                                ' converted throws; the outer handler then stops reading, and the
                                ' form updates below and _Inzed are skipped.
                                Select Case _StrKey.ToLower
                                    Case "comment"
                                        _RqComment = CBool(_StrVal)
                                    Case "comment length"
                                        _ComLen = CInt(_StrVal)
                                    Case "save"
                                        _RqSave = CBool(_StrVal)
                                    Case "auto save"
                                        _RqAutoSave = CBool(_StrVal)
                                    Case "use send text"
                                        _RqSendTxt = CBool(_StrVal)
                                    Case "use sendkey"
                                        _RqSndK = CBool(_StrVal)
                                    Case "preview size"
                                        _PreviewSize = CInt(_StrVal)
                                    Case "ring"
                                        ' _RingBak keeps a copy of the Ring value read from the
                                        ' file.
                                        _RqRing = CBool(_StrVal)
                                        _RingBak = _RqRing
                                    Case "ring width"
                                        _RingWidth = CInt(_StrVal)
                                    Case "ring size"
                                        _RingSize = CInt(_StrVal)
                                    Case "rotation"
                                        _RqRot = CBool(_StrVal)
                                    Case "rotation speed"
                                        _RotSpeed = CInt(_StrVal)
                                    ' Colours are stored as the signed ARGB integer that _WrtIni
                                    ' writes; for example, Color.Yellow is -256.
                                    Case "ring color 1"
                                        _RingCol1 = Color.FromArgb(CInt(_StrVal))
                                    Case "ring color 2"
                                        _RingCol2 = Color.FromArgb(CInt(_StrVal))
                                    Case "resume time"
                                        _ResumeTimeInt = CInt(_StrVal)
                                End Select
                            End If
                        End If
                    End If
                Loop
            End Using

            ' The options and resume forms get these values only after a parse that completes.
            _FormOpt._ChkB_SendTxt.Checked = _RqSendTxt
            _FormOpt._UD_Resume.IntTime = _ResumeTimeInt
            _FormResume._UD_Resume.IntTime = _ResumeTimeInt

            If _RqRing Then
                _MakeRing()
                _FormRing.Show()
            End If

            _Inzed = True

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites TalmeTia.txt in code page 932 with every setting in a fixed order, then the two
    ''' process lists. Keys are written in mixed case and booleans as True or False; _ReadIni
    ''' lower-cases the keys and parses the values back. The no-ring section comes before the
    ''' no-list one because, on reading, every line after &lt;No List Process&gt; goes to the
    ''' no-list list.
    ''' </summary>
    Public Sub _WrtIni()

        Dim _Str1 As String
        Dim _Str2 As String

        Try
            Using _SW As New StreamWriter(_MyPath & "\TalmeTia.txt", False, System.Text.Encoding.GetEncoding(932))
                With _SW
                    .WriteLine("Comment=" & _RqComment.ToString)
                    .WriteLine("Comment Length=" & _ComLen.ToString)
                    .WriteLine("Preview Size=" & _PreviewSize.ToString)
                    .WriteLine("Save=" & _RqSave.ToString)
                    .WriteLine("Auto Save=" & _RqAutoSave.ToString)
                    .WriteLine("Use Send Text=" & _RqSendTxt.ToString)
                    .WriteLine("Use SendKey=" & _RqSndK.ToString)
                    .WriteLine("Ring=" & _RqRing.ToString)
                    .WriteLine("Ring Width=" & _RingWidth.ToString)
                    .WriteLine("Ring Size=" & _RingSize.ToString)
                    .WriteLine("Rotation=" & _RqRot.ToString)
                    .WriteLine("Rotation Speed=" & _RotSpeed.ToString)
                    .WriteLine("Ring Color 1=" & _RingCol1.ToArgb.ToString)
                    .WriteLine("Ring Color 2=" & _RingCol2.ToArgb.ToString)
                    .WriteLine("Resume Time=" & _ResumeTimeInt.ToString)
                    ' A section is written only when its list has entries; blank entries are
                    ' dropped and the rest are trimmed and lower-cased.
                    If _NoRingList.Count > 0 Then
                        .WriteLine("")
                        .WriteLine("<No Ring Process>")
                        For Each _Str1 In _NoRingList
                            If Not Trim(_Str1) = "" Then
                                .WriteLine(Trim(_Str1.ToLower))
                            End If
                        Next
                    End If
                    If _NoListList.Count > 0 Then
                        .WriteLine("")
                        .WriteLine("<No List Process>")
                        For Each _Str2 In _NoListList
                            If Not Trim(_Str2) = "" Then
                                .WriteLine(Trim(_Str2.ToLower))
                            End If
                        Next
                    End If
                End With
            End Using

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the all-users desktop and programs folders, then loads the menu from
    ''' TalmeTia_Menu.sqlite. It builds the menu from scratch when the file is missing or either
    ''' table is empty.
    ''' </summary>
    Public Sub _MakeCheck()

        Dim _CntM As Integer
        Dim _CntMF As Integer
        Dim _StrDB As String
        Dim _Str As FixedLengthString
        Dim _Res As Integer

        Try
            _StrDB = "Version=3;Data Source=" & _MyPath & "\TalmeTia_Menu.sqlite;New=False;Compress=True;"
            ' SHGetFolderPath writes into a fixed 260-character buffer; the trailing nulls are
            ' trimmed below. On failure the path stays "".
            _Str = New FixedLengthString(260)

            _CntM = 0
            _CntMF = 0

            ' Each path is reset first, so a failed lookup leaves "" rather than an earlier value.
            _AllDskTop = ""
            _Res = SHGetFolderPath(0, CSIDL_COMMON_DESKTOPDIRECTORY, 0, 0, _Str.Value)
            If _Res = S_OK Then
                _AllDskTop = _Str.Value.TrimEnd(vbNullChar)
            End If
            _AllPgm = ""
            ' The same buffer is reused: this call overwrites the first path, whose trimmed copy
            ' is already kept.
            _Res = SHGetFolderPath(0, CSIDL_COMMON_PROGRAMS, 0, 0, _Str.Value)
            If _Res = S_OK Then
                _AllPgm = _Str.Value.TrimEnd(vbNullChar)
            End If
            ' Indices 0 and 1 hold the all-users English and Japanese names. If the programs path
            ' was not found, they become names such as "\Startup" with no folder in front.
            _StrUp(0) = _AllPgm & "\Startup"
            _StrUp(1) = _AllPgm & "\スタートアップ"
            _AdmTl(0) = _AllPgm & "\Administrative Tools"
            _AdmTl(1) = _AllPgm & "\管理ツール"
            _Acc(0) = _AllPgm & "\Accessories"
            _Acc(1) = _AllPgm & "\アクセサリ"

            ' A missing database counts as a first run: the menu is built fresh and nothing is
            ' read.
            If Not File.Exists(_MyPath & "\TalmeTia_Menu.sqlite") Then
                _MakeFirst()
                Exit Sub
            End If
            ' Each count uses its own connection, which is disposed at once. A database lacking
            ' one of the tables throws; this is logged, and the menu is then neither read nor
            ' built.
            Using _SLC As New SQLiteConnection
                Using _SLCMD As New SQLiteCommand
                    _SLC.ConnectionString = _StrDB
                    _SLCMD.Connection = _SLC
                    _SLCMD.CommandText = "Select Count(*) From Menu"
                    _SLC.Open()
                    _CntM = CInt(_SLCMD.ExecuteScalar)
                End Using
            End Using
            Using _SLC As New SQLiteConnection
                Using _SLCMD As New SQLiteCommand
                    _SLC.ConnectionString = _StrDB
                    _SLCMD.Connection = _SLC
                    _SLCMD.CommandText = "Select Count(*) From Menu_File"
                    _SLC.Open()
                    _CntMF = CInt(_SLCMD.ExecuteScalar)
                End Using
            End Using
            ' Both tables must have rows. One empty table counts as no saved menu, and _MakeFirst
            ' builds it again.
            If _CntM > 0 AndAlso _CntMF > 0 Then
                _ReadDB()
            Else
                _MakeFirst()
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Attaches _TSIAdd under the menu path in _Tag, whose parts are item names joined by
    ''' backslashes. The first part names a top-level item in _TSIList, the middle parts name
    ''' submenus under it, and the last part names the new item itself, so it is not walked.
    ''' Example: "_MI_SM\Apps\Editor" finds _MI_SM, then its child Apps, and adds the item there.
    ''' </summary>
    Public Sub _AddReadMISub(ByVal _Tag As String, ByVal _TSIAdd As ToolStripItem)

        Dim _MI As ToolStripItem
        Dim _Tags() As String
        Dim _IndIdx As Integer
        Dim _MIS As ToolStripMenuItem
        Dim _BMis As ToolStripItem
        Dim _I As Integer
        Dim _J As Integer

        Try
            _IndIdx = -1
            _Tags = _Tag.Split("\"c)
            For _I = 0 To _TSIList.Count - 1
                _MI = _TSIList(_I)
                ' Matching a top-level name also caches the well-known items in module fields, so
                ' other code can reach them without a search.
                If TypeOf _MI Is ToolStripMenuItem Then
                    If _MI.Name = _Tags(0) Then
                        _IndIdx = _I
                        If _MI.Name = "_MI_Tsk" Then
                            _MI_Task = CType(_MI, ToolStripMenuItem)
                        ElseIf _MI.Name = "_MI_CpTxt" Then
                            _MI_CopyText = CType(_MI, ToolStripMenuItem)
                        ElseIf _MI.Name = "_MI_SM" Then
                            _MI_SM = CType(_MI, ToolStripMenuItem)
                        ElseIf _MI.Name = "_MI_StartUp" Then
                            _MI_SU = CType(_MI, ToolStripMenuItem)
                        ElseIf _MI.Name = "_MI_AdminTool" Then
                            _MI_AT = CType(_MI, ToolStripMenuItem)
                        ElseIf _MI.Name = "_MI_Accessories" Then
                            _MI_Ac = CType(_MI, ToolStripMenuItem)
                        End If
                        Exit For
                    End If
                End If
            Next

            ' When no top-level item matches, nothing is added.
            If _IndIdx > -1 Then
                _MIS = CType(_TSIList(_IndIdx), ToolStripMenuItem)
                If _Tags.Length > 2 Then
                    ' If a middle name has no match, _MIS stays at the last level found and the
                    ' item is added there. A two-part tag skips this loop and adds directly under
                    ' the top-level item.
                    For _J = 1 To _Tags.Length - 2
                        For Each _BMis In _MIS.DropDownItems
                            If _BMis.Name = _Tags(_J) Then
                                _MIS = CType(_BMis, ToolStripMenuItem)
                                Exit For
                            End If
                        Next

                    Next
                End If
                _MIS.DropDownItems.Add(_TSIAdd)
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the list chosen by _Tgt with records for every item of the main context menu, walking
    ''' the whole tree under each top-level item.
    ''' </summary>
    Public Sub _MI2VMI(ByVal _Tgt As Integer)
        Try
            Dim _TSI As ToolStripItem

            For Each _TSI In _FormMain._CMS1.Items
                _MI2VMI2(_TSI, _TSI.Name, _Tgt)
            Next

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes one record for _MI with _Full as its path, then recurses into its drop-down with each
    ''' child's name appended, so _MI_SM is followed by _MI_SM\Child. A record whose path is already
    ''' in the target list is not added again, since equality is by _Tag.
    ''' </summary>
    Public Sub _MI2VMI2(ByVal _MI As ToolStripItem, ByVal _Full As String, ByVal _Tgt As Integer)

        Dim _VMI As _VMenuItem

        Dim _TSI As ToolStripItem

        Try
            _VMI = New _VMenuItem
            _VMI._Name = _MI.Name
            _VMI._Text = _MI.Text
            _VMI._Tag = _Full
            _VMI._IsDir = False
            _VMI._IsSep = False
            _VMI._IsLink = False
            _VMI._IsTop = True
            _VMI._IsDmy = False
            If Not _MI.Image Is Nothing Then
                _VMI._Image = _MI.Image
            Else
                _VMI._Image = Nothing
            End If
            ' Any backslash in the path means the item is below the top level.
            If _Full.IndexOf("\"c) > -1 Then
                _VMI._IsTop = False
            End If

            ' Separators get the text "-" so they can be told apart in the list.
            If TypeOf _MI Is ToolStripSeparator Then
                _VMI._Text = "-"
                _VMI._IsSep = True
            End If
            ' These two items count as folders with the folder icon even while their drop-downs
            ' are empty.
            If _MI.Name = "_MI_DT" OrElse _MI.Name = "_MI_SM" Then
                _VMI._Image = _FolderIcon.ToBitmap
                _VMI._IsDir = True
            End If

            ' Any item that currently has children is also a folder.
            If TypeOf _MI Is ToolStripMenuItem AndAlso DirectCast(_MI, ToolStripMenuItem).DropDownItems.Count > 0 Then
                _VMI._IsDir = True
            End If
            If _Tgt = 1 Then
                If Not _VMenuItemList1.IndexOf(_VMI) > -1 Then
                    _VMenuItemList1.Add(_VMI)
                End If
            Else
                If Not _VMenuItemList2.IndexOf(_VMI) > -1 Then
                    _VMenuItemList2.Add(_VMI)
                End If
            End If

            If TypeOf _MI Is ToolStripMenuItem AndAlso DirectCast(_MI, ToolStripMenuItem).DropDownItems.Count > 0 Then
                For Each _TSI In DirectCast(_MI, ToolStripMenuItem).DropDownItems
                    _MI2VMI2(_TSI, _Full & "\" & _TSI.Name, _Tgt)
                Next
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a menu item from its parent's drop-down, then drops its record and all descendant
    ''' records from the chosen list.
    ''' </summary>
    Public Sub _RmvVMI(ByVal _VMI As _VMenuItem, ByVal _Tgt As Integer)
        Dim _MII As ToolStripMenuItem
        Dim _LstIC As Integer
        Dim _LstIE As Integer
        Dim _LstINC As Integer
        Dim _LstINE As Integer
        Dim _VMIT As _VMenuItem
        Dim _MIP As ToolStripMenuItem

        Try
            ' The item found with selector 0 is removed from the drop-down of the item found with
            ' selector 1.
            _MII = _GetMI(_VMI, 0, _Tgt)
            _MIP = _GetMI(_VMI, 1, _Tgt)
            _MIP.DropDownItems.Remove(_MII)
            If _Tgt = 1 Then
                ' Descendants are matched by the path plus a backslash, so "A\B" removes "A\B\C"
                ' but not "A\BC". The loop runs backwards so RemoveAt does not shift entries not
                ' yet checked.
                For _LstIC = _VMenuItemList1.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList1(_LstIC)
                    If _VMIT._Tag.StartsWith(_VMI._Tag & "\") Then
                        _VMenuItemList1.RemoveAt(_LstIC)
                    End If
                Next

                ' The item's own record is removed last, and the loop stops at the first exact
                ' match from the end.
                For _LstINC = _VMenuItemList1.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList1(_LstINC)
                    If _VMIT._Tag = _VMI._Tag Then
                        _VMenuItemList1.RemoveAt(_LstINC)
                        Exit For
                    End If
                Next
            Else
                For _LstIE = _VMenuItemList2.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList2(_LstIE)
                    If _VMIT._Tag.StartsWith(_VMI._Tag & "\") Then
                        _VMenuItemList2.RemoveAt(_LstIE)
                    End If
                Next

                For _LstINE = _VMenuItemList2.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList2(_LstINE)
                    If _VMIT._Tag = _VMI._Tag Then
                        _VMenuItemList2.RemoveAt(_LstINE)
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties an item's drop-down and drops the records of all its descendants from the chosen
    ''' list, keeping the item's own record.
    ''' </summary>
    Public Sub _RmvChildVMI(ByVal _VMI As _VMenuItem, ByVal _Tgt As Integer)
        Dim _MII As ToolStripMenuItem
        Dim _IC As Integer
        Dim _IE As Integer
        Dim _VMIT As _VMenuItem

        Try
            _MII = _GetMI(_VMI, 0, _Tgt)
            _MII.DropDownItems.Clear()
            If _Tgt = 1 Then
                For _IC = _VMenuItemList1.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList1(_IC)
                    If _VMIT._Tag.StartsWith(_VMI._Tag & "\") Then
                        _VMenuItemList1.RemoveAt(_IC)
                    End If
                Next
            Else
                For _IE = _VMenuItemList2.Count - 1 To 0 Step -1
                    _VMIT = _VMenuItemList2(_IE)
                    If _VMIT._Tag.StartsWith(_VMI._Tag & "\") Then
                        _VMenuItemList2.RemoveAt(_IE)
                    End If
                Next
            End If


        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists a folder's subfolders, sorted, followed by its files, sorted, all as full paths. A
    ''' .lnk whose target is a folder is listed as that folder.
    ''' </summary>
    Public Function _GetSubDir(ByVal _Base As String) As List(Of String)

        Dim _SubDirStr As String
        Dim _Lnk As IWshShortcut
        Dim _Dirs() As String
        Dim _Files() As String
        Dim _DirList As List(Of String)
        Dim _DirFList As List(Of String)

        Try
            _DirList = New List(Of String)
            _DirFList = New List(Of String)

            ' A shortcut to anything but a folder, or a plain file, gives an empty list, not
            ' Nothing.
            If File.Exists(_Base) AndAlso Path.GetExtension(_Base).ToLower = ".lnk" Then
                _Lnk = CType(_Shell.CreateShortcut(_Base), IWshShortcut)
                If Not Directory.Exists(_Lnk.TargetPath) Then
                    Return _DirList
                Else
                    _Base = _Lnk.TargetPath
                End If
            ElseIf Not Directory.Exists(_Base) AndAlso File.Exists(_Base) Then
                Return _DirList
            End If
            ' Each group is sorted by full path, and subfolders always come before files.
            _Dirs = Directory.GetDirectories(_Base)
            For Each _SubDirStr In _Dirs
                _DirList.Add(_SubDirStr)
            Next
            _DirList.Sort()

            _Files = Directory.GetFiles(_Base, "*", SearchOption.TopDirectoryOnly)
            For Each _SubDirStr In _Files
                _DirFList.Add(_SubDirStr)
            Next
            _DirFList.Sort()

            _DirList.AddRange(_DirFList)
            Return _DirList
        Catch ex As Exception
            _LogOut(ex)
        End Try
        ' Reached only after an exception, such as a missing or unreadable folder; the caller then
        ' gets Nothing instead of a list.
        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the first record in the chosen list whose _Tag equals _Path. With no match it
    ''' returns Nothing, which for this structure is a default value whose _Tag is Nothing and whose
    ''' flags are False.
    ''' </summary>
    Public Function _GetVMI(ByVal _Path As String, ByVal _Tgt As Integer) As _VMenuItem

        Dim _VMIT As _VMenuItem

        Try
            If _Tgt = 1 Then
                For Each _VMIT In _VMenuItemList1
                    If _VMIT._Tag = _Path Then
                        Return _VMIT
                    End If
                Next
            Else
                For Each _VMIT In _VMenuItemList2
                    If _VMIT._Tag = _Path Then
                        Return _VMIT
                    End If
                Next
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Same search as _GetVMI, but it only reports whether an exact path exists.
    ''' </summary>
    Public Function _FndVMI(ByVal _Path As String, ByVal _Tgt As Integer) As Boolean

        Dim _VMIT As _VMenuItem

        Try
            If _Tgt = 1 Then
                For Each _VMIT In _VMenuItemList1
                    If _VMIT._Tag = _Path Then
                        Return True
                    End If
                Next
            Else
                For Each _VMIT In _VMenuItemList2
                    If _VMIT._Tag = _Path Then
                        Return True
                    End If
                Next
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Hover handler for menu items. It brings the main form forward and focuses the menu so the
    ''' injected key reaches it; for an item with children it then sends Right Arrow to open the
    ''' submenu and focuses that. _BaseMI records the hovered item for _MI_MouseDownBase.
    ''' </summary>
    Public Sub _MI_MouseEnterBase(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            _FormMain.Activate()
            _FormMain._CMS1.Focus()

            If TypeOf sender Is ToolStripMenuItem Then
                _BaseMI = CType(sender, ToolStripMenuItem)
                If Not _BaseMI.DropDown Is Nothing AndAlso _BaseMI.DropDownItems.Count > 0 Then
                    _SndKey(Keys.Right)
                    If Not _BaseMI Is Nothing Then
                        _BaseMI.DropDown.Focus()
                    End If
                End If
            Else
                ' Separators and other non-menu items clear the hovered item.
                _BaseMI = Nothing
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving an item clears the hover target, so a later press uses only _SelMI.
    ''' </summary>
    Public Sub _MI_MouseLeaveBase(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            _BaseMI = Nothing

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes a mouse press to a click handler. The item in _SelMI wins over the hovered _BaseMI,
    ''' and names starting with _mi_tsk_ go to the task handler.
    ''' </summary>
    Public Sub _MI_MouseDownBase(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Try
            If Not _SelMI Is Nothing Then
                If _SelMI.Name.ToLower.StartsWith("_mi_tsk_") Then
                    _MI_ClickTask(_SelMI, e)
                Else
                    _MI_Click(_SelMI, e)
                End If
            ElseIf Not _BaseMI Is Nothing Then
                _MI_Click(_BaseMI, e)
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paint events track the selection: any menu item that paints while selected becomes _SelMI,
    ''' the target used by _MI_MouseDownBase.
    ''' </summary>
    Public Sub _MI_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        Try
            If TypeOf sender Is ToolStripMenuItem AndAlso DirectCast(sender, ToolStripMenuItem).Selected Then
                _SelMI = CType(sender, ToolStripMenuItem)
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' A right-button release restores the saved right-click point before calling _RClick, then
    ''' clears _InShow.
    ''' </summary>
    Public Sub _MI_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                _RClickPoint = _RCPBackPoint
                _RClick()
                _InShow = False
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' _MI_CpTxtBase remembers the submenu being built, so the reload entry can rebuild the same
    ''' one. _Force is not read here.
    ''' </summary>
    Public Sub _AdCopyText(ByVal _CurMI As ToolStripMenuItem, ByVal _Force As Boolean)
        Try

            _MI_CpTxtBase = _CurMI

            _Read_CopyText(_CurMI)

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the snippet submenu on every call. If the clipboard holds text, it gets a paste
    ''' entry and an "add" entry, followed by "reload", a separator, then one entry per line of
    ''' TalmeTia_定型文.txt.
    ''' </summary>
    Public Sub _Read_CopyText(ByVal _MI_Base As ToolStripMenuItem)

        Dim _SepTx As ToolStripSeparator
        Dim _MI_STM As ToolStripMenuItem
        Dim _MI_GT As ToolStripMenuItem
        Dim _MI_Res As ToolStripMenuItem
        Dim _StrRd As String
        Dim _I As Integer
        Dim _StrDec As String

        Try
            ' Old entries are removed first, so every call starts from an empty submenu.
            _MI_Base.DropDownItems.Clear()
            _ClipText = ""
            _ClipText = Clipboard.GetText()

            If Not Trim(_ClipText) = "" Then
                _MI_STM = New ToolStripMenuItem
                _MI_STM.Name = "_MI_SetClipTxt"
                ' The label drops half-width and full-width spaces, turns CRLF into "_" and keeps
                ' at most 20 characters; for example, "ab cd" CRLF "ef" shows as "abcd_ef".
                _StrRd = Trim(_ClipText).Replace(" ", "").Replace("　", "").Replace(vbCrLf, "_")
                If _StrRd.Length > 20 Then
                    _MI_STM.Text = _StrRd.Substring(0, 20)
                Else
                    _MI_STM.Text = _StrRd
                End If
                _MI_STM.Tag = ""
                AddHandler _MI_STM.MouseDown, AddressOf _MI_Click_PasteClipTxt
                _MI_Base.DropDownItems.Add(_MI_STM)

                _MI_GT = New ToolStripMenuItem
                _MI_GT.Name = "_MI_GetCpTxt"
                _MI_GT.Text = "クリップボード↑を定型文に追加"
                _MI_GT.Tag = ""
                AddHandler _MI_GT.MouseDown, AddressOf _MI_Click_AdCopyText
                _MI_Base.DropDownItems.Add(_MI_GT)
            End If

            _MI_Res = New ToolStripMenuItem
            _MI_Res.Name = "_MI_ReReadCpTxt"
            _MI_Res.Text = "定型文.txtを再読み込み"
            _MI_Res.Tag = ""
            AddHandler _MI_Res.MouseDown, AddressOf _MI_Click_ReRead_CopyText
            _MI_Base.DropDownItems.Add(_MI_Res)

            _SepTx = New ToolStripSeparator
            _SepTx.Name = "_SepTx"
            _MI_Base.DropDownItems.Add(_SepTx)

            If Not File.Exists(_MyPath & "\TalmeTia_定型文.txt") Then
                Exit Sub
            End If

            ' _CpyStr is rebuilt from the file each time, so the Tag indices given below match the
            ' file's line order.
            _CpyStr.Clear()

            Using _SR As New StreamReader(_MyPath & "\TalmeTia_定型文.txt", System.Text.Encoding.GetEncoding(932))
                Do Until _SR.Peek() < 0
                    _StrRd = _SR.ReadLine
                    ' A protected line is decrypted for use. If decryption fails, _DecPas returns
                    ' "" and the line is kept as stored.
                    If _StrRd.ToLower.Contains("%pass:") Then
                        _StrDec = _DecPas(_StrRd)
                        If Not _StrDec = "" Then
                            _StrRd = _StrDec
                        End If
                    End If
                    _CpyStr.Add(_StrRd)
                Loop
            End Using

            If _CpyStr.Count = 0 Then
                Exit Sub
            End If

            For _I = 0 To _CpyStr.Count - 1
                ' An empty line becomes a separator but still uses up its index, so each later
                ' item's Tag stays equal to its line index in _CpyStr.
                If _CpyStr(_I) = "" Then
                    _SepTx = New ToolStripSeparator
                    _SepTx.Name = "_SepTx" & _I.ToString
                    _MI_Base.DropDownItems.Add(_SepTx)
                Else
                    _MI_STM = New ToolStripMenuItem
                    _MI_STM.Name = "_MI_CpTxt_" & _I.ToString
                    _StrRd = _CpyStr(_I)
                    ' Text from "## " on is the text to send (送信文字列); the label shows the title before it.
                    If _StrRd.Contains("## ") Then
                        _StrRd = _StrRd.Substring(0, _StrRd.IndexOf("## "))
                    End If
                    ' %ENTER% marks a line break in stored text; labels show it as "_" and drop
                    ' spaces, so "Hi%ENTER%there" becomes "Hi_there".
                    _StrRd = _StrRd.Replace("%ENTER%", "_").Replace(" ", "")
                    If _StrRd.Length > 20 Then
                        _MI_STM.Text = _StrRd.Substring(0, 20)
                    Else
                        _MI_STM.Text = _StrRd
                    End If
                    _MI_STM.Tag = _I.ToString

                    AddHandler _MI_STM.MouseDown, AddressOf _MI_Click_SendKeyCode

                    _MI_Base.DropDownItems.Add(_MI_STM)
                End If
            Next

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    Public Sub _MI_Click_AdCopyText(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' The clipboard is checked only for the presence of text. The text used is _ClipText,
            ' captured when the submenu was built, which may differ from what the clipboard holds
            ' now.
            If Not Clipboard.ContainsText Then
                Exit Sub
            End If

            ' Line breaks are stored as %ENTER%, so multi-line text fits on one line of the
            ' snippet file.
            _ClipText = _ClipText.Replace(vbCrLf, "%ENTER%")

            ' An exact duplicate of an existing line is never added.
            If _CpyStr.Contains(_ClipText) Then
                Exit Sub
            End If

            _CpTxtPos = -1
            ' The right button opens the add form with the text for editing and adds nothing here;
            ' any other button appends the text and saves.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                _FormAdText._TB_Title.Text = ""
                _FormAdText._TB_AddText.Text = _ClipText
                _FormAdText.Show()
            Else
                If Not _CpyStr.Contains(_ClipText) Then
                    _CpyStr.Add(_ClipText)
                    Dim _I As Integer
                    Dim _Bf As String


                    ' The whole file is rewritten from _CpyStr. Lines are trimmed, and each line
                    ' containing %pass: is encrypted again, since _CpyStr holds decrypted text; if
                    ' encryption fails, the plain line is written.
                    Using _SW As New StreamWriter(_MyPath & "\TalmeTia_定型文.txt", False, System.Text.Encoding.GetEncoding(932))
                        With _SW
                            For _I = 0 To _CpyStr.Count - 1
                                _Bf = Trim(_CpyStr(_I))
                                If Not _Bf = "" AndAlso _Bf.ToLower.Contains("%pass:") Then
                                    _Bf = _EncPas(_Bf)
                                    If _Bf = "" Then
                                        _Bf = Trim(_CpyStr(_I))
                                    End If
                                End If
                                .WriteLine(_Bf)
                            Next

                        End With
                    End Using

                    ' Rebuilding the submenu makes the new line appear at once.
                    If Not _MI_CopyText Is Nothing Then
                        _AdCopyText(_MI_CopyText, True)
                    End If
                End If
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the submenu last built by _AdCopyText, whichever item raised the event.
    ''' </summary>
    Public Sub _MI_Click_ReRead_CopyText(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

            _Read_CopyText(_MI_CpTxtBase)

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Encrypts the text in a "%pass:&lt;length&gt;:&lt;text&gt;%" marker with DPAPI for the
    ''' current Windows user. It returns the line with the marker replaced by "%pass:&lt;base64
    ''' length&gt;:&lt;base64&gt;%", keeping the text before and after. It returns "" when there is
    ''' no complete marker or any step fails.
    ''' </summary>
    Public Function _EncPas(ByVal _Src As String) As String
        Dim _S1 As Integer
        Dim _S2 As Integer
        Dim _S3 As Integer
        Dim _Pas As String
        Dim _Encs As Byte()
        Dim _Enc As Byte()
        Dim _Strs As String
        Dim _Len As Integer

        Try
            _S1 = _Src.ToLower.IndexOf("%pass:")
            If _S1 > -1 Then
                ' _S2 is the colon after the length and _S3 a "%" after it; _S3 only confirms that
                ' a closing sign exists.
                _S2 = _Src.ToLower.IndexOf(":", _S1 + 6)
                If _S2 > -1 Then
                    _S3 = _Src.ToLower.IndexOf("%", _S2 + 1)
                    If _S3 > -1 Then
                        ' The length decides how much text is taken, not the first "%" (the text
                        ' may hold one). Example: "id %pass:4:abcd% x" gives _Len 4 and _Pas
                        ' "abcd", and the tail " x" after the "%" that closes the text is kept.
                        _Len = CInt(_Src.Substring(_S1 + 6, _S2 - _S1 - 6))
                        _Pas = _Src.Substring(_S2 + 1, _Len)
                        _Encs = Encoding.UTF8.GetBytes(_Pas)
                        ' CurrentUser scope means only the same Windows account can decrypt the
                        ' data with _DecPas.
                        _Enc = ProtectedData.Protect(_Encs, Nothing, DataProtectionScope.CurrentUser)
                        _Strs = Convert.ToBase64String(_Enc)
                        ' The tail skips the text and its closing "%": the text starts after _S2
                        ' and is _Len long, so the tail starts at _S2 + _Len + 2. In the example
                        ' above, _S2 is 10, so the tail starts at 16, which is " x".
                        Return _Src.Substring(0, _S1 + 6) & _Strs.Length.ToString & ":" & _Strs & "%" & _Src.Substring(_S2 + _Len + 2)
                    End If
                End If
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Reverses _EncPas: it reads the base64 length and text from the marker, decrypts them with
    ''' DPAPI for the current user and returns the line with "%pass:&lt;plain
    ''' length&gt;:&lt;plain&gt;%", a form _EncPas can parse again. It returns "" on a missing
    ''' marker or any failure, for example data protected by another account.
    ''' </summary>
    Public Function _DecPas(ByVal _Src As String) As String
        Dim _S1 As Integer
        Dim _S2 As Integer
        Dim _S3 As Integer
        Dim _Pas As String
        Dim _Encs As Byte()
        Dim _Enc As Byte()
        Dim _Strs As String
        Dim _Len As Integer

        Try
            _S1 = _Src.ToLower.IndexOf("%pass:")
            If _S1 > -1 Then
                _S2 = _Src.ToLower.IndexOf(":", _S1 + 6)
                If _S2 > -1 Then
                    _S3 = _Src.ToLower.IndexOf("%", _S2 + 1)
                    If _S3 > -1 Then
                        _Len = CInt(_Src.Substring(_S1 + 6, _S2 - _S1 - 6))
                        _Strs = _Src.Substring(_S2 + 1, _Len)
                        _Enc = Convert.FromBase64String(_Strs)
                        _Encs = ProtectedData.Unprotect(_Enc, Nothing, DataProtectionScope.CurrentUser)
                        _Pas = Encoding.UTF8.GetString(_Encs)
                        ' The tail starts after the first "%" following the length's colon; base64
                        ' never contains "%", so that sign is the marker's end.
                        Return _Src.Substring(0, _S1 + 6) & _Pas.Length.ToString & ":" & _Pas & "%" & _Src.Substring(_S3 + 1)
                    End If
                End If
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Opens (_Flag True) or closes the IME of the window whose title is exactly _WndTtl, by
    ''' sending WM_IME_CONTROL to that window's default IME window.
    ''' </summary>
    Public Sub _SwitchIME(ByVal _WndTtl As String, ByVal _Flag As Boolean)
        Dim _IMEWnd As Integer
        Dim _MainWnd As Integer
        Dim _Ret As Object
        Try
            _MainWnd = FindWindow(vbNullString, _WndTtl)
            _IMEWnd = ImmGetDefaultIMEWnd(_MainWnd)
            If _Flag Then
                ' The 256-byte array marshals as a non-null pointer, read as a nonzero open state;
                ' Nothing passes zero, the closed state.
                _Ret = SendMessage(_IMEWnd, WM_IME_CONTROL, IMC_SETOPENSTATUS, New Byte(255) {})
            Else
                _Ret = SendMessage(_IMEWnd, WM_IME_CONTROL, IMC_SETOPENSTATUS, Nothing)
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Brings a listed window to the front. The item's Tag holds the process id, the window handle
    ''' and the window title on three CRLF-separated lines. A minimised window is restored, the
    ''' title is activated with AppActivate, and the cursor moves 20 pixels inside the window's
    ''' top-left corner.
    ''' </summary>
    Public Sub _MI_ClickTask(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim _Pid As Integer
        Dim _hWnd_Tgt As IntPtr
        Dim _MIS As ToolStripMenuItem
        Dim _StrTsk As String
        Dim _StrPar As String()
        Dim _Proc As Process
        Dim _RC As RECT
        Dim _Pnt As Point

        Try
            _MIS = CType(sender, ToolStripMenuItem)
            _StrTsk = _ChgStr(_MIS.Tag)

            ' Only task items are handled; any other item returns before the Tag is parsed.
            If Not _MIS.Name.ToLower.StartsWith("_mi_tsk_") Then
                Exit Sub
            End If

            _StrPar = Split(_StrTsk, vbCrLf)
            _Pid = CInt(_StrPar(0))
            _hWnd_Tgt = CType(CLng(_StrPar(1)), IntPtr)

            ' GetProcessById throws when the process has ended, so a stale entry is logged and
            ' nothing is activated.
            _Proc = System.Diagnostics.Process.GetProcessById(_Pid)
            If IsIconic(_hWnd_Tgt) Then
                ShowWindowAsync(_hWnd_Tgt, SW_RESTORE)
            End If
            AppActivate(_StrPar(2))

            _RC = New RECT
            GetWindowRect(_hWnd_Tgt, _RC)

            ' Example: a window at (100, 50) puts the cursor at (120, 70).
            _Pnt = New Point(_RC.left + 20, _RC.top + 20)
            Cursor.Position = _Pnt

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' EnumWindows callback that records in _PrcList each visible, titled window whose process has
    ''' a main window title. It always returns True, so one failing window never stops the
    ''' enumeration.
    ''' </summary>
    Public Function _EnumerateWindow(ByVal _hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

        Dim _PIDx As Integer
        Dim _Bf As String
        Dim _Proc As Process
        Dim _Txt As String
        Dim _RC As RECT
        Dim _StrWndText As String
        Dim _SB As StringBuilder

        Try
            _SB = New StringBuilder(4096)
            _RC = New RECT
            If _hWnd <> IntPtr.Zero AndAlso IsWindowVisible(_hWnd) Then
                GetWindowText(_hWnd, _SB, 4096)
                _StrWndText = _SB.ToString
                ' Untitled windows and text input application windows are skipped; the title is
                ' read first, up to 4096 characters.
                If _StrWndText = "" OrElse _StrWndText.ToLower.EndsWith("microsoft text input application") Then
                ElseIf _StrWndText <> "" Then

                    ' The owner process is looked up by id; if it has exited, the lookup throws
                    ' and only this window is dropped.
                    GetWindowThreadProcessId(_hWnd, _PIDx)
                    _Proc = System.Diagnostics.Process.GetProcessById(_PIDx)
                    If Not _Proc.MainWindowTitle = "" Then

                        GetWindowRect(_hWnd, _RC)
                        ' Only windows with both dimensions zero are skipped; a window with one
                        ' zero dimension is still kept.
                        If _RC.bottom - _RC.top = 0 AndAlso _RC.right - _RC.left = 0 Then
                        Else

                            ' When the executable path cannot be read, the result is "" or
                            ' Nothing, and both compare equal to "" in Visual Basic, so the window
                            ' is not listed.
                            _Bf = _EnumSub(CType(_PIDx, IntPtr))
                            If Not _Bf = "" Then
                                ' Entry layout: process name, window text, process id, window
                                ' handle, executable path.
                                _Txt = _Proc.ProcessName & vbCrLf & _StrWndText & vbCrLf & _PIDx.ToString & vbCrLf & _hWnd.ToString & vbCrLf & _Bf
                                _PrcList.Add(_Txt)
                            End If

                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Reads a process's executable path through a WMI query on Win32_Process by id. With several
    ''' rows the last one wins, with none it returns "", and on an exception it returns Nothing.
    ''' </summary>
    Public Function _EnumSub(ByVal _PID As IntPtr) As String

        Dim _Sx As String
        Dim _So As ManagementObject
        Dim _SOC As ManagementObjectCollection
        Dim _Caps As ManagementObjectSearcher

        Try
            _Sx = ""
            _Caps = New ManagementObjectSearcher
            ' The id is formatted as a plain number, so the query's condition holds only digits.
            _Caps.Query.QueryString = "SELECT * FROM Win32_Process" & " Where ProcessID=" & _PID.ToString
            _SOC = _Caps.Get
            For Each _So In _SOC
                _Sx = CStr(_So("ExecutablePath"))
                _So.Dispose()
            Next
            _SOC.Dispose()
            _Caps.Dispose()
            Return _Sx
        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Suspends the machine after a worker thread has armed a timer to wake it at _ResumeTime. The
    ''' caller blocks for up to about 22 seconds: 2 s for the worker to arm the timer, then up to 10
    ''' s for each of two handshake waits. It suspends only when the worker reports through
    ''' _SleepRdy that the timer is set.
    ''' </summary>
    Public Sub _Sleep_Resume()
        Dim _Thr As Thread

        Try

            _SleepRdy = False
            _SleepFail = True
            _Thr = New Thread(AddressOf _ThrWaitSleep)
            _Thr.Start()
            ' The pause lets the worker create and arm the timer and enter its wait on _LockSleep2
            ' before the pulse below; a pulse sent before that wait starts is lost, and the worker
            ' then gives up after 10 s.
            Thread.Sleep(2000)

            ' TryEnter without a timeout pulses only when the lock is free at once; the worker
            ' holds it only while it is not blocked in Wait.
            If Monitor.TryEnter(_LockSleep2) Then
                Monitor.Pulse(_LockSleep2)
                Monitor.Exit(_LockSleep2)
            End If

            ' Monitor.Wait gives up _LockSleep1 while blocked, so the worker can enter it and
            ' pulse back. An answer given before this wait is seen in _SleepRdy, and a lost one
            ' (arming failed before the wait) ends the wait after 10 s, as the worker's own does.
            If Monitor.TryEnter(_LockSleep1, 10000) Then
                ' Wait also returns True on the pulse the worker's Finally sends after a failure,
                ' so _SleepRdy is checked again; only a True flag leads to suspending.
                If (_SleepRdy OrElse Monitor.Wait(_LockSleep1, 10000)) AndAlso _SleepRdy Then
                    Monitor.Pulse(_LockSleep1)
                    Monitor.Exit(_LockSleep1)
                    _SleepFail = False
                    ' The lock is released before suspending, so the worker is not left waiting
                    ' for it.
                    Application.SetSuspendState(PowerState.Suspend, False, False)
                Else
                    Monitor.Pulse(_LockSleep1)
                    Monitor.Exit(_LockSleep1)
                End If
            End If

        Catch ex As Exception
            _LogOut(ex)
        Finally
            ' Both flags are cleared whatever the outcome, so a later call starts from a known
            ' state.
            _SleepRdy = False
            _SleepFail = False
        End Try

    End Sub

    Public Sub _ThrWaitSleep()
        Dim _Chk As Boolean
        Try

            _SleepRdy = False
            _SleepFail = True
            ' A resume time already past moves forward one day; for example, 07:00 requested at
            ' 22:00 becomes 07:00 the next day. Only one day is added.
            If _ResumeTime < Now Then
                _ResumeTime = _ResumeTime.AddDays(1)
            End If
            ' An auto-reset timer with no name. A zero handle or a failed arm returns early, and
            ' the Finally block then pulses both locks so the caller stops waiting.
            _HTimer = CreateWaitableTimer(Nothing, False, Nothing)
            If _HTimer = IntPtr.Zero Then
                Return
            End If
            Dim _Time As Long
            ' SetWaitableTimer treats a positive due time as an absolute UTC FILETIME, which
            ' ToFileTimeUtc provides. Period 0 makes it fire once, and True asks the system to
            ' wake for it.
            _Time = _ResumeTime.ToFileTimeUtc
            If Not SetWaitableTimer(_HTimer, _Time, 0, Nothing, Nothing, True) Then
                Return
            End If

            ' Waits up to 10 s for the caller's go signal. Wait returning False means no pulse
            ' came, and the worker gives up without reporting ready.
            If Monitor.TryEnter(_LockSleep2) Then
                _Chk = False
                If Monitor.Wait(_LockSleep2, 10000) Then
                    _Chk = True
                End If
                Monitor.Pulse(_LockSleep2)
                Monitor.Exit(_LockSleep2)
                If Not _Chk Then
                    Return
                End If
            Else
                Return
            End If

            ' Only here does _SleepRdy become True, and it is set before the pulse so the waiting
            ' thread sees it when it wakes. The lock is waited for while that thread holds it
            ' on its way into Monitor.Wait.
            If Monitor.TryEnter(_LockSleep1, 10000) Then
                _SleepRdy = True
                _SleepFail = False
                Monitor.Pulse(_LockSleep1)
                Monitor.Exit(_LockSleep1)
            Else
                Return
            End If

            ' Blocks until the timer fires; the Finally block then cancels and closes it.
            WaitForSingleObject(_HTimer, INFINITE)

        Catch ex As Exception
            _LogOut(ex)
        Finally
            If _HTimer <> IntPtr.Zero Then
                CancelWaitableTimer(_HTimer)
                OzPB.CloseHandle(CInt(_HTimer))
                _HTimer = IntPtr.Zero
            End If

            ' These pulses wake any waiter left in either handshake; TryEnter without a timeout
            ' skips a lock another thread holds.
            If Monitor.TryEnter(_LockSleep1) Then
                Monitor.Pulse(_LockSleep1)
                Monitor.Exit(_LockSleep1)
            End If

            If Monitor.TryEnter(_LockSleep2) Then
                Monitor.Pulse(_LockSleep2)
                Monitor.Exit(_LockSleep2)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Turns Nothing and DBNull into "" and anything else into its string, so Tag and database
    ''' values can be read without checks.
    ''' </summary>
    Public Function _ChgStr(ByVal _Obj As Object) As String

        If Not _Obj Is Nothing AndAlso Not IsDBNull(_Obj) Then
            Return CStr(_Obj)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Makes the main form topmost without moving, resizing or activating it.
    ''' </summary>
    Public Sub _SetTopMost()
        Try
            SetWindowPos(_FormMain.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOACTIVATE Or SWP_NOSENDCHANGING Or SWP_NOMOVE Or SWP_NOSIZE Or SWP_SHOWWINDOW)
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the cursor to _RClickPoint and clicks the left button there. Without the MOVE flag,
    ''' the zero dx and dy leave the click at the current cursor position.
    ''' </summary>
    Public Sub _LClick()

        Dim _Input As INPUT
        Dim _RV As Integer

        Try
            _Input = New INPUT()
            Cursor.Position = _RClickPoint

            _Input.type = INPUT_MOUSE
            _Input.mi.dx = 0
            _Input.mi.dy = 0
            _Input.mi.mouseData = 0
            _Input.mi.dwFlags = MOUSEEVENTF_LEFTDOWN
            _Input.mi.time = 0
            _Input.mi.dwExtraInfo = IntPtr.Zero
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))

            ' DoEvents between press and release lets this thread's windows handle the press
            ' before the release is sent.
            Application.DoEvents()

            _Input = New INPUT()

            _Input.type = INPUT_MOUSE
            _Input.mi.dx = 0
            _Input.mi.dy = 0
            _Input.mi.mouseData = 0
            _Input.mi.dwFlags = MOUSEEVENTF_LEFTUP
            _Input.mi.time = 0
            _Input.mi.dwExtraInfo = IntPtr.Zero
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Injects one key press and release through SendInput, with the scan code from MapVirtualKey,
    ''' where map type 0 converts a virtual key to a scan code.
    ''' </summary>
    Public Sub _SndKey(ByVal _Key As Keys)
        Dim _Input As INPUT
        Dim _RV As Integer
        Try
            _Input = New INPUT()

            _Input.type = INPUT_KEYBOARD
            _Input.ki.wVk = CInt(_Key)
            _Input.ki.wScan = MapVirtualKey(CInt(_Key), 0)
            _Input.ki.dwFlags = KEYEVENTF_KEYDOWN
            _Input.ki.time = 0
            _Input.ki.dwExtraInfo = IntPtr.Zero
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))
            ' The key is released again, or it stays pressed.
            _Input.ki.dwFlags = KEYEVENTF_KEYUP
            _RV = SendInput(1, _Input, Marshal.SizeOf(_Input))

            Application.DoEvents()

        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads non-blank, trimmed lines of TalmeTia_TxtExt.txt into _TxtList from index 0. With no
    ''' file or no lines, _TxtList is one element holding Nothing.
    ''' </summary>
    Public Sub _ReadTxt()
        Dim _C As Integer
        Dim _Pt As String

        Try
            ' _C is the last filled index: starting at -1 puts the first kept line at 0, over the
            ' empty slot, and each further line grows the array by one.
            _C = -1
            ReDim _TxtList(0)
            If Not File.Exists(_MyPath & "\TalmeTia_TxtExt.txt") Then
            Else
                Using _SR As New StreamReader(_MyPath & "\TalmeTia_TxtExt.txt", System.Text.Encoding.GetEncoding(932))

                    Do Until _SR.Peek() < 0
                        _Pt = Trim(_SR.ReadLine)
                        If Not _Pt = "" Then
                            _C += 1
                            ReDim Preserve _TxtList(_C)
                            _TxtList(_C) = _Pt
                        End If
                    Loop

                End Using
            End If

        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Fills _DctCPL with a display name for each .cpl file in the system folder except mmsys.cpl.
    ''' Each library is loaded and its CPlApplet export initialised, and each applet is asked for
    ''' its name, first as a string resource from CPL_INQUIRE, then through CPL_NEWINQUIRE. A file
    ''' with no name found is listed under its file name without extension, so desk.cpl becomes
    ''' "desk".
    ''' </summary>
    Public Sub _GetCPL()
        Dim _HLib As IntPtr
        Dim _FncCPl As IntPtr
        Dim _Dlg As CPlAppletDelegate = Nothing
        Dim _Item As Integer
        Dim _Nm As String
        Dim _CPLine As CPLINFO
        Dim _Newa As NEWCPLINFOA
        Dim _Neww As NEWCPLINFOW
        Dim _Ptr1 As IntPtr
        Dim _Ptr2 As IntPtr
        Dim _Size As Integer
        Dim _SizeW As Integer
        Dim _SizeA As Integer
        Dim _Size0 As Integer
        Dim _Item0 As Integer
        Dim _FileN As String
        Dim _I As Integer

        Try
            _Dlg = Nothing
            _DctCPL.Clear()
            For Each _FileN In My.Computer.FileSystem.GetFiles(System.Environment.SystemDirectory, FileIO.SearchOption.SearchTopLevelOnly, "*.cpl")
                _Nm = ""
                If _FileN.ToLower.EndsWith("\mmsys.cpl") Then
                    Continue For
                Else

                    ' Errors in one library are swallowed here, so the remaining files are still
                    ' listed, with the file-name fallback below.
                    Try
                        _HLib = LoadLibrary(_FileN)

                        _Size = Marshal.SizeOf(GetType(CPLINFO))
                        _SizeW = Marshal.SizeOf(GetType(NEWCPLINFOW))
                        _SizeA = Marshal.SizeOf(GetType(NEWCPLINFOA))

                        _FncCPl = GetProcAddress(_HLib, "CPlApplet")
                        If _FncCPl <> IntPtr.Zero Then

                            _Dlg = CType(Marshal.GetDelegateForFunctionPointer(_FncCPl, GetType(CPlAppletDelegate)), CPlAppletDelegate)
                            ' CPL_INIT returning zero means the applet declined to start, so the
                            ' file gets only the file-name entry.
                            If _Dlg(IntPtr.Zero, CPL_INIT, IntPtr.Zero, IntPtr.Zero) <> 0 Then

                                _Item = _Dlg(IntPtr.Zero, CPL_GETCOUNT, IntPtr.Zero, IntPtr.Zero)

                                For _Item0 = 0 To _Item - 1

                                    ' Each buffer is zeroed before the call, so fields an applet
                                    ' leaves unset read as zero; it is freed right after being
                                    ' copied into a managed object.
                                    _Ptr2 = Marshal.AllocCoTaskMem(_Size)
                                    For _I = 0 To _Size - 1
                                        Marshal.WriteByte(_Ptr2, _I, 0)
                                    Next _I
                                    _Dlg(IntPtr.Zero, CPL_INQUIRE, New IntPtr(_Item0), _Ptr2)
                                    _CPLine = CType(Marshal.PtrToStructure(_Ptr2, GetType(CPLINFO)), CPLINFO)
                                    Marshal.FreeCoTaskMem(_Ptr2)

                                    _Nm = LoadResString(_HLib, _CPLine.idName)
                                    If Not _Nm = "" Then
                                        ' A name from a string resource is stored at once and the
                                        ' first one for each file wins; later applets of the same
                                        ' file do not replace it.
                                        If Not _DctCPL.ContainsKey(_FileN) Then
                                            _DctCPL.Add(_FileN, _Nm)
                                        End If

                                    Else
                                        _Ptr1 = Marshal.AllocCoTaskMem(_SizeW)
                                        For _I = 0 To _SizeW - 1
                                            Marshal.WriteByte(_Ptr1, _I, 0)
                                        Next _I

                                        _Dlg(IntPtr.Zero, CPL_NEWINQUIRE, New IntPtr(_Item0), _Ptr1)

                                        ' The first field, dwSize, is written by the applet.
                                        ' Comparing it with the two marshalled sizes picks the
                                        ' Unicode or the ANSI layout, and 0 or any other size
                                        ' leaves no name.
                                        _Size0 = Marshal.ReadInt32(_Ptr1, 0)

                                        Select Case _Size0

                                            Case 0

                                            Case _SizeW
                                                _Neww = CType(Marshal.PtrToStructure(_Ptr1, GetType(NEWCPLINFOW)), NEWCPLINFOW)
                                                _Nm = _Neww.szName
                                            Case _SizeA
                                                _Newa = CType(Marshal.PtrToStructure(_Ptr1, GetType(NEWCPLINFOA)), NEWCPLINFOA)
                                                _Nm = _Newa.szName
                                            Case Else
                                        End Select

                                        Marshal.FreeCoTaskMem(_Ptr1)

                                    End If

                                Next _Item0
                            End If
                        End If

                    Catch ex As Exception
                    End Try

                    If _Nm = "" Then
                        _Nm = Path.GetFileNameWithoutExtension(_FileN)

                    End If
                    If Not _DctCPL.ContainsKey(_FileN) Then
                        _DctCPL.Add(_FileN, _Nm)
                    End If

                End If
            Next

            _Dlg(IntPtr.Zero, CPL_EXIT, IntPtr.Zero, IntPtr.Zero)

        Catch ex As Exception
            _LogOut(ex)
        Finally
            FreeLibrary(_HLib)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the current settings into the options form; the UseSendKey box is enabled only when
    ''' sending text is on.
    ''' </summary>
    Public Sub _MakeOpt()
        Dim _Str As String
        Dim _S As String
        Dim _S2 As String
        Try
            With _FormOpt
                ._ChkB_Save.Checked = _RqSave
                ._ChkB_AutoSave.Checked = _RqAutoSave
                ._ChkB_Comment.Checked = _RqComment
                ._TB_ComLen.Text = _ComLen.ToString
                ._TB_PreviewSize.Text = _PreviewSize.ToString
                ._ChkB_Ring.Checked = _RqRing
                ._TB_RingSize.Text = _RingSize.ToString
                ._TB_RingWidth.Text = _RingWidth.ToString
                ._ChkB_Rot.Checked = _RqRot
                ._TB_RotSpeed.Text = _RotSpeed.ToString
                ._B_RingCol1.BackColor = _RingCol1
                ._B_RingCol2.BackColor = _RingCol2
                ._ChkB_SendTxt.Checked = _RqSendTxt
                ._ChkB_UseSendKey.Enabled = _RqSendTxt
                ._ChkB_UseSendKey.Checked = _RqSndK
                ' Each list is shown one entry per line. Every entry is prefixed with CRLF and the
                ' first two characters are cut, so ["a", "b"] becomes "a" CRLF "b". An empty list
                ' leaves the text box as it was.
                If _NoRingList.Count > 0 Then
                    _Str = ""
                    For Each _S In _NoRingList
                        _Str &= vbCrLf & _S
                    Next
                    ._TB_NoRing.Text = _Str.Substring(2)
                End If
                If _NoListList.Count > 0 Then
                    _Str = ""
                    For Each _S2 In _NoListList
                        _Str &= vbCrLf & _S2
                    Next
                    ._TB_NoList.Text = _Str.Substring(2)
                End If
            End With


        Catch ex As Exception
            _LogOut(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shapes the ring form as a ring _RingSize across and _RingWidth thick, colours it, starts or
    ''' stops its rotation timer and centres it on _HovPoint.
    ''' </summary>
    Public Sub _MakeRing()
        Dim _GP As System.Drawing.Drawing2D.GraphicsPath

        Try
            If _FormRing Is Nothing Then Exit Sub

            With _FormRing
                .Size = New Size(_RingSize, _RingSize)
                _GP = New System.Drawing.Drawing2D.GraphicsPath
                _GP.AddEllipse(New Rectangle(0, 0, _FormRing.Width, _FormRing.Height))
                ' With the path's default alternate fill, the inner ellipse cuts a hole in the
                ' outer one. Example: size 200 and width 3 give an outer 200 x 200 circle and an
                ' inner 194 x 194 one at (3, 3), leaving a 3-pixel band.
                _GP.AddEllipse(New Rectangle(_RingWidth, _RingWidth, _FormRing.Width - _RingWidth * 2, _FormRing.Height - _RingWidth * 2))
                _FormRing.BackColor = _RingCol1
                _FormRing.Region = New System.Drawing.Region(_GP)

            End With

            ' _RingBr holds the second colour and is replaced on each call.
            _RingBr = New SolidBrush(_RingCol2)

            If _RqRot Then
                _FormRing._Tim_Rev.Start()
            Else
                _FormRing._Tim_Rev.Stop()
            End If

            ' Centring example: a 200-pixel ring with its hover point at (500, 300) is placed at
            ' (400, 200).
            _FormRing.Location = New System.Drawing.Point(_HovPoint.X - CInt(_FormRing.Width / 2), _HovPoint.Y - CInt(_FormRing.Height / 2))
        Catch ex As Exception
            _LogOut(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads string resource uID from a loaded module into a 4096-character buffer. The length is
    ''' clamped to what the buffer holds, and zero or a failure gives "".
    ''' </summary>
    Public Function LoadResString(ByVal hInstance As IntPtr, _
    ByVal uID As Integer) As String
        Try
            Dim _S As New System.Text.StringBuilder(4096)
            Dim _StrLen As Integer
            _StrLen = LoadString(hInstance, uID, _S, _S.Capacity)

            _StrLen = Math.Min(_StrLen, _S.Length)
            If _StrLen > 0 Then
                Return _S.ToString(0, _StrLen)
            End If
        Catch ex As Exception
            _LogOut(ex)
        End Try
        Return ""
    End Function ' LoadResString

    ''' <summary>
    ''' Appends one line to Dbg.log next to the executable, in code page 932.
    ''' </summary>
    Public Sub _DbgLog(ByVal _str As String)

        Using _streamWriter As New StreamWriter(_MyPath & "\Dbg.log", True, System.Text.Encoding.GetEncoding(932))
            _streamWriter.WriteLine(_str.ToString)
        End Using

    End Sub

    ''' <summary>
    ''' Appends the current time and the full exception text to Err.log next to the executable, in
    ''' code page 932.
    ''' </summary>
    Public Sub _LogOut(ByVal _OutEx As Exception)

        Using _streamWriter As New StreamWriter(_MyPath & "\Err.log", True, System.Text.Encoding.GetEncoding(932))
            _streamWriter.WriteLine(Now.ToString)
            _streamWriter.WriteLine(_OutEx.ToString)
        End Using

    End Sub

#End Region

End Module
