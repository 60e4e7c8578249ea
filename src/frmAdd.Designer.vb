<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdd
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents txtTarget As System.Windows.Forms.TextBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents picOpenFile As System.Windows.Forms.PictureBox
    Friend WithEvents btnXCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXOK As DevComponents.DotNetBar.ButtonX
    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdd))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnXCancel = New DevComponents.DotNetBar.ButtonX
        Me.btnXOK = New DevComponents.DotNetBar.ButtonX
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.cboSection = New System.Windows.Forms.ComboBox
        Me.lblSection = New System.Windows.Forms.Label
        Me.txtTarget = New System.Windows.Forms.TextBox
        Me.lblTarget = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.picOpenFile = New System.Windows.Forms.PictureBox
        Me.Panel1.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOpenFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnXCancel)
        Me.Panel1.Controls.Add(Me.btnXOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 224)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(410, 41)
        Me.Panel1.TabIndex = 60
        '
        'btnXCancel
        '
        Me.btnXCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.btnXCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnXCancel.Location = New System.Drawing.Point(313, 6)
        Me.btnXCancel.Name = "btnXCancel"
        Me.btnXCancel.Size = New System.Drawing.Size(86, 29)
        Me.btnXCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXCancel.TabIndex = 52
        Me.btnXCancel.Text = "Cancel"
        '
        'btnXOK
        '
        Me.btnXOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnXOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.btnXOK.Location = New System.Drawing.Point(222, 6)
        Me.btnXOK.Name = "btnXOK"
        Me.btnXOK.Size = New System.Drawing.Size(86, 29)
        Me.btnXOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXOK.TabIndex = 51
        Me.btnXOK.Text = "OK"
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.Color.Transparent
        Me.picImage.Location = New System.Drawing.Point(29, 22)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(38, 40)
        Me.picImage.TabIndex = 59
        Me.picImage.TabStop = False
        '
        'cboSection
        '
        Me.cboSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSection.ItemHeight = 17
        Me.cboSection.Location = New System.Drawing.Point(84, 141)
        Me.cboSection.Name = "cboSection"
        Me.cboSection.Size = New System.Drawing.Size(294, 25)
        Me.cboSection.TabIndex = 57
        '
        'lblSection
        '
        Me.lblSection.AutoSize = True
        Me.lblSection.BackColor = System.Drawing.Color.Transparent
        Me.lblSection.Location = New System.Drawing.Point(24, 143)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(50, 17)
        Me.lblSection.TabIndex = 56
        Me.lblSection.Text = "Section"
        Me.lblSection.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTarget
        '
        Me.txtTarget.Location = New System.Drawing.Point(84, 82)
        Me.txtTarget.Name = "txtTarget"
        Me.txtTarget.Size = New System.Drawing.Size(273, 24)
        Me.txtTarget.TabIndex = 55
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.BackColor = System.Drawing.Color.Transparent
        Me.lblTarget.Location = New System.Drawing.Point(29, 86)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(46, 17)
        Me.lblTarget.TabIndex = 54
        Me.lblTarget.Text = "Target"
        Me.lblTarget.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(84, 27)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(294, 24)
        Me.txtName.TabIndex = 53
        '
        'picOpenFile
        '
        Me.picOpenFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picOpenFile.Image = CType(resources.GetObject("picOpenFile.Image"), System.Drawing.Image)
        Me.picOpenFile.Location = New System.Drawing.Point(363, 82)
        Me.picOpenFile.Name = "picOpenFile"
        Me.picOpenFile.Size = New System.Drawing.Size(24, 24)
        Me.picOpenFile.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picOpenFile.TabIndex = 64
        Me.picOpenFile.TabStop = False
        '
        'frmAdd
        '
        Me.AcceptButton = Me.btnXOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btnXCancel
        Me.ClientSize = New System.Drawing.Size(410, 265)
        Me.Controls.Add(Me.picOpenFile)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.cboSection)
        Me.Controls.Add(Me.txtTarget)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblSection)
        Me.Controls.Add(Me.lblTarget)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOpenFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
