''' <summary>
''' Checks the security dialog frmTweakStartup, which shows and sets four DWORD policies under the
''' current user's Explorer policies key. OpenSecuritySettings opens it from the main form through
''' WithDialog, records the four boxes as shown, sets them from check in the same order as policies,
''' and presses OK or Cancel. OK stores checked boxes as 255 and cleared ones as 0, and a stored 1
''' still shows as checked. Cancel leaves the stored values as they were.
''' </summary>
Public Class SecurityTests
    Inherits ProgramTest

    Private Const explorer As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
    Private ReadOnly policies() As String = {"DisableLocalMachineRun", "DisableCurrentUserRun", "DisableLocalMachineRunOnce", "DisableCurrentUserRunOnce"}

    Private Function OpenSecuritySettings(ByVal main As frmMain, ByVal check() As Boolean, ByVal pressOk As Boolean) As Boolean()
        Dim shown() As Boolean = Nothing
        WithDialog(Of frmTweakStartup)(AddressOf main.btnXSecurity.PerformClick,
                                       Sub(dialog)
                                           Dim boxes() As CheckBox = {dialog.chkDisableLocalMachineRun, dialog.chkDisableCurrentUserRun,
                                                                      dialog.chkDisableLocalMachineRunOnce, dialog.chkDisableCurrentUserRunOnce}
                                           shown = boxes.Select(Function(box) box.Checked).ToArray()
                                           For i As Integer = 0 To 3
                                               boxes(i).Checked = check(i)
                                           Next
                                           If pressOk Then dialog.btnXOK.PerformClick() Else dialog.btnXCancel.PerformClick()
                                       End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub OkWritesEachPolicyAndTheDialogShowsWhatIsStored()
        Registry.SetValue(explorer, "DisableCurrentUserRunOnce", 1, RegistryValueKind.DWord)
        Using main As frmMain = ShowMain()
            Assert.Equal({False, False, False, True}, OpenSecuritySettings(main, {True, False, True, False}, True))
            ' The -1 default would reveal a policy that was never written; all four are written,
            ' the cleared ones as 0.
            Assert.Equal({255, 0, 255, 0}, policies.Select(Function(name) CInt(Registry.GetValue(explorer, name, -1))))
            Assert.Equal({"Settings completed, take effect after restarting!"}, MessageTexts)
            Assert.Equal({True, False, True, False}, OpenSecuritySettings(main, {False, False, False, False}, False))
            Assert.Equal(255, Registry.GetValue(explorer, "DisableLocalMachineRun", -1))
        End Using
    End Sub
End Class
