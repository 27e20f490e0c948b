Partial Public Class frmUninstaller
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    Friend WithEvents lbMessage As System.Windows.Forms.ListBox

    Friend WithEvents btUninstall As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmUninstaller))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lbMessage = New System.Windows.Forms.ListBox
        Me.btUninstall = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(608, 440)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lbMessage
        '
        Me.lbMessage.Location = New System.Drawing.Point(32, 136)
        Me.lbMessage.Name = "lbMessage"
        Me.lbMessage.Size = New System.Drawing.Size(552, 225)
        Me.lbMessage.TabIndex = 1
        '
        'btUninstall
        '
        Me.btUninstall.Location = New System.Drawing.Point(440, 376)
        Me.btUninstall.Name = "btUninstall"
        Me.btUninstall.Size = New System.Drawing.Size(64, 24)
        Me.btUninstall.TabIndex = 2
        Me.btUninstall.Text = "Uninstall"
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(512, 376)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(64, 24)
        Me.btCancel.TabIndex = 3
        Me.btCancel.Text = "Cancel"
        '
        'frmUninstaller
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(608, 438)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btUninstall)
        Me.Controls.Add(Me.lbMessage)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUninstaller"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LiveDDM Uninstaller"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
