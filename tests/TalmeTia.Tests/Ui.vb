Imports System.Threading
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(CollectionBehavior.CollectionPerAssembly, DisableTestParallelization:=True)>
<Assembly: TestCaseOrderer("TalmeTia.Tests.ByName", "TalmeTia.Tests")>

''' <summary>
''' Tests run one by one in name order, since they share the program's module state; Z15 (exit)
''' ends the program and so runs last.
''' </summary>
Public Class ByName
    Implements Xunit.Sdk.ITestCaseOrderer

    Public Function OrderTestCases(Of T As Xunit.Abstractions.ITestCase)(ByVal testCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(c) c.TestMethod.Method.Name)
    End Function
End Class

''' <summary>
''' The program's UI as Main sets it up: settings and icons, the menu worker, then _FormMain's
''' message loop on one thread, with _MyPath and the Desktop and Programs folders in a temp folder.
''' Run executes a test's body on that thread.
''' </summary>
Public Module Ui
    Public Dir As String
    Public Desk As String
    Public _Thread As Thread
    Private ReadOnly _Ready As New ManualResetEvent(False)

    Private Sub UiLoop()
        Dir = Path.Combine(Path.GetTempPath(), "TalmeTiaTest" & Process.GetCurrentProcess.Id)
        Desk = Path.Combine(Dir, "Desktop")
        Directory.CreateDirectory(Desk)
        Directory.CreateDirectory(Path.Combine(Dir, "Programs"))
        File.WriteAllText(Path.Combine(Dir, "TalmeTia_TxtExt.txt"), ".txt")
        _MyPath = Dir
        _MyPrcName = "TalmeTia.exe"
        _CUDskTop = Desk
        _CUPgm = Path.Combine(Dir, "Programs")
        _StrUp(2) = _CUPgm & "\Startup"
        _SPIExtList = New OzSPI.OzSpi("\spi").CorrespondingType
        _ReadTxt()
        _FolderIcon = SystemIcons.Application
        _LinkFolderIcon = SystemIcons.Application
        _SysIcon = SystemIcons.Application
        _NI_Icon = SystemIcons.Application
        _NI_IconL = _NI_Icon : _NI_IconR = _NI_Icon : _NI_IconD = _NI_Icon
        _BGW_MenuItem.WorkerSupportsCancellation = True
        _BGW_MenuItem.RunWorkerAsync()
        AddHandler _FormMain.Load, Sub() _Ready.Set()
        Application.Run(_FormMain)
    End Sub

    Private Sub Start()
        If _Thread Is Nothing Then
            _Thread = New Thread(AddressOf UiLoop) With {.IsBackground = True}
            _Thread.SetApartmentState(ApartmentState.STA)
            _Thread.Start()
            _Ready.WaitOne()
            ' The worker builds the first menu, then waits for rebuild requests.
            WaitFor(Function() _VMenuItemList1.Count > 0 AndAlso Not _InWork)
        End If
    End Sub

    Public Sub Run(ByVal _Body As Action)
        Dim _Err As Exception = Nothing
        Start()
        _FormMain.Invoke(New MethodInvoker(Sub()
                                               Try
                                                   _Body()
                                               Catch ex As Exception
                                                   _Err = ex
                                               End Try
                                           End Sub))
        If _Err IsNot Nothing Then ExceptionDispatchInfo.Capture(_Err).Throw()
    End Sub

    ''' <summary>Polls _Cond on the UI thread until it holds, for up to 10 s.</summary>
    Public Function WaitFor(ByVal _Cond As Func(Of Boolean)) As Boolean
        Dim _Ok As Boolean
        For _I As Integer = 1 To 200
            If _Thread IsNot Nothing AndAlso _FormMain.IsHandleCreated Then
                _FormMain.Invoke(New MethodInvoker(Sub() _Ok = _Cond()))
            End If
            If _Ok Then Return True
            Thread.Sleep(50)
        Next
        Return False
    End Function

    ''' <summary>A new empty Desktop folder, so each test sees only what it made.</summary>
    Public Sub NewDesktop()
        Start()
        If Directory.Exists(Desk) Then Directory.Delete(Desk, True)
        Directory.CreateDirectory(Desk)
        File.Delete(Path.Combine(Dir, "TalmeTia_Menu.sqlite"))
        File.Delete(Path.Combine(Dir, "Err.log"))
    End Sub

    Public Function ErrLog() As String
        Dim _F As String = Path.Combine(Dir, "Err.log")
        If File.Exists(_F) Then Return File.ReadAllText(_F)
        Return ""
    End Function

    Public Function Hook() As OzKMHook.MyKeyMouseHook
        Return CType(GetType(FormMain).GetProperty("_MH", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(_FormMain), OzKMHook.MyKeyMouseHook)
    End Function

    Public Function HookArgs(ByVal _X As Integer, ByVal _Y As Integer, ByVal _Proc As String, ByVal _Icon As String) As OzKMHook.MyHookEventArgs
        Return New OzKMHook.MyHookEventArgs With {.Point = New Point(_X, _Y), .ProcessPath = _Proc, .IconPath = _Icon}
    End Function

    Public Function Item(ByVal _Tag As String) As ToolStripMenuItem
        Return _GetMI(_GetVMI(_Tag, 1), 0, 1)
    End Function

    Public Function Texts(ByVal _MI As ToolStripMenuItem) As String()
        Return _MI.DropDownItems.Cast(Of ToolStripItem).Select(Function(x) x.Text).ToArray
    End Function

    ''' <summary>A shown, active form of this program with a focused multi-line box to type into.</summary>
    Public Function FocusedBox(ByVal _F As Form) As TextBox
        Dim _TB As New TextBox With {.Multiline = True, .AcceptsTab = True, .Dock = DockStyle.Fill}
        _F.Controls.Add(_TB)
        _F.Show()
        _F.Activate()
        ' The window manager activates the form in its own time.
        For _I As Integer = 1 To 100
            If Form.ActiveForm Is _F Then Exit For
            Application.DoEvents()
            Thread.Sleep(20)
        Next
        _TB.Focus()
        Return _TB
    End Function

    Public Function Mouse(ByVal _Btn As MouseButtons) As MouseEventArgs
        Return New MouseEventArgs(_Btn, 1, 0, 0, 0)
    End Function
End Module
