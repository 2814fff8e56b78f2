<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class threatscan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visual Basic bounds are inclusive: 5288 rows of 3 columns. The progress bar maximum of 5287
    ''' follows this upper bound, so change both together.
    ''' </summary>
    Dim SPYWAREDB(5287, 2) As String
    ''' <summary>
    ''' Each detection takes the next free row: column 0 holds the threat name and column 1 the
    ''' expanded file path. The row count matches the database, so every entry could be a hit
    ''' without overflowing.
    ''' </summary>
    Dim detectSPYWAREDB(5287, 1) As String
    ''' <summary>
    ''' The next database row to check. Int16 holds up to 32767, so the end value of 5288 fits.
    ''' </summary>
    Dim scanrow As Int16
    ''' <summary>
    ''' The number of hits so far, which is also the next free row in detectSPYWAREDB.
    ''' </summary>
    Dim detectspy As Int16
    Dim scandate(4) As Object

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(threatscan))
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.persent = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nowscan = New System.Windows.Forms.Label()
        Me.killspyware = New System.Windows.Forms.Button()
        Me.endscan = New System.Windows.Forms.Button()
        Me.moreinfo = New System.Windows.Forms.TextBox()
        Me.scanmore = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.inspected = New System.Windows.Forms.Label()
        Me.infected = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(33, 182)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(798, 20)
        Me.ProgressBar1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(730, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(148, 48)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = CType(resources.GetObject("PictureBox2.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(859, -11)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(250, 77)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'persent
        '
        Me.persent.AutoSize = True
        Me.persent.BackColor = System.Drawing.Color.Transparent
        Me.persent.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.persent.Location = New System.Drawing.Point(29, 94)
        Me.persent.Name = "persent"
        Me.persent.Size = New System.Drawing.Size(229, 20)
        Me.persent.TabIndex = 3
        Me.persent.Text = "RSpotbot is scanning threats...."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(31, 131)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Scanning :"
        '
        'nowscan
        '
        Me.nowscan.AutoSize = True
        Me.nowscan.BackColor = System.Drawing.Color.Transparent
        Me.nowscan.Location = New System.Drawing.Point(103, 131)
        Me.nowscan.Name = "nowscan"
        Me.nowscan.Size = New System.Drawing.Size(108, 12)
        Me.nowscan.TabIndex = 5
        Me.nowscan.Text = "Please start scan."
        '
        'killspyware
        '
        Me.killspyware.Enabled = False
        Me.killspyware.Location = New System.Drawing.Point(620, 340)
        Me.killspyware.Name = "killspyware"
        Me.killspyware.Size = New System.Drawing.Size(110, 25)
        Me.killspyware.TabIndex = 6
        Me.killspyware.Text = "Neutralize"
        Me.killspyware.UseVisualStyleBackColor = True
        '
        'endscan
        '
        Me.endscan.Location = New System.Drawing.Point(736, 340)
        Me.endscan.Name = "endscan"
        Me.endscan.Size = New System.Drawing.Size(95, 25)
        Me.endscan.TabIndex = 7
        Me.endscan.Text = "Cancel"
        Me.endscan.UseVisualStyleBackColor = True
        '
        'moreinfo
        '
        Me.moreinfo.Location = New System.Drawing.Point(33, 280)
        Me.moreinfo.Multiline = True
        Me.moreinfo.Name = "moreinfo"
        Me.moreinfo.ReadOnly = True
        Me.moreinfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.moreinfo.Size = New System.Drawing.Size(521, 85)
        Me.moreinfo.TabIndex = 9
        '
        'scanmore
        '
        Me.scanmore.AutoSize = True
        Me.scanmore.BackColor = System.Drawing.Color.Transparent
        Me.scanmore.Location = New System.Drawing.Point(103, 152)
        Me.scanmore.Name = "scanmore"
        Me.scanmore.Size = New System.Drawing.Size(108, 12)
        Me.scanmore.TabIndex = 10
        Me.scanmore.Text = "Please start scan."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(31, 214)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Inspected Object :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(31, 239)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Infected Object :"
        '
        'inspected
        '
        Me.inspected.AutoSize = True
        Me.inspected.BackColor = System.Drawing.Color.Transparent
        Me.inspected.Location = New System.Drawing.Point(145, 214)
        Me.inspected.Name = "inspected"
        Me.inspected.Size = New System.Drawing.Size(11, 12)
        Me.inspected.TabIndex = 13
        Me.inspected.Text = "0"
        '
        'infected
        '
        Me.infected.AutoSize = True
        Me.infected.BackColor = System.Drawing.Color.Transparent
        Me.infected.Location = New System.Drawing.Point(134, 239)
        Me.infected.Name = "infected"
        Me.infected.Size = New System.Drawing.Size(11, 12)
        Me.infected.TabIndex = 14
        Me.infected.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(31, 265)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(117, 12)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Infected Object Info:"
        '
        'threatscan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(868, 404)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.infected)
        Me.Controls.Add(Me.inspected)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.scanmore)
        Me.Controls.Add(Me.moreinfo)
        Me.Controls.Add(Me.endscan)
        Me.Controls.Add(Me.killspyware)
        Me.Controls.Add(Me.nowscan)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.persent)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "threatscan"
        Me.Text = "RProtect S7 Scanning threat"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents persent As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nowscan As System.Windows.Forms.Label
    Friend WithEvents killspyware As System.Windows.Forms.Button
    Friend WithEvents endscan As System.Windows.Forms.Button
    Friend WithEvents moreinfo As System.Windows.Forms.TextBox
    Friend WithEvents scanmore As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents inspected As System.Windows.Forms.Label
    Friend WithEvents infected As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    Private Sub threatscan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Interval = 1
        Timer1.Enabled = True
        ' Minimum 1 is safe because the tick only assigns Value after scanrow has been incremented
        ' to at least 1.
        ProgressBar1.Minimum = 1
        ProgressBar1.Maximum = 5287 'Stop detect scan database 5287ea
        ' The timer is already enabled, but its ticks run on this UI thread, so none can fire
        ' before Load returns and this list is loaded.
        LoadSPYWAREDB()
        ShowInfo("Scanning threats....")
        persent.Text = "RSpotbot is scanning threats...."
    End Sub

    ''' <summary>
    ''' Each nonblank line must read "name|type|path" with at least two pipes, and there may be at
    ''' most 5288 such lines. Fields after the third are ignored, and blank lines use no row. Rows
    ''' the file does not reach stay Nothing, which compares equal to "" in the tick.
    ''' </summary>
    Private Sub LoadSPYWAREDB()
        Dim dbrow As Int16 = 0
        ' The file is read from the executable's base directory, not from the current directory.
        For Each dbline As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spywaredb.txt"))
            If dbline.Trim() <> "" Then
                Dim dbfield() As String = dbline.Split("|"c)
                SPYWAREDB(dbrow, 0) = dbfield(0)
                SPYWAREDB(dbrow, 1) = dbfield(1)
                SPYWAREDB(dbrow, 2) = dbfield(2)
                dbrow = dbrow + 1
            End If
        Next
    End Sub

    Private Sub ShowInfo(ByVal info As String)
        moreinfo.AppendText(info & vbCrLf)
    End Sub

    ''' <summary>
    ''' Each tick checks one database row. For example, if scanrow is 2643 on entry, it becomes 2644
    ''' and the label shows Int(264400 / 5288) = 50%.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Rows that the database left empty are passed over within this tick.
        Do While scanrow <= 5287 AndAlso SPYWAREDB(scanrow, 0) = ""
            scanrow = scanrow + 1
        Loop
        ' This is reached on the tick after the last row, or as soon as every remaining row is
        ' empty.
        If scanrow > 5287 Then
            Timer1.Enabled = False
            ProgressBar1.Value = ProgressBar1.Maximum
            persent.Text = "Threats scan is complete. 100%"
            ShowInfo("Threats scan is complete: " & detectspy & " threat(s) found.")
            If detectspy > 0 Then killspyware.Enabled = True
            Exit Sub
        End If
        ' The path field may hold references such as %APPDATA%, which are expanded from the
        ' current process environment.
        Dim spyfile As String = Environment.ExpandEnvironmentVariables(SPYWAREDB(scanrow, 2))
        nowscan.Text = SPYWAREDB(scanrow, 0)
        scanmore.Text = spyfile
        ' Only existing files count as hits, because File.Exists returns False for directories and
        ' for paths it cannot access.
        If File.Exists(spyfile) Then
            detectSPYWAREDB(detectspy, 0) = SPYWAREDB(scanrow, 0)
            detectSPYWAREDB(detectspy, 1) = spyfile
            detectspy = detectspy + 1
            infected.Text = detectspy
            ShowInfo("Detected: " & SPYWAREDB(scanrow, 0) & " (" & SPYWAREDB(scanrow, 1) & ") " & spyfile)
        End If
        scanrow = scanrow + 1
        ' VB converts the string "0" to a number before adding 1. Skipped empty rows are not
        ' counted, so this can trail scanrow.
        inspected.Text = inspected.Text + 1
        ' Math.Min keeps Value at or below 5287 once scanrow reaches 5288.
        ProgressBar1.Value = Math.Min(scanrow, ProgressBar1.Maximum)
        persent.Text = "RSpotbot is scanning threats.... " & Int(scanrow * 100 / 5288) & "%"
    End Sub

    ''' <summary>
    ''' Deletes the recorded hits in detection order. If File.Delete throws, the remaining entries
    ''' are left and the button stays enabled.
    ''' </summary>
    Private Sub killspyware_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles killspyware.Click
        Dim killspy As Int16

        For killspy = 0 To detectspy - 1
            File.Delete(detectSPYWAREDB(killspy, 1))
            ShowInfo("Neutralized: " & detectSPYWAREDB(killspy, 0) & " " & detectSPYWAREDB(killspy, 1))
        Next
        ' detectspy is not reset, so disabling the button is what stops the same list from being
        ' processed twice.
        killspyware.Enabled = False
    End Sub

    Private Sub endscan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles endscan.Click
        If MsgBox("Do you want to cancel scan?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "RProtect S7") = MsgBoxResult.Yes Then
            ' Stopped before the message box, because a modal box still pumps messages and the
            ' timer would keep scanning behind it.
            Timer1.Enabled = False
            MsgBox("Threats Scan is canceled.", MsgBoxStyle.Exclamation)
            ' The console form is shown before this one closes.
            console.Show()
            Me.Close()
        Else
            ' Choosing No leaves the timer running, so the scan continues.
            Exit Sub
        End If
    End Sub
End Class
