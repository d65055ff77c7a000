<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.deltempstuff = New System.Windows.Forms.TextBox()
        Me.sqlserverstringpassword = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ServiceController2 = New System.ServiceProcess.ServiceController()
        Me.ServiceController1 = New System.ServiceProcess.ServiceController()
        Me.readinfiles = New System.Windows.Forms.TextBox()
        Me.natcode = New System.Windows.Forms.Label()
        Me.ipfound = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.selfdelete = New System.Windows.Forms.TextBox()
        Me.redatagrid = New System.Windows.Forms.DataGridView()
        Me.postgresconf = New System.Windows.Forms.TextBox()
        Me.a3runtimes = New System.Windows.Forms.TextBox()
        CType(Me.redatagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'deltempstuff
        '
        Me.deltempstuff.Location = New System.Drawing.Point(75, 12)
        Me.deltempstuff.Name = "deltempstuff"
        Me.deltempstuff.Size = New System.Drawing.Size(187, 20)
        Me.deltempstuff.TabIndex = 283
        Me.deltempstuff.Text = "DEL /Q /S ""%USERPROFILE%\Local Settings\Temp\*.*""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "DEL /F /Q /S ""%WinDir%\Temp\*.*"""
        '
        'sqlserverstringpassword
        '
        Me.sqlserverstringpassword.Location = New System.Drawing.Point(75, 204)
        Me.sqlserverstringpassword.Multiline = True
        Me.sqlserverstringpassword.Name = "sqlserverstringpassword"
        Me.sqlserverstringpassword.Size = New System.Drawing.Size(536, 30)
        Me.sqlserverstringpassword.TabIndex = 282
        Me.sqlserverstringpassword.Text = "Data Source=.\APOLLOMED;Initial Catalog=EDTV2;Trusted_Connection=yes;Connection Timeout=5"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial Rounded MT Bold", 14.25!)
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(183, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 22)
        Me.Label8.TabIndex = 112
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial Rounded MT Bold", 14.25!)
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(122, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(211, 22)
        Me.Label4.TabIndex = 112
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'readinfiles
        '
        Me.readinfiles.Location = New System.Drawing.Point(75, 131)
        Me.readinfiles.Multiline = True
        Me.readinfiles.Name = "readinfiles"
        Me.readinfiles.Size = New System.Drawing.Size(100, 20)
        Me.readinfiles.TabIndex = 298
        '
        'natcode
        '
        Me.natcode.AutoSize = True
        Me.natcode.ForeColor = System.Drawing.Color.White
        Me.natcode.Location = New System.Drawing.Point(72, 78)
        Me.natcode.Name = "natcode"
        Me.natcode.Size = New System.Drawing.Size(39, 13)
        Me.natcode.TabIndex = 299
        Me.natcode.Text = "Label1"
        '
        'ipfound
        '
        Me.ipfound.AutoSize = True
        Me.ipfound.ForeColor = System.Drawing.Color.White
        Me.ipfound.Location = New System.Drawing.Point(72, 104)
        Me.ipfound.Name = "ipfound"
        Me.ipfound.Size = New System.Drawing.Size(39, 13)
        Me.ipfound.TabIndex = 300
        Me.ipfound.Text = "Label1"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(75, 166)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 302
        '
        'selfdelete
        '
        Me.selfdelete.Location = New System.Drawing.Point(75, 44)
        Me.selfdelete.Name = "selfdelete"
        Me.selfdelete.Size = New System.Drawing.Size(556, 20)
        Me.selfdelete.TabIndex = 284
        Me.selfdelete.Text = "ping 127.0.0.1 -n 6 > nul" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "del c:\apolloshared\Evmeria_ReportVersions.exe"
        '
        'redatagrid
        '
        Me.redatagrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.redatagrid.Location = New System.Drawing.Point(315, 332)
        Me.redatagrid.Name = "redatagrid"
        Me.redatagrid.Size = New System.Drawing.Size(240, 150)
        Me.redatagrid.TabIndex = 303
        '
        'postgresconf
        '
        Me.postgresconf.Location = New System.Drawing.Point(75, 249)
        Me.postgresconf.Multiline = True
        Me.postgresconf.Name = "postgresconf"
        Me.postgresconf.Size = New System.Drawing.Size(100, 20)
        Me.postgresconf.TabIndex = 304
        '
        'a3runtimes
        '
        Me.a3runtimes.Location = New System.Drawing.Point(75, 289)
        Me.a3runtimes.Multiline = True
        Me.a3runtimes.Name = "a3runtimes"
        Me.a3runtimes.Size = New System.Drawing.Size(100, 20)
        Me.a3runtimes.TabIndex = 305
        Me.a3runtimes.Text = resources.GetString("a3runtimes.Text")
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(754, 422)
        Me.Controls.Add(Me.a3runtimes)
        Me.Controls.Add(Me.postgresconf)
        Me.Controls.Add(Me.redatagrid)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.ipfound)
        Me.Controls.Add(Me.natcode)
        Me.Controls.Add(Me.readinfiles)
        Me.Controls.Add(Me.sqlserverstringpassword)
        Me.Controls.Add(Me.selfdelete)
        Me.Controls.Add(Me.deltempstuff)
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(762, 449)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Evmeria Patch"
        CType(Me.redatagrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ServiceController2 As System.ServiceProcess.ServiceController
    Friend WithEvents gwpracscraped As System.Windows.Forms.Label
    Friend WithEvents ServiceController1 As System.ServiceProcess.ServiceController
    Friend WithEvents sqlserverstringpassword As System.Windows.Forms.TextBox
    Friend WithEvents deltempstuff As System.Windows.Forms.TextBox
    Friend WithEvents readinfiles As System.Windows.Forms.TextBox
    Friend WithEvents natcode As System.Windows.Forms.Label
    Friend WithEvents ipfound As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents selfdelete As System.Windows.Forms.TextBox
    Friend WithEvents redatagrid As System.Windows.Forms.DataGridView
    Friend WithEvents postgresconf As System.Windows.Forms.TextBox
    Friend WithEvents a3runtimes As System.Windows.Forms.TextBox

End Class
