Imports DevComponents.AdvTree

''' <summary>
''' Drives the Advanced tab's startup tree against seeded registry values, checking the tree's
''' checked state and status column and where the program moved each value, key or DLL list item.
''' </summary>
Public Class AdvancedTests
    Inherits ProgramTest

    Private Const winlogon As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"
    Private Const windows As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows"
    Private Const components As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Active Setup\Installed Components"
    ''' <summary>
    ''' Appended to a key path, this names the holding subkey where a disabled entry of that key is
    ''' kept, e.g. winlogon &amp; disabled for a disabled Winlogon value.
    ''' </summary>
    Private Const disabled As String = "\WINAPP_DISABLED_KEY"

    ''' <summary>
    ''' Single throws unless exactly one root has rootText. The child lookup uses SingleOrDefault
    ''' and returns Nothing when the node is absent, so a test can assert that a node was removed.
    ''' </summary>
    Private Shared Function TreeNode(ByVal main As frmMain, ByVal rootText As String, ByVal text As String) As Node
        Dim root As TreeNode = main.advTreeStartup.Nodes.Cast(Of TreeNode)().Single(Function(node) node.Text = rootText)
        Return root.Nodes.Cast(Of Node)().SingleOrDefault(Function(node) node.Text = text)
    End Function

    <Fact>
    Public Sub TreeShowsSeededValuesWithTheirStatus()
        ' "Explorer.exe" differs from the default only in case and so shows Normal, while
        ' Userinit's other value shows as not equal to default.
        Registry.SetValue(winlogon, "Shell", "Explorer.exe")
        Registry.SetValue(winlogon, "Userinit", "other.exe")
        ' A value seeded only under the holding subkey is listed unchecked with the Disabled
        ' status.
        Registry.SetValue(winlogon & disabled, "TaskMan", "taskman.exe")
        ' A ShellExecuteHooks value is named by a CLSID, and the tree shows that CLSID's default
        ' text from HKEY_CLASSES_ROOT ("Hook One") as the node text.
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellExecuteHooks", "{0A0A}", "")
        Registry.SetValue("HKEY_CLASSES_ROOT\CLSID\{0A0A}", "", "Hook One")
        Using main As frmMain = ShowMain()
            Dim status = Function(rootText As String, text As String) As String
                             Dim node As Node = TreeNode(main, rootText, text)
                             ' Cells(9) is the status column; the lambda joins it with the checked
                             ' state, e.g. "True Normal".
                             Return node.Checked & " " & node.Cells(9).Text
                         End Function
            Assert.Equal("True Normal", status("Winlogon", "Shell"))
            Assert.Equal("True <Value not equal to default>", status("Winlogon", "Userinit"))
            Assert.Equal("False <Disabled>", status("Winlogon", "TaskMan"))
            Assert.Equal("True <Unknown>", status("ShellExecuteHooks", "Hook One"))
        End Using
    End Sub

    <Fact>
    Public Sub UncheckingAndCheckingMovesValuesKeysAndDlls()
        Registry.SetValue(winlogon, "Shell", "explorer.exe")
        Registry.SetValue(components & "\{c1}", "StubPath", "/bin/true")
        Registry.SetValue(components & "\{c1}", "IsInstalled", 1, RegistryValueKind.DWord)
        Registry.SetValue(windows, "AppInit_DLLs", "a.dll,b.dll")
        Using main As frmMain = ShowMain()
            Dim shell As Node = TreeNode(main, "Winlogon", "Shell")
            Dim component As Node = TreeNode(main, "Installed Components", "{c1}")
            Dim dll As Node = TreeNode(main, "AppInit_DLLs", "b.dll")
            For Each node As Node In {shell, component, dll}
                node.Checked = False
            Next
            Assert.Null(Registry.GetValue(winlogon, "Shell", Nothing))
            Assert.Equal("explorer.exe", Registry.GetValue(winlogon & disabled, "Shell", Nothing))
            ' Substring(19) strips "HKEY_LOCAL_MACHINE\" (18 letters plus the backslash) to get
            ' the path relative to Registry.LocalMachine, which is how cell 2 shows the entry's
            ' current location.
            Assert.Equal(winlogon.Substring(19) & disabled, shell.Cells(2).Text)
            ' An Installed Components entry moves as a whole key: the original key is gone, and
            ' its DWord value arrives intact under the holding subkey.
            Assert.Null(Registry.LocalMachine.OpenSubKey(components.Substring(19) & "\{c1}"))
            Assert.Equal(1, Registry.GetValue(components & disabled & "\{c1}", "IsInstalled", Nothing))
            ' Unchecking one DLL splits the comma list: "a.dll" stays in the live value and
            ' "b.dll" goes to the same-named value under the holding subkey.
            Assert.Equal({"a.dll", "b.dll"}, {Registry.GetValue(windows, "AppInit_DLLs", Nothing), Registry.GetValue(windows & disabled, "AppInit_DLLs", Nothing)})

            For Each node As Node In {shell, component, dll}
                node.Checked = True
            Next
            ' Rechecking moves each entry back and leaves no copy behind on the disabled side.
            Assert.Equal({"explorer.exe", Nothing}, {Registry.GetValue(winlogon, "Shell", Nothing), Registry.GetValue(winlogon & disabled, "Shell", Nothing)})
            Assert.Equal("/bin/true", Registry.GetValue(components & "\{c1}", "StubPath", Nothing))
            ' Once nothing is left in it, the holding subkey itself is removed, not just emptied.
            Assert.Null(Registry.LocalMachine.OpenSubKey(components.Substring(19) & disabled))
            ' The re-enabled DLL is appended after the ones still live, restoring the original
            ' "a.dll,b.dll" order.
            Assert.Equal("a.dll,b.dll", Registry.GetValue(windows, "AppInit_DLLs", Nothing))
            Assert.Null(Registry.LocalMachine.OpenSubKey(windows.Substring(19) & disabled))
        End Using
    End Sub

    <Fact>
    Public Sub CheckGoesBackWhenTheEntryCanNotMove()
        Registry.SetValue(winlogon, "Shell", "explorer.exe")
        Registry.SetValue(components & disabled & "\{c2}", "StubPath", "/bin/true")
        Registry.SetValue(components & disabled & "\{c2}", "IsInstalled", 1, RegistryValueKind.DWord)
        Using main As frmMain = ShowMain()
            ' The entries are removed only after the tree was built, so the nodes still exist but
            ' the move underneath them fails.
            Registry.LocalMachine.OpenSubKey(winlogon.Substring(19), True).DeleteValue("Shell")
            Registry.LocalMachine.DeleteSubKeyTree(components.Substring(19) & disabled & "\{c2}")
            Dim shell As Node = TreeNode(main, "Winlogon", "Shell")
            shell.Checked = False
            ' A failed move puts the check box back and leaves the location cell unchanged.
            Assert.True(shell.Checked)
            Assert.Equal(winlogon.Substring(19), shell.Cells(2).Text)
            Dim component As Node = TreeNode(main, "Installed Components", "{c2}")
            component.Checked = True
            Assert.False(component.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub RestoreRemovesTheSelectedDllFromAppInitDlls()
        Registry.SetValue(windows, "AppInit_DLLs", "a.dll,b.dll")
        Using main As frmMain = ShowMain()
            ' Restore acts on the tree's selected node only while the Advanced tab is the selected
            ' tab.
            main.TabControl1.SelectedTab = main.tabAdvanced
            main.advTreeStartup.SelectedNode = TreeNode(main, "AppInit_DLLs", "a.dll")
            main.btnXRestore.PerformClick()
            ' Restoring a DLL drops it from the AppInit_DLLs list and removes its node from the
            ' tree.
            Assert.Equal("b.dll", Registry.GetValue(windows, "AppInit_DLLs", Nothing))
            Assert.Null(TreeNode(main, "AppInit_DLLs", "a.dll"))
        End Using
    End Sub

    <Fact>
    Public Sub StatusAndPathRulesAndRefusals()
        ' AdvancedStartup is built here with Nothing, so its path and move helpers are called
        ' directly without a form.
        Dim advanced As New AdvancedStartup(Nothing)
        ' The comparison ignores case but not whitespace: the trailing space on the next line
        ' makes the values differ.
        Assert.Equal("Normal", advanced.GetCurrentStatus("Explorer.EXE", "explorer.exe"))
        Assert.Equal("<Value not equal to default>", advanced.GetCurrentStatus("explorer.exe ", "explorer.exe"))
        ' When the default is "<Unknown>", that is the status whatever the value is.
        Assert.Equal("<Unknown>", advanced.GetCurrentStatus("x.exe", "<Unknown>"))

        ' The disabled segment goes before the last segment. With "A\C\C" it still lands before
        ' the final C, not after the first matching one.
        Assert.Equal("A\B\WINAPP_DISABLED_KEY\C", advanced.ConvertKeyPath(False, "A\B\C"))
        Assert.Equal("A\C\WINAPP_DISABLED_KEY\C", advanced.ConvertKeyPath(False, "A\C\C"))
        Assert.Equal("A\B\C", advanced.ConvertKeyPath(True, "A\B\WINAPP_DISABLED_KEY\C"))
        ' For a value (rather than a key), the holding subkey is appended to the end of the key
        ' path.
        Assert.Equal("A\B\WINAPP_DISABLED_KEY", advanced.ConvertValueKeyPath(False, "A\B"))

        ' Each direction refuses an entry that is already on the requested side.
        Registry.SetValue("HKEY_LOCAL_MACHINE\A\WINAPP_DISABLED_KEY", "v", "x")
        Registry.SetValue("HKEY_LOCAL_MACHINE\A\B", "v", "x")
        ' Each call returns False and moves nothing, as the two reads that follow confirm.
        Assert.False(advanced.DisableOrEnableValueName(False, Registry.LocalMachine, "A\WINAPP_DISABLED_KEY", "v"))
        Assert.False(advanced.DisableOrEnableValueName(True, Registry.LocalMachine, "A\B", "v"))
        Assert.False(advanced.DisableOrEnableKey(True, Registry.LocalMachine, "A\B"))
        Assert.False(advanced.DisableOrEnableKey(False, Registry.LocalMachine, "A\WINAPP_DISABLED_KEY"))
        Assert.Equal("x", Registry.GetValue("HKEY_LOCAL_MACHINE\A\WINAPP_DISABLED_KEY", "v", Nothing))
        Assert.Equal("x", Registry.GetValue("HKEY_LOCAL_MACHINE\A\B", "v", Nothing))
        ' Dispose clears only SOFTWARE and SYSTEM under LocalMachine, so the test removes its own
        ' top-level key A itself.
        Registry.LocalMachine.DeleteSubKeyTree("A")
    End Sub
End Class
