Partial Class frmCustInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            MsgBox("Please install .Net Framework!")
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents txtCustName As System.Windows.Forms.TextBox
    Friend WithEvents txtCustID As System.Windows.Forms.TextBox
    Friend WithEvents btnTarget As System.Windows.Forms.Button
    Friend WithEvents txtTargetDir As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtInstanceName As System.Windows.Forms.TextBox
    Friend WithEvents fd1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents grpCust As System.Windows.Forms.GroupBox
    Friend WithEvents lblCustID As System.Windows.Forms.Label
    Friend WithEvents GrpSQL As System.Windows.Forms.GroupBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents lblStrong As System.Windows.Forms.Label
    Friend WithEvents lblCustName As System.Windows.Forms.Label
    Friend WithEvents lblInstName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents txtUpdateDir As System.Windows.Forms.TextBox
    Friend WithEvents PB1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cobOptions As System.Windows.Forms.ComboBox
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cobDB As System.Windows.Forms.ComboBox
    Friend WithEvents cobSQLServer As System.Windows.Forms.ComboBox
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents btnDB As System.Windows.Forms.Button
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustInfo))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.grpCust = New System.Windows.Forms.GroupBox()
        Me.txtCustName = New System.Windows.Forms.TextBox()
        Me.txtCustID = New System.Windows.Forms.TextBox()
        Me.lblCustID = New System.Windows.Forms.Label()
        Me.lblCustName = New System.Windows.Forms.Label()
        Me.GrpSQL = New System.Windows.Forms.GroupBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.cobSQLServer = New System.Windows.Forms.ComboBox()
        Me.btnDB = New System.Windows.Forms.Button()
        Me.txtDatabaseName = New System.Windows.Forms.TextBox()
        Me.cobDB = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.txtUpdateDir = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnTarget = New System.Windows.Forms.Button()
        Me.txtTargetDir = New System.Windows.Forms.TextBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.lblStrong = New System.Windows.Forms.Label()
        Me.lblInstName = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtInstanceName = New System.Windows.Forms.TextBox()
        Me.fd1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cobOptions = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox2.SuspendLayout()
        Me.grpCust.SuspendLayout()
        Me.GrpSQL.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnCancel)
        Me.GroupBox2.Controls.Add(Me.btnNext)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(16, 376)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(592, 48)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Silver
        Me.btnCancel.Location = New System.Drawing.Point(408, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.Color.Silver
        Me.btnNext.Location = New System.Drawing.Point(488, 16)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(64, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "Install"
        '
        'grpCust
        '
        Me.grpCust.Controls.Add(Me.txtCustName)
        Me.grpCust.Controls.Add(Me.txtCustID)
        Me.grpCust.Controls.Add(Me.lblCustID)
        Me.grpCust.Controls.Add(Me.lblCustName)
        Me.grpCust.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpCust.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCust.ForeColor = System.Drawing.Color.Black
        Me.grpCust.Location = New System.Drawing.Point(16, 168)
        Me.grpCust.Name = "grpCust"
        Me.grpCust.Size = New System.Drawing.Size(592, 48)
        Me.grpCust.TabIndex = 8
        Me.grpCust.TabStop = False
        Me.grpCust.Text = "Customer Information"
        '
        'txtCustName
        '
        Me.txtCustName.Location = New System.Drawing.Point(152, 16)
        Me.txtCustName.MaxLength = 50
        Me.txtCustName.Name = "txtCustName"
        Me.txtCustName.Size = New System.Drawing.Size(152, 21)
        Me.txtCustName.TabIndex = 1
        Me.txtCustName.Text = ""
        '
        'txtCustID
        '
        Me.txtCustID.Location = New System.Drawing.Point(432, 16)
        Me.txtCustID.MaxLength = 50
        Me.txtCustID.Name = "txtCustID"
        Me.txtCustID.Size = New System.Drawing.Size(128, 21)
        Me.txtCustID.TabIndex = 3
        Me.txtCustID.Text = ""
        '
        'lblCustID
        '
        Me.lblCustID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustID.ForeColor = System.Drawing.Color.Black
        Me.lblCustID.Location = New System.Drawing.Point(336, 16)
        Me.lblCustID.Name = "lblCustID"
        Me.lblCustID.TabIndex = 1
        Me.lblCustID.Text = "Customer ID:"
        '
        'lblCustName
        '
        Me.lblCustName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustName.ForeColor = System.Drawing.Color.Black
        Me.lblCustName.Location = New System.Drawing.Point(16, 16)
        Me.lblCustName.Name = "lblCustName"
        Me.lblCustName.Size = New System.Drawing.Size(104, 23)
        Me.lblCustName.TabIndex = 0
        Me.lblCustName.Text = "Customer Name:"
        '
        'GrpSQL
        '
        Me.GrpSQL.Controls.Add(Me.btnRefresh)
        Me.GrpSQL.Controls.Add(Me.Label5)
        Me.GrpSQL.Controls.Add(Me.txtDBName)
        Me.GrpSQL.Controls.Add(Me.cobSQLServer)
        Me.GrpSQL.Controls.Add(Me.btnDB)
        Me.GrpSQL.Controls.Add(Me.txtDatabaseName)
        Me.GrpSQL.Controls.Add(Me.cobDB)
        Me.GrpSQL.Controls.Add(Me.Label4)
        Me.GrpSQL.Controls.Add(Me.btnUpdate)
        Me.GrpSQL.Controls.Add(Me.txtUpdateDir)
        Me.GrpSQL.Controls.Add(Me.Label2)
        Me.GrpSQL.Controls.Add(Me.btnTarget)
        Me.GrpSQL.Controls.Add(Me.txtTargetDir)
        Me.GrpSQL.Controls.Add(Me.lblTarget)
        Me.GrpSQL.Controls.Add(Me.lblStrong)
        Me.GrpSQL.Controls.Add(Me.lblInstName)
        Me.GrpSQL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GrpSQL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpSQL.ForeColor = System.Drawing.Color.Black
        Me.GrpSQL.Location = New System.Drawing.Point(16, 216)
        Me.GrpSQL.Name = "GrpSQL"
        Me.GrpSQL.Size = New System.Drawing.Size(592, 160)
        Me.GrpSQL.TabIndex = 9
        Me.GrpSQL.TabStop = False
        Me.GrpSQL.Text = "SQL Infomation"
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.Silver
        Me.btnRefresh.Location = New System.Drawing.Point(440, 24)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(64, 24)
        Me.btnRefresh.TabIndex = 19
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(304, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 23)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Database Name"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(408, 48)
        Me.txtDBName.MaxLength = 50
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(128, 21)
        Me.txtDBName.TabIndex = 17
        Me.txtDBName.Text = ""
        '
        'cobSQLServer
        '
        Me.cobSQLServer.Location = New System.Drawing.Point(152, 24)
        Me.cobSQLServer.Name = "cobSQLServer"
        Me.cobSQLServer.Size = New System.Drawing.Size(280, 21)
        Me.cobSQLServer.TabIndex = 16
        '
        'btnDB
        '
        Me.btnDB.Image = CType(resources.GetObject("btnDB.Image"), System.Drawing.Image)
        Me.btnDB.Location = New System.Drawing.Point(544, 64)
        Me.btnDB.Name = "btnDB"
        Me.btnDB.Size = New System.Drawing.Size(24, 23)
        Me.btnDB.TabIndex = 15
        '
        'txtDatabaseName
        '
        Me.txtDatabaseName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDatabaseName.Location = New System.Drawing.Point(152, 72)
        Me.txtDatabaseName.MaxLength = 30
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.Size = New System.Drawing.Size(384, 21)
        Me.txtDatabaseName.TabIndex = 14
        Me.txtDatabaseName.Text = ""
        '
        'cobDB
        '
        Me.cobDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobDB.Items.AddRange(New Object() {"New", "Existing"})
        Me.cobDB.Location = New System.Drawing.Point(152, 48)
        Me.cobDB.Name = "cobDB"
        Me.cobDB.Size = New System.Drawing.Size(96, 21)
        Me.cobDB.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(16, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 23)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Attached DB Options"
        '
        'btnUpdate
        '
        Me.btnUpdate.Image = CType(resources.GetObject("btnUpdate.Image"), System.Drawing.Image)
        Me.btnUpdate.Location = New System.Drawing.Point(544, 112)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(24, 23)
        Me.btnUpdate.TabIndex = 11
        '
        'txtUpdateDir
        '
        Me.txtUpdateDir.Font = New System.Drawing.Font("Verdana", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpdateDir.Location = New System.Drawing.Point(152, 120)
        Me.txtUpdateDir.MaxLength = 30
        Me.txtUpdateDir.Name = "txtUpdateDir"
        Me.txtUpdateDir.ReadOnly = True
        Me.txtUpdateDir.Size = New System.Drawing.Size(384, 17)
        Me.txtUpdateDir.TabIndex = 10
        Me.txtUpdateDir.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 23)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Update Files Directory"
        '
        'btnTarget
        '
        Me.btnTarget.Image = CType(resources.GetObject("btnTarget.Image"), System.Drawing.Image)
        Me.btnTarget.Location = New System.Drawing.Point(544, 88)
        Me.btnTarget.Name = "btnTarget"
        Me.btnTarget.Size = New System.Drawing.Size(24, 23)
        Me.btnTarget.TabIndex = 8
        '
        'txtTargetDir
        '
        Me.txtTargetDir.Font = New System.Drawing.Font("Verdana", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetDir.Location = New System.Drawing.Point(152, 96)
        Me.txtTargetDir.MaxLength = 30
        Me.txtTargetDir.Name = "txtTargetDir"
        Me.txtTargetDir.ReadOnly = True
        Me.txtTargetDir.Size = New System.Drawing.Size(384, 17)
        Me.txtTargetDir.TabIndex = 5
        Me.txtTargetDir.Text = ""
        '
        'lblTarget
        '
        Me.lblTarget.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTarget.ForeColor = System.Drawing.Color.Black
        Me.lblTarget.Location = New System.Drawing.Point(16, 96)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(136, 23)
        Me.lblTarget.TabIndex = 4
        Me.lblTarget.Text = "Database Directory"
        '
        'lblStrong
        '
        Me.lblStrong.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStrong.ForeColor = System.Drawing.Color.Black
        Me.lblStrong.Location = New System.Drawing.Point(16, 72)
        Me.lblStrong.Name = "lblStrong"
        Me.lblStrong.Size = New System.Drawing.Size(128, 23)
        Me.lblStrong.TabIndex = 1
        Me.lblStrong.Text = "Attach Database"
        '
        'lblInstName
        '
        Me.lblInstName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstName.ForeColor = System.Drawing.Color.Black
        Me.lblInstName.Location = New System.Drawing.Point(16, 24)
        Me.lblInstName.Name = "lblInstName"
        Me.lblInstName.Size = New System.Drawing.Size(128, 23)
        Me.lblInstName.TabIndex = 0
        Me.lblInstName.Text = "Instance Name"
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPassword.Location = New System.Drawing.Point(488, 8)
        Me.txtPassword.MaxLength = 10
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(32, 13)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.Text = "CHANGE_ME"
        Me.txtPassword.Visible = False
        '
        'txtInstanceName
        '
        Me.txtInstanceName.Location = New System.Drawing.Point(408, 16)
        Me.txtInstanceName.MaxLength = 30
        Me.txtInstanceName.Name = "txtInstanceName"
        Me.txtInstanceName.Size = New System.Drawing.Size(48, 20)
        Me.txtInstanceName.TabIndex = 2
        Me.txtInstanceName.Text = "LiveDDM"
        Me.txtInstanceName.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.White
        Me.GroupBox1.Controls.Add(Me.cobOptions)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.txtInstanceName)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(16, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 40)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'cobOptions
        '
        Me.cobOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobOptions.Items.AddRange(New Object() {"WorkStation", "Server"})
        Me.cobOptions.Location = New System.Drawing.Point(152, 16)
        Me.cobOptions.Name = "cobOptions"
        Me.cobOptions.Size = New System.Drawing.Size(152, 21)
        Me.cobOptions.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(24, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Install Options"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblWarning)
        Me.GroupBox3.Controls.Add(Me.PB1)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox3.ForeColor = System.Drawing.Color.Black
        Me.GroupBox3.Location = New System.Drawing.Point(16, 424)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(592, 48)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        '
        'lblWarning
        '
        Me.lblWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWarning.Location = New System.Drawing.Point(104, 16)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(160, 23)
        Me.lblWarning.TabIndex = 8
        '
        'PB1
        '
        Me.PB1.Location = New System.Drawing.Point(272, 16)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(312, 24)
        Me.PB1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 23)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Processing:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(624, 528)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'frmCustInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(634, 520)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GrpSQL)
        Me.Controls.Add(Me.grpCust)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCustInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Live DDM Installer"
        Me.GroupBox2.ResumeLayout(False)
        Me.grpCust.ResumeLayout(False)
        Me.GrpSQL.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
