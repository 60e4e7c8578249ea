' Shows four check boxes that mirror four DWORD policy values under the current user's
' Policies\Explorer registry key, and writes them back when OK is clicked. Each value is wrapped
' in a Byte property whose getter and setter go straight to the registry through
' MyClsBlnREG_DWORD, so the form holds no state of its own. Load reads the properties into the
' boxes, OK writes the boxes back through the same properties, and Cancel closes without writing.
Imports W7MPCL
Imports Microsoft.Win32
Public Class frmTweakStartup
    ''' <summary>
    ''' Each of the four properties reads and writes the value named after it in the
    ''' HKEY_CURRENT_USER hive, including the two whose names say LocalMachine; none caches
    ''' anything, so every Get or Set touches the registry.
    ''' </summary>
    Public Property DisableLocalMachineRun() As Byte
        Get
            Return MyClsBlnREG_DWORD.RegIsSeted(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableLocalMachineRun")
        End Get
        Set(ByVal value As Byte)
            MyClsBlnREG_DWORD.SetRegValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableLocalMachineRun", value)
        End Set
    End Property

    Public Property DisableCurrentUserRun() As Byte
        Get
            Return MyClsBlnREG_DWORD.RegIsSeted(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableCurrentUserRun")
        End Get
        Set(ByVal value As Byte)
            MyClsBlnREG_DWORD.SetRegValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableCurrentUserRun", value)
        End Set
    End Property

    Public Property DisableLocalMachineRunOnce() As Byte
        Get
            Return MyClsBlnREG_DWORD.RegIsSeted(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableLocalMachineRunOnce")
        End Get
        Set(ByVal value As Byte)
            MyClsBlnREG_DWORD.SetRegValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableLocalMachineRunOnce", value)
        End Set
    End Property

    Public Property DisableCurrentUserRunOnce() As Byte
        Get
            Return MyClsBlnREG_DWORD.RegIsSeted(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableCurrentUserRunOnce")
        End Get
        Set(ByVal value As Byte)
            MyClsBlnREG_DWORD.SetRegValue(Registry.CurrentUser, "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "DisableCurrentUserRunOnce", value)
        End Set
    End Property

    Private Sub frmTweakStartup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any nonzero result counts as checked, so a stored 1 and a stored 255 both tick the box.
        chkDisableLocalMachineRun.Checked = DisableLocalMachineRun <> 0
        chkDisableCurrentUserRun.Checked = DisableCurrentUserRun <> 0
        chkDisableLocalMachineRunOnce.Checked = DisableLocalMachineRunOnce <> 0
        chkDisableCurrentUserRunOnce.Checked = DisableCurrentUserRunOnce <> 0
    End Sub

    Private Sub btnXOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXOK.Click
        ' CByte(True) is 255 and CByte(False) is 0, so a ticked box stores 255. All four values
        ' are written every time, changed or not.
        Me.DisableLocalMachineRun = CByte(chkDisableLocalMachineRun.Checked)
        Me.DisableCurrentUserRun = CByte(chkDisableCurrentUserRun.Checked)
        Me.DisableLocalMachineRunOnce = CByte(chkDisableLocalMachineRunOnce.Checked)
        Me.DisableCurrentUserRunOnce = CByte(chkDisableCurrentUserRunOnce.Checked)
        ' The message says the changes apply only after a restart.
        MessageBox.Show("Settings completed, take effect after restarting!", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Nothing is written here, because registry writes happen only through the property setters
    ''' called from OK.
    ''' </summary>
    Private Sub btnXCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXCancel.Click
        Me.Close()
    End Sub

    Private Sub llLockSystem_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLockSystem.LinkClicked
        Try
            ' The executable is looked up next to the application's own folder. Any launch
            ' failure, such as a missing file, is shown as a plain message box instead of being
            ' thrown.
            Process.Start(Application.StartupPath & "\LockSystem.exe")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
