''' <summary>
''' Drives frmMain as the program does, from run/ where stubs/build.sh lays out the stand-ins: the
''' form is shown and its timer ticks while the test pumps messages. A game that Play starts is left
''' running, since its exit ends the launcher's process, so Play runs after the tests that need it
''' not running, and tests/run.sh ends it.
''' </summary>
<TestCaseOrderer("Tests.InDeclarationOrder", "Tests")>
Public Class LauncherTests
    Implements IDisposable

    ''' <summary>
    ''' Four levels up from the test assembly's folder, then run; GetFullPath folds the ".." steps
    ''' into an absolute path.
    ''' </summary>
    Private Shared ReadOnly RunFolder As String = IO.Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory & "/../../../../run")
    ''' <summary>
    ''' On this Linux host "C:/Games/age2_x1.exe" is not rooted, so Combine appends it, giving a
    ''' real folder named "C:" inside run.
    ''' </summary>
    Private Shared ReadOnly Game As String = IO.Path.Combine(RunFolder, "C:/Games/age2_x1.exe")
    Private Form As frmMain

    Public Sub New()
        ' xUnit makes a new instance for each test, so each test starts in RunFolder even after
        ' InNewDrive moved the working directory elsewhere.
        Environment.CurrentDirectory = RunFolder
    End Sub

    ''' <summary>
    ''' Subclass used only to reach the protected OnCreateMainForm and MainForm, so the form is made
    ''' the way application startup makes it.
    ''' </summary>
    Private Class Start
        Inherits Global.Age_Launcher.My.MyApplication

        Public Function CreateMainForm() As Form
            OnCreateMainForm()
            Return MainForm
        End Function
    End Class

    Private Sub Open(ByVal SavedPath As String)
        ' The path is written before the form is shown, under the same AOEL/Config/AgeExe setting
        ' that ScanSavesTheLastGameOutsideWindows reads back.
        SaveSetting("AOEL", "Config", "AgeExe", SavedPath)
        ' Keeps a form a test has already made, as StartOpensTheWindowWithItsIconImagesAndStatus
        ' does through Start.
        If Form Is Nothing Then Form = New frmMain
        Form.Show()
    End Sub

    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean))
        ' Polls for up to 10 seconds, pumping messages so the form's timer can tick; the closing
        ' assert checks the condition once more, so a timeout fails the test.
        Dim Deadline As Date = Date.Now.AddSeconds(10)
        Do Until Condition() OrElse Date.Now > Deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Assert.True(Condition())
    End Sub

    Private Shared Function InNewDrive(ByVal ParamArray GameFolders As String()) As String
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        ' C:/Games always exists. For ("Games", "Games/AoE"), copies land at
        ' Root/C:/Games/age2_x1.exe and Root/C:/Games/AoE/age2_x1.exe.
        IO.Directory.CreateDirectory(Root & "/C:/Games")
        For Each Folder As String In GameFolders
            IO.Directory.CreateDirectory(Root & "/C:/" & Folder)
            ' Game is absolute under RunFolder, so the copy source does not depend on the current
            ' directory.
            IO.File.Copy(Game, Root & "/C:/" & Folder & "/age2_x1.exe")
        Next
        Environment.CurrentDirectory = Root
        Return Root
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form?.Dispose()
        ' Ends every process named Explorer that a test left running.
        For Each Shell As Process In Process.GetProcessesByName("Explorer")
            Shell.Kill()
        Next
    End Sub

    <Fact>
    Public Sub StartOpensTheWindowWithItsIconImagesAndStatus()
        Form = New Start().CreateMainForm()
        Open(Game)
        Assert.Equal("Age Launcher", Form.Text)
        Assert.NotNull(Form.Icon)
        Assert.NotNull(Form.cmdExecuteAge.BackgroundImage)
        Assert.NotNull(Form.cmdExplorerControl.BackgroundImage)
        WaitFor(Function() Form.lblStatus.Text <> "Loading...")
    End Sub

    <Fact>
    Public Sub SavedPathThatExistsIsTaken()
        Open(Game)
        WaitFor(Function() Form.lblStatus.Text = "Age of Empires found, Ready to Play." AndAlso Form.cmdExecuteAge.Enabled)
    End Sub

    <Fact>
    Public Sub ScanSavesTheLastGameOutsideWindows()
        ' Three candidates are made, and the test expects the AoE copy: neither the shallower
        ' Games one nor the one under a Windows folder.
        Dim Root As String = InNewDrive("Games", "Games/AoE", "Games/AoE/Windows")
        Dim Expected As String = Root & "/C:/Games/AoE/age2_x1.exe"
        ' GetFullPath normalises the saved value so it can be compared as a string with Expected.
        Dim Saved As Func(Of String) = Function() IO.Path.GetFullPath(GetSetting("AOEL", "Config", "AgeExe"))
        Open("")
        WaitFor(Function() Form.lblStatus.Text = "Age of Empires II Found, Ready to Play." AndAlso Saved() = Expected)
        ' Waits, then checks again that the saved path did not change after it first matched.
        Threading.Thread.Sleep(500)
        Assert.Equal(Expected, Saved())
    End Sub

    <Fact>
    Public Sub ScanWithNoGameReportsTheError()
        ' No folders given, so C:/Games is empty and the saved path below does not exist.
        InNewDrive()
        Open(Game & ".gone")
        WaitFor(Function() Form.lblStatus.Text = "Error: age2_x1.exe not found on c:\")
        Assert.False(Form.cmdExecuteAge.Enabled)
    End Sub

    <Fact>
    Public Sub PlayEndsTheShellAndStartsTheGameInItsFolder()
        Dim Shell As Process = Process.Start(IO.Path.Combine(RunFolder, "Explorer.exe"))
        Open(Game)
        WaitFor(Function() Form.cmdExecuteAge.Enabled)
        Form.cmdExecuteAge.PerformClick()
        ' The shell must exit within 2 seconds exactly when WindowsVersion() returns 1; otherwise
        ' it must still be running.
        Assert.Equal(Form.WindowsVersion() = 1, Shell.WaitForExit(2000))
        Dim Started As Process() = Process.GetProcessesByName("age2_x1")
        Assert.Single(Started)
        ' /proc/<pid>/cwd links to the process's working directory, so this shows the game was
        ' started in its own folder.
        Assert.True(IO.File.Exists("/proc/" & Started(0).Id & "/cwd/age2_x1.exe"))
        WaitFor(Function() Not Form.cmdExecuteAge.Enabled)
    End Sub

    <Fact>
    Public Sub ShellButtonEndsAndStartsTheShell()
        Dim Shell As Process = Process.Start(IO.Path.Combine(RunFolder, "Explorer.exe"))
        Open(Game)
        Form.cmdExplorerControl.PerformClick()
        Assert.True(Shell.WaitForExit(2000))
        ' The first click ended the shell; this second click must start it again.
        Form.cmdExplorerControl.PerformClick()
        WaitFor(Function() Process.GetProcessesByName("Explorer").Length > 0)
    End Sub
End Class

''' <summary>Runs a class's tests in the order in which they are written.</summary>
Public Class InDeclarationOrder
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of T As ITestCase)(ByVal TestCases As IEnumerable(Of T)) As IEnumerable(Of T) Implements ITestCaseOrderer.OrderTestCases
        ' Sorts by the methods' metadata tokens. The CType throws if a test method is not an
        ' IReflectionMethodInfo.
        Return TestCases.OrderBy(Function(TestCase) CType(TestCase.TestMethod.Method, IReflectionMethodInfo).MethodInfo.MetadataToken)
    End Function
End Class
