<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.TimerStatusUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.lblAbout = New System.Windows.Forms.Label()
        Me.cmdExplorerControl = New System.Windows.Forms.Button()
        Me.cmdExecuteAge = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TimerStatusUpdate
        '
        Me.TimerStatusUpdate.Interval = 1000
        '
        'lblAbout
        '
        Me.lblAbout.Location = New System.Drawing.Point(10, 101)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Size = New System.Drawing.Size(269, 47)
        Me.lblAbout.TabIndex = 4
        Me.lblAbout.Text = "Age of Empires II - Conquerors Expansion Launcher for Windows Vista && 7" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "copyright mimetro.com 2011"
        Me.lblAbout.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdExplorerControl
        '
        Me.cmdExplorerControl.BackgroundImage = My.Resources.Resources.ExplorerIcon
        Me.cmdExplorerControl.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdExplorerControl.Location = New System.Drawing.Point(14, 59)
        Me.cmdExplorerControl.Name = "cmdExplorerControl"
        Me.cmdExplorerControl.Size = New System.Drawing.Size(265, 40)
        Me.cmdExplorerControl.TabIndex = 2
        Me.cmdExplorerControl.Text = "Windows Explorer"
        Me.cmdExplorerControl.UseVisualStyleBackColor = True
        '
        'cmdExecuteAge
        '
        Me.cmdExecuteAge.BackgroundImage = My.Resources.Resources.ALicon
        Me.cmdExecuteAge.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdExecuteAge.Location = New System.Drawing.Point(14, 12)
        Me.cmdExecuteAge.Name = "cmdExecuteAge"
        Me.cmdExecuteAge.Size = New System.Drawing.Size(265, 41)
        Me.cmdExecuteAge.TabIndex = 1
        Me.cmdExecuteAge.Text = "Age of Empires"
        Me.cmdExecuteAge.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(14, 152)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(265, 16)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "Loading..."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 171)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.cmdExplorerControl)
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.cmdExecuteAge)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Age Launcher"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdExecuteAge As System.Windows.Forms.Button
    Friend WithEvents cmdExplorerControl As System.Windows.Forms.Button
    Friend WithEvents TimerStatusUpdate As System.Windows.Forms.Timer
    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
