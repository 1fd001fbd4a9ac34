''' <summary>
''' Launches the game executable age2_x1.exe from a saved or discovered path, ending the Windows
''' shell while it runs on some Windows versions. On load the path is read from the VB settings
''' store. If the file is missing, a background thread walks drive C:, saves a match and sets
''' ScanFound. That thread writes ScanFound and StatusUpdate, which a UI timer reads to update the
''' label and decide whether the launch button is enabled. Launching hooks the process's Exited
''' event so that, when the game closes, the shell is restarted and the application ends.
''' </summary>
Public Class frmMain

    Private AgeExe As String
    Private ScanFound As Boolean
    Private FoldersFound As Boolean
    Private FoldersToScan As New List(Of String)
    ''' <summary>
    ''' Status text written by the load code and the scan thread; only the timer copies it to
    ''' lblStatus.
    ''' </summary>
    Private StatusUpdate As String
    Private Const WINDOWS_7_VISTA As Integer = 1
    Private Const WINDOWS_OTHER As Integer = 0
    Public Declare Function TerminateProcess _
                     Lib "kernel32" _
                     (ByVal hProcess As IntPtr, _
                     ByVal uExitCode As UInt32) As Integer

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StatusUpdate = "Loading...."
        Me.cmdExecuteAge.Enabled = False

        ' GetSetting returns "" when no path was saved; File.Exists("") is False, so a first run
        ' always scans.
        AgeExe = GetSetting("AOEL", "Config", "AgeExe", "")

        TimerStatusUpdate.Enabled = True
        If FileExist(AgeExe) Then
            ScanFound = True
            StatusUpdate = "Age of Empires found, Ready to Play."
        Else
            StatusUpdate = "Game exe not found, Scanning C:\"
            Dim ScanThread As New Threading.Thread(AddressOf ScanForAgeExe)
            ScanThread.Start()
        End If
    End Sub

    Public Function FileExist(ByVal FileName As String) As Boolean
        Return IO.File.Exists(FileName)
    End Function

    ''' <summary>
    ''' GetProcessesByName expects the name without ".exe". The loop returns True on the first
    ''' match, so it only tests whether any such process exists.
    ''' </summary>
    Public Function ScanForFileRunning(ByVal ExeName As String) As Boolean
        Dim prs As Process
        For Each prs In Process.GetProcessesByName(ExeName)
            Return True
        Next
        Return False
    End Function

    Private Sub ScanForAgeExe()
        GetFoldersList("C:\")
        ' The loop does not stop at a match, so when several folders hold the file, the last one
        ' in walk order is the one saved.
        For Each Folder As String In FoldersToScan
            If FileExist(Folder & "\age2_x1.exe") Then
                AgeExe = Folder & "\age2_x1.exe"
                SaveSetting("AOEL", "Config", "AgeExe", AgeExe)
                ScanFound = True
                StatusUpdate = "Age of Empires II Found, Ready to Play."
            End If
        Next
        ' Releases the folder list once the scan is done.
        FoldersToScan = Nothing 'to save ram
        If ScanFound = False Then
            StatusUpdate = "Error: age2_x1.exe not found on c:\"
        End If
    End Sub

    Private Sub cmdExecuteAge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExecuteAge.Click
        Dim cProcess As Process
        ' On major version 6 or 7 the shell is ended before the game starts; GameHasClosed
        ' restarts it.
        If WindowsVersion() = WINDOWS_7_VISTA Then
            TaskKill("explorer")
        Else
            'windows XP Config
        End If

        cProcess = New Process

        AddHandler cProcess.Exited, AddressOf GameHasClosed

        cProcess.StartInfo.FileName = AgeExe
        cProcess.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(AgeExe)
        ' Exited is raised only when this is True.
        cProcess.EnableRaisingEvents = True
        cProcess.Start()
    End Sub

    Public Sub ExecuteFile(ByVal Filename As String)
        Dim cProcess As New Process
        cProcess.StartInfo.FileName = Filename
        cProcess.StartInfo.WorkingDirectory = System.IO.Path.GetDirectoryName(Filename)
        cProcess.Start()
    End Sub

    Private Sub GetFoldersList(ByVal DriveLetter As String)
        FoldersToScan.Clear()
        LoadDirs(DriveLetter)
        FoldersFound = True
    End Sub

    ''' <summary>
    ''' Depth-first walk that adds each folder before its subfolders.
    ''' </summary>
    Private Sub LoadDirs(ByVal StartPath As String)
        Dim di As IO.DirectoryInfo = Nothing
        Try
            di = New IO.DirectoryInfo(StartPath)
        Catch ex As Exception

        End Try

        FoldersToScan.Add(di.FullName)
        Dim diArr As IO.DirectoryInfo() = Nothing
        Try
            diArr = di.GetDirectories()
        Catch ex As Exception
        End Try

        ' An exception anywhere in a subfolder's recursion is caught here, so that subtree is
        ' dropped and the walk continues with the next sibling.
        For Each Directory As IO.DirectoryInfo In diArr
            Try
                ' Lowercasing matches "Windows" in any letter case, at every depth.
                If Not LCase(Directory.Name) = "windows" Then
                    LoadDirs(Directory.FullName)
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Keeps the launch button disabled until a path is known and while any age2_x1 process runs,
    ''' so the game cannot be started twice.
    ''' </summary>
    Private Sub TimerStatusUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStatusUpdate.Tick
        If ScanFound = True Then
            If ScanForFileRunning("age2_x1") = True Then
                Me.cmdExecuteAge.Enabled = False
            Else
                Me.cmdExecuteAge.Enabled = True
            End If
        Else
            Me.cmdExecuteAge.Enabled = False
            If ScanForFileRunning("age2_x1") = True Then
                Me.cmdExecuteAge.Enabled = False
            End If
        End If
        Me.lblStatus.Text = StatusUpdate
    End Sub

    Public Function WindowsVersion() As Integer
        Dim FirstDigit As String
        ' OSVersion looks like "6.1.7601.65536", so the first character is "6" and the result is
        ' WINDOWS_7_VISTA. For "10.0…" the first character is "1", which falls to Case Else.
        FirstDigit = Strings.Left(My.Computer.Info.OSVersion, 1)
        Select Case FirstDigit
            Case 5
                'WindowsXp
                Return WINDOWS_OTHER
            Case 6
                Return WINDOWS_7_VISTA
            Case 7
                Return WINDOWS_7_VISTA
            Case Else
                Return WINDOWS_OTHER
        End Select
    End Function

    Public Sub TaskKill(ByVal TaskName As String)
        Dim prs As Process
        For Each prs In Process.GetProcessesByName(TaskName)
            ' Each shell process is ended with exit code 1. TerminateProcess returns zero when the
            ' process has already ended or may not be ended, and a retry would fail the same way.
            TerminateProcess(prs.Handle, &H1)
        Next
    End Sub

    ''' <summary>
    ''' Runs when the game process exits. The shell must be restarted before End, because End stops
    ''' the application at once.
    ''' </summary>
    Private Sub GameHasClosed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'reload explorer
        ExecuteFile("Explorer.exe")
        End 'to name the process aoe2 we exit it and it can execute again
    End Sub

    ''' <summary>
    ''' Toggles the shell: if any Explorer process exists, all of them are ended; otherwise one is
    ''' started.
    ''' </summary>
    Private Sub cmdExplorerControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExplorerControl.Click
        If ScanForFileRunning("Explorer") = True Then
            TaskKill("Explorer")
        Else
            ExecuteFile("Explorer.exe")
        End If
    End Sub

End Class
