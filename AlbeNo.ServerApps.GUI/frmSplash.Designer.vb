Partial Public Class frmSplash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSplash))
        Me.picLannerelLogo = New System.Windows.Forms.PictureBox()
        Me.tmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.lblCoreInfo = New System.Windows.Forms.Label()
        Me.lblServerLibInfo = New System.Windows.Forms.Label()
        Me.lblServerAppInfo = New System.Windows.Forms.Label()
        Me.lblCoreVer = New System.Windows.Forms.Label()
        Me.lblServerLibVer = New System.Windows.Forms.Label()
        Me.lblServerAppVer = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'picLannerelLogo
        '
        Me.picLannerelLogo.Image = CType(resources.GetObject("picLannerelLogo.Image"), System.Drawing.Image)
        Me.picLannerelLogo.Location = New System.Drawing.Point(8, 8)
        Me.picLannerelLogo.Name = "picLannerelLogo"
        Me.picLannerelLogo.Size = New System.Drawing.Size(456, 64)
        Me.picLannerelLogo.TabIndex = 0
        Me.picLannerelLogo.TabStop = False
        '
        'tmrMain
        '
        '
        'lblCoreInfo
        '
        Me.lblCoreInfo.Location = New System.Drawing.Point(88, 80)
        Me.lblCoreInfo.Name = "lblCoreInfo"
        Me.lblCoreInfo.Size = New System.Drawing.Size(128, 24)
        Me.lblCoreInfo.TabIndex = 1
        Me.lblCoreInfo.Text = "AlbeNo.Core"
        '
        'lblServerLibInfo
        '
        Me.lblServerLibInfo.Location = New System.Drawing.Point(88, 104)
        Me.lblServerLibInfo.Name = "lblServerLibInfo"
        Me.lblServerLibInfo.Size = New System.Drawing.Size(128, 23)
        Me.lblServerLibInfo.TabIndex = 2
        Me.lblServerLibInfo.Text = "AlbeNo.Server"
        '
        'lblServerAppInfo
        '
        Me.lblServerAppInfo.Location = New System.Drawing.Point(88, 128)
        Me.lblServerAppInfo.Name = "lblServerAppInfo"
        Me.lblServerAppInfo.Size = New System.Drawing.Size(152, 16)
        Me.lblServerAppInfo.TabIndex = 3
        Me.lblServerAppInfo.Text = "AlbeNo.ServerApps.GUI"
        '
        'lblCoreVer
        '
        Me.lblCoreVer.Location = New System.Drawing.Point(264, 80)
        Me.lblCoreVer.Name = "lblCoreVer"
        Me.lblCoreVer.Size = New System.Drawing.Size(112, 16)
        Me.lblCoreVer.TabIndex = 4
        Me.lblCoreVer.Text = "X.X.X.XXXX"
        '
        'lblServerLibVer
        '
        Me.lblServerLibVer.Location = New System.Drawing.Point(264, 104)
        Me.lblServerLibVer.Name = "lblServerLibVer"
        Me.lblServerLibVer.Size = New System.Drawing.Size(112, 16)
        Me.lblServerLibVer.TabIndex = 5
        Me.lblServerLibVer.Text = "X.X.X.XXXX"
        '
        'lblServerAppVer
        '
        Me.lblServerAppVer.Location = New System.Drawing.Point(264, 128)
        Me.lblServerAppVer.Name = "lblServerAppVer"
        Me.lblServerAppVer.Size = New System.Drawing.Size(112, 16)
        Me.lblServerAppVer.TabIndex = 6
        Me.lblServerAppVer.Text = "X.X.X.XXXX"
        '
        'frmSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(472, 152)
        Me.Controls.Add(Me.lblServerAppVer)
        Me.Controls.Add(Me.lblServerLibVer)
        Me.Controls.Add(Me.lblCoreVer)
        Me.Controls.Add(Me.lblServerAppInfo)
        Me.Controls.Add(Me.lblServerLibInfo)
        Me.Controls.Add(Me.lblCoreInfo)
        Me.Controls.Add(Me.picLannerelLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSplash"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picLannerelLogo As System.Windows.Forms.PictureBox
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
    Friend WithEvents lblCoreInfo As System.Windows.Forms.Label
    Friend WithEvents lblServerLibInfo As System.Windows.Forms.Label
    Friend WithEvents lblServerAppInfo As System.Windows.Forms.Label
    Friend WithEvents lblCoreVer As System.Windows.Forms.Label
    Friend WithEvents lblServerLibVer As System.Windows.Forms.Label
    Friend WithEvents lblServerAppVer As System.Windows.Forms.Label
End Class
