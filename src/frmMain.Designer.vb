<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabStartup = New System.Windows.Forms.TabPage()
        Me.livStartup = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colTarget = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colSection = New System.Windows.Forms.ColumnHeader()
        Me.colCompany = New System.Windows.Forms.ColumnHeader()
        Me.colImagePath = New System.Windows.Forms.ColumnHeader()
        Me.pnlStartup = New System.Windows.Forms.Panel()
        Me.btnXAdd = New DevComponents.DotNetBar.ButtonX()
        Me.btnXEdit = New DevComponents.DotNetBar.ButtonX()
        Me.btnXDelete = New DevComponents.DotNetBar.ButtonX()
        Me.btnXSecurity = New DevComponents.DotNetBar.ButtonX()
        Me.tabAdvanced = New System.Windows.Forms.TabPage()
        Me.advTreeStartup = New DevComponents.AdvTree.AdvTree()
        Me.pnlAdvanced = New System.Windows.Forms.Panel()
        Me.btnXRestore = New DevComponents.DotNetBar.ButtonX()
        Me.TabControl1.SuspendLayout()
        Me.tabStartup.SuspendLayout()
        Me.pnlStartup.SuspendLayout()
        Me.tabAdvanced.SuspendLayout()
        Me.pnlAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabStartup)
        Me.TabControl1.Controls.Add(Me.tabAdvanced)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        '
        'tabStartup
        '
        Me.tabStartup.Controls.Add(Me.livStartup)
        Me.tabStartup.Controls.Add(Me.pnlStartup)
        Me.tabStartup.Name = "tabStartup"
        Me.tabStartup.Text = "Startup"
        '
        'livStartup
        '
        Me.livStartup.CheckBoxes = True
        Me.livStartup.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colTarget, Me.colDescription, Me.colSection, Me.colCompany, Me.colImagePath})
        Me.livStartup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.livStartup.FullRowSelect = True
        Me.livStartup.HideSelection = False
        Me.livStartup.MultiSelect = False
        Me.livStartup.Name = "livStartup"
        Me.livStartup.View = System.Windows.Forms.View.Details
        '
        'columns
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 150
        Me.colTarget.Text = "Target"
        Me.colTarget.Width = 250
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 150
        Me.colSection.Text = "Section"
        Me.colSection.Width = 160
        Me.colCompany.Text = "Company"
        Me.colCompany.Width = 120
        Me.colImagePath.Text = "Image path"
        Me.colImagePath.Width = 200
        '
        'pnlStartup
        '
        Me.pnlStartup.Controls.Add(Me.btnXAdd)
        Me.pnlStartup.Controls.Add(Me.btnXEdit)
        Me.pnlStartup.Controls.Add(Me.btnXDelete)
        Me.pnlStartup.Controls.Add(Me.btnXSecurity)
        Me.pnlStartup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStartup.Name = "pnlStartup"
        Me.pnlStartup.Size = New System.Drawing.Size(892, 41)
        '
        'btnXAdd
        '
        Me.btnXAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXAdd.Location = New System.Drawing.Point(6, 6)
        Me.btnXAdd.Name = "btnXAdd"
        Me.btnXAdd.Size = New System.Drawing.Size(86, 29)
        Me.btnXAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXAdd.Text = "Add"
        '
        'btnXEdit
        '
        Me.btnXEdit.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXEdit.Location = New System.Drawing.Point(97, 6)
        Me.btnXEdit.Name = "btnXEdit"
        Me.btnXEdit.Size = New System.Drawing.Size(86, 29)
        Me.btnXEdit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXEdit.Text = "Edit"
        '
        'btnXDelete
        '
        Me.btnXDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXDelete.Location = New System.Drawing.Point(188, 6)
        Me.btnXDelete.Name = "btnXDelete"
        Me.btnXDelete.Size = New System.Drawing.Size(86, 29)
        Me.btnXDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXDelete.Text = "Delete"
        '
        'btnXSecurity
        '
        Me.btnXSecurity.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXSecurity.Location = New System.Drawing.Point(279, 6)
        Me.btnXSecurity.Name = "btnXSecurity"
        Me.btnXSecurity.Size = New System.Drawing.Size(130, 29)
        Me.btnXSecurity.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXSecurity.Text = "Security settings"
        '
        'tabAdvanced
        '
        Me.tabAdvanced.Controls.Add(Me.advTreeStartup)
        Me.tabAdvanced.Controls.Add(Me.pnlAdvanced)
        Me.tabAdvanced.Name = "tabAdvanced"
        Me.tabAdvanced.Text = "Advanced"
        '
        'advTreeStartup
        '
        Me.advTreeStartup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.advTreeStartup.HideSelection = False
        Me.advTreeStartup.Name = "advTreeStartup"
        '
        'pnlAdvanced
        '
        Me.pnlAdvanced.Controls.Add(Me.btnXRestore)
        Me.pnlAdvanced.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAdvanced.Name = "pnlAdvanced"
        Me.pnlAdvanced.Size = New System.Drawing.Size(892, 41)
        '
        'btnXRestore
        '
        Me.btnXRestore.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnXRestore.Location = New System.Drawing.Point(6, 6)
        Me.btnXRestore.Name = "btnXRestore"
        Me.btnXRestore.Size = New System.Drawing.Size(86, 29)
        Me.btnXRestore.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnXRestore.Text = "Restore"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(900, 520)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TabControl1.ResumeLayout(False)
        Me.tabStartup.ResumeLayout(False)
        Me.pnlStartup.ResumeLayout(False)
        Me.tabAdvanced.ResumeLayout(False)
        Me.pnlAdvanced.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabStartup As System.Windows.Forms.TabPage
    Friend WithEvents livStartup As System.Windows.Forms.ListView
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTarget As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSection As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCompany As System.Windows.Forms.ColumnHeader
    Friend WithEvents colImagePath As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlStartup As System.Windows.Forms.Panel
    Friend WithEvents btnXAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXEdit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXDelete As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnXSecurity As DevComponents.DotNetBar.ButtonX
    Friend WithEvents tabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents advTreeStartup As DevComponents.AdvTree.AdvTree
    Friend WithEvents pnlAdvanced As System.Windows.Forms.Panel
    Friend WithEvents btnXRestore As DevComponents.DotNetBar.ButtonX
End Class
