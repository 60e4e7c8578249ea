''' <summary>
''' Checks how the main list gathers startup entries from registry keys and startup folders, and the
''' helpers behind that. Enabled entries come from a Run key or a Startup folder; disabled ones come
''' from its WINAPP_DISABLED_KEY subkey or the disable folder. Both kinds share one group whose
''' header is the location. The tests also show that one unreadable location does not stop the
''' listing, that Module_Main.Main with "DeleteItems" removes only entries whose file is missing,
''' and how GetKeyLocation maps a section name to a key or folder.
''' </summary>
Public Class StartupListTests
    Inherits ProgramTest

    Private ReadOnly hklmRun As String = StartupPaths.NodeRegistryAllUsersRun

    <Fact>
    Public Sub ListShowsEnabledAndDisabledEntriesInTheirSections()
        Registry.SetValue(hklmRun, "OnApp", "/bin/true -q")
        Registry.SetValue(hklmRun & "\WINAPP_DISABLED_KEY", "OffApp", "/bin/false")
        Directory.CreateDirectory(StartupPaths.AllUsersStartupFolder)
        Dim script As String = Path.Combine(StartupPaths.AllUsersStartupFolder, "OnScript.sh")
        File.WriteAllText(script, "")
        Dim autoRun As New MyClsAutoRun
        ' With False and True, GetKeyLocation returns the disable folder and creates it, so the
        ' shortcut is written straight into the disabled side and lists unchecked.
        autoRun.AddAutoItem(autoRun.GetKeyLocation("Startup folder\All Users", False, True), "OffLink", "/bin/ls -l")

        Using main As frmMain = ShowMain()
            Dim onApp As ListViewItem = Row(main, "OnApp")
            Assert.True(onApp.Checked)
            Assert.Equal({"OnApp", "/bin/true -q", "Registry\All Users\Run", "/bin/true"},
                         {0, 1, 3, 5}.Select(Function(i) onApp.SubItems(i).Text))
            Assert.Equal(hklmRun, onApp.Group.Header)
            Dim offApp As ListViewItem = Row(main, "OffApp")
            Assert.False(offApp.Checked)
            Assert.Equal("Registry\All Users\Run", offApp.SubItems(3).Text)
            Assert.Same(onApp.Group, offApp.Group)

            Dim onScript As ListViewItem = Row(main, "OnScript")
            Assert.True(onScript.Checked)
            ' A plain script in the folder is listed by its file name without the extension, with
            ' its full path as the target.
            Assert.Equal({script, "Startup folder\All Users"}, {onScript.SubItems(1).Text, onScript.SubItems(3).Text})
            Assert.Equal(StartupPaths.NodeStartupFolderAllUsers, onScript.Group.Header)
            Dim offLink As ListViewItem = Row(main, "OffLink")
            Assert.False(offLink.Checked)
            Assert.Equal({"/bin/ls -l", "Startup folder\All Users", "/bin/ls"},
                         {1, 3, 5}.Select(Function(i) offLink.SubItems(i).Text))
        End Using
    End Sub

    <Fact>
    Public Sub UnreadableLocationDoesNotStopTheOthers()
        ' A file where the disabled Startup folder should be can't be listed as a folder.
        Directory.CreateDirectory(Path.GetDirectoryName(StartupPaths.AllUsersDisableStartupFolder))
        ' A file sits at the folder's path, so listing that location fails while the RunOnceEx
        ' entry must still appear.
        File.WriteAllText(StartupPaths.AllUsersDisableStartupFolder, "")
        Registry.SetValue(StartupPaths.NodeRegistryCurrentUserOtherRunOnceEx, "Later", "/bin/true")
        Try
            Using main As frmMain = ShowMain()
                Assert.Equal(StartupPaths.NodeRegistryCurrentUserOtherRunOnceEx, Row(main, "Later").SubItems(3).Text)
            End Using
        Finally
            ' Dispose removes only directories at these paths, so the file is deleted here, even
            ' when an assertion fails.
            File.Delete(StartupPaths.AllUsersDisableStartupFolder)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteItemsStartDeletesOnlyEntriesWhoseFileIsMissing()
        Registry.SetValue(StartupPaths.NodeRegistryCurrentUserRun, "Missing", """/nonexistent/app.exe"" -a")
        Registry.SetValue(StartupPaths.NodeRegistryCurrentUserRun, "Present", "/bin/true")
        ' Of a Windows key, only the value run is a startup entry.
        Registry.SetValue(StartupPaths.NodeRegistryAllUsersOtherWindows, "AppInit_DLLs", "/nope/hook.dll")
        ' Only the value named "run" is a startup entry of this key; AppInit_DLLs is left alone
        ' even though its file is missing too.
        Registry.SetValue(StartupPaths.NodeRegistryAllUsersOtherWindows, "run", "/nope/gone.exe")
        Try
            Module_Main.Main({"DeleteItems"})
        Finally
            ' Resetting the shared flag in Finally keeps it from carrying into later tests, even
            ' if Main throws.
            Module_Main.blnStartDeleteInvalidItems = False
        End Try
        ' The quoted path is checked without its arguments; "/nonexistent/app.exe" is missing, so
        ' the value goes, while "/bin/true" stays.
        Assert.Null(Registry.GetValue(StartupPaths.NodeRegistryCurrentUserRun, "Missing", Nothing))
        Assert.Equal("/bin/true", Registry.GetValue(StartupPaths.NodeRegistryCurrentUserRun, "Present", Nothing))
        Assert.Null(Registry.GetValue(StartupPaths.NodeRegistryAllUsersOtherWindows, "run", Nothing))
        Assert.Equal("/nope/hook.dll", Registry.GetValue(StartupPaths.NodeRegistryAllUsersOtherWindows, "AppInit_DLLs", Nothing))
    End Sub

    <Fact>
    Public Sub GetKeyLocationMapsSectionsToKeysAndFolders()
        Dim autoRun As New MyClsAutoRun
        Assert.Equal(StartupPaths.NodeRegistryCurrentUserRunOnce, autoRun.GetKeyLocation("Registry\Current User\RunOnce", True, False))
        ' A section that is a key path already is its own location; disabled, its holding subkey.
        Dim runServices As String = StartupPaths.NodeRegistryAllUsersOtherRunServices
        ' With the third argument False only the path is computed, so the RunServices key is still
        ' absent afterwards; True creates the holding subkey.
        Assert.Equal(runServices & "\WINAPP_DISABLED_KEY", autoRun.GetKeyLocation(runServices, False, False))
        Assert.Null(Registry.LocalMachine.OpenSubKey(StartupPaths.RunServices))
        autoRun.GetKeyLocation(runServices, False, True)
        Assert.NotNull(Registry.LocalMachine.OpenSubKey(StartupPaths.RunServices & "\WINAPP_DISABLED_KEY"))
        ' For a Startup folder section, disabled maps to the disable folder, which is created when
        ' the third argument is True.
        Assert.Equal(StartupPaths.AllUsersDisableStartupFolder, autoRun.GetKeyLocation("Startup folder\All Users", False, True))
        Assert.True(Directory.Exists(StartupPaths.AllUsersDisableStartupFolder))
    End Sub
End Class
