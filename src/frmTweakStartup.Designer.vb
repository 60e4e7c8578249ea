<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTweakStartup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTweakStartup))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnXCancel = New DevComponents.DotNetBar.ButtonX()
        Me.btnXOK = New DevComponents.DotNetBar.ButtonX()
        Me.chkDisableCurrentUserRunOnce = New System.Windows.Forms.CheckBox()
        Me.chkDisableLocalMachineRunOnce = New System.Windows.Forms.CheckBox()
        Me.chkDisableCurrentUserRun = New System.Windows.Forms.CheckBox()
        Me.chkDisableLocalMachineRun = New System.Windows.Forms.CheckBox()
        Me.llLockSystem = New System.Windows.Forms.LinkLabel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnXCancel)
        Me.Panel1.Controls.Add(Me.btnXOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 257)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(478, 41)
        Me.Panel1.TabIndex = 44
        '
        'btnXCancel
        '
        Me.btnXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXCancel.Location = New System.Drawing.Point(383, 6)
        Me.btnXCancel.Name = "btnXCancel"
        Me.btnXCancel.Size = New System.Drawing.Size(86, 29)
        Me.btnXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXCancel.TabIndex = 10
        Me.btnXCancel.Text = "Cancel"
        '
        'btnXOK
        '
        Me.btnXOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXOK.Location = New System.Drawing.Point(292, 6)
        Me.btnXOK.Name = "btnXOK"
        Me.btnXOK.Size = New System.Drawing.Size(86, 29)
        Me.btnXOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXOK.TabIndex = 9
        Me.btnXOK.Text = "OK"
        '
        'chkDisableCurrentUserRunOnce
        '
        Me.chkDisableCurrentUserRunOnce.AutoSize = True
        Me.chkDisableCurrentUserRunOnce.Location = New System.Drawing.Point(20, 131)
        Me.chkDisableCurrentUserRunOnce.Name = "chkDisableCurrentUserRunOnce"
        Me.chkDisableCurrentUserRunOnce.Size = New System.Drawing.Size(401, 21)
        Me.chkDisableCurrentUserRunOnce.TabIndex = 49
        Me.chkDisableCurrentUserRunOnce.Text = "Disable all startup entries for <Registry\Current User\RunOnce>"
        Me.chkDisableCurrentUserRunOnce.UseVisualStyleBackColor = True
        '
        'chkDisableLocalMachineRunOnce
        '
        Me.chkDisableLocalMachineRunOnce.AutoSize = True
        Me.chkDisableLocalMachineRunOnce.Location = New System.Drawing.Point(20, 96)
        Me.chkDisableLocalMachineRunOnce.Name = "chkDisableLocalMachineRunOnce"
        Me.chkDisableLocalMachineRunOnce.Size = New System.Drawing.Size(372, 21)
        Me.chkDisableLocalMachineRunOnce.TabIndex = 48
        Me.chkDisableLocalMachineRunOnce.Text = "Disable all startup entries for <Registry\All User\RunOnce>"
        Me.chkDisableLocalMachineRunOnce.UseVisualStyleBackColor = True
        '
        'chkDisableCurrentUserRun
        '
        Me.chkDisableCurrentUserRun.AutoSize = True
        Me.chkDisableCurrentUserRun.Location = New System.Drawing.Point(20, 61)
        Me.chkDisableCurrentUserRun.Name = "chkDisableCurrentUserRun"
        Me.chkDisableCurrentUserRun.Size = New System.Drawing.Size(371, 21)
        Me.chkDisableCurrentUserRun.TabIndex = 47
        Me.chkDisableCurrentUserRun.Text = "Disable all startup entries for <Registry\Current User\Run>"
        Me.chkDisableCurrentUserRun.UseVisualStyleBackColor = True
        '
        'chkDisableLocalMachineRun
        '
        Me.chkDisableLocalMachineRun.AutoSize = True
        Me.chkDisableLocalMachineRun.Location = New System.Drawing.Point(20, 26)
        Me.chkDisableLocalMachineRun.Name = "chkDisableLocalMachineRun"
        Me.chkDisableLocalMachineRun.Size = New System.Drawing.Size(342, 21)
        Me.chkDisableLocalMachineRun.TabIndex = 46
        Me.chkDisableLocalMachineRun.Text = "Disable all startup entries for <Registry\All User\Run>"
        Me.chkDisableLocalMachineRun.UseVisualStyleBackColor = True
        '
        'llLockSystem
        '
        Me.llLockSystem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llLockSystem.AutoSize = True
        Me.llLockSystem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.llLockSystem.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llLockSystem.Location = New System.Drawing.Point(383, 227)
        Me.llLockSystem.Name = "llLockSystem"
        Me.llLockSystem.Size = New System.Drawing.Size(79, 17)
        Me.llLockSystem.TabIndex = 50
        Me.llLockSystem.TabStop = True
        Me.llLockSystem.Text = "Lock System"
        Me.llLockSystem.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(354, 224)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 57
        Me.PictureBox3.TabStop = False
        '
        'frmTweakStartup
        '
        Me.AcceptButton = Me.btnXOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnXCancel
        Me.ClientSize = New System.Drawing.Size(478, 298)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.llLockSystem)
        Me.Controls.Add(Me.chkDisableCurrentUserRunOnce)
        Me.Controls.Add(Me.chkDisableLocalMachineRunOnce)
        Me.Controls.Add(Me.chkDisableCurrentUserRun)
        Me.Controls.Add(Me.chkDisableLocalMachineRun)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(2, 4, 2, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTweakStartup"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Security Settings"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkDisableCurrentUserRunOnce As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableLocalMachineRunOnce As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableCurrentUserRun As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisableLocalMachineRun As System.Windows.Forms.CheckBox
    Friend WithEvents llLockSystem As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents btnXCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXOK As DevComponents.DotNetBar.ButtonX
End Class
