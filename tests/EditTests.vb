''' <summary>
''' Checks the main form's Add, Edit and Delete buttons and the list's check boxes against the
''' registry and the all-users Startup folder. Each test seeds values or files and opens the main
''' form. It then drives the modal frmAdd through WithDialog, whose timer fills in the dialog and
''' presses OK while it is up; message boxes raised meanwhile are closed and their texts collected
''' in MessageTexts. Results are read back both from the registry and from the list rows found by
''' Row.
''' </summary>
Public Class EditTests
    Inherits ProgramTest

    Private ReadOnly hklmRun As String = StartupPaths.NodeRegistryAllUsersRun

    ''' <summary>
    ''' The section argument is the location text exactly as cboSection offers it, e.g.
    ''' "Registry\Current User\Run".
    ''' </summary>
    Private Sub AddEntry(ByVal main As frmMain, ByVal name As String, ByVal target As String, ByVal section As String)
        WithDialog(Of frmAdd)(AddressOf main.btnXAdd.PerformClick,
                              Sub(dialog)
                                  dialog.txtName.Text = name
                                  dialog.txtTarget.Text = target
                                  dialog.cboSection.Text = section
                                  dialog.btnXOK.PerformClick()
                              End Sub)
    End Sub

    <Fact>
    Public Sub AddWritesARegistryValueAndAShortcut()
        Using main As frmMain = ShowMain()
            AddEntry(main, "RegApp", "/bin/true -x", "Registry\Current User\Run")
            ' For a Startup folder section the program writes a .lnk named after the entry. The
            ' list then shows the target with its quotes dropped, "/bin/ls -l".
            AddEntry(main, "LinkApp", """/bin/ls"" -l", "Startup folder\All Users")
            Assert.Equal("/bin/true -x", Registry.GetValue(StartupPaths.NodeRegistryCurrentUserRun, "RegApp", Nothing))
            Assert.True(File.Exists(Path.Combine(StartupPaths.AllUsersStartupFolder, "LinkApp.lnk")))
            Assert.True(Row(main, "RegApp").Checked)
            Assert.Equal("Registry\Current User\Run", Row(main, "RegApp").SubItems(3).Text)
            Assert.Equal({"/bin/ls -l", "Startup folder\All Users"}, {Row(main, "LinkApp").SubItems(1).Text, Row(main, "LinkApp").SubItems(3).Text})
        End Using
    End Sub

    <Fact>
    Public Sub EditReplacesTheTargetAndKeepsTheCheckedState()
        ' The entry starts disabled, so the edit must write under the holding subkey and keep the
        ' row unchecked.
        Registry.SetValue(hklmRun & "\WINAPP_DISABLED_KEY", "App", "/bin/true")
        Registry.SetValue(hklmRun, "Other", "/bin/true")
        Using main As frmMain = ShowMain()
            Row(main, "App").Selected = True
            Dim caption As String = ""
            WithDialog(Of frmAdd)(AddressOf main.btnXEdit.PerformClick,
                                  Sub(dialog)
                                      caption = dialog.Text & ":" & dialog.txtTarget.Text
                                      dialog.txtTarget.Text = "/bin/false"
                                      dialog.btnXOK.PerformClick()
                                  End Sub)
            ' Joining caption and target shows that the dialog opened in edit mode, pre-filled
            ' with the current target "/bin/true".
            Assert.Equal("Правка:/bin/true", caption)
            Assert.Equal("/bin/false", Registry.GetValue(hklmRun & "\WINAPP_DISABLED_KEY", "App", Nothing))
            Assert.False(Row(main, "App").Checked)
            Assert.Equal("/bin/false", Row(main, "App").SubItems(1).Text)

            ' A section that can not be written (Mono has no current user's Startup folder) is reported.
            Row(main, "Other").Selected = True
            WithDialog(Of frmAdd)(AddressOf main.btnXEdit.PerformClick,
                                  Sub(dialog)
                                      dialog.cboSection.Text = "Startup folder\Current User"
                                      dialog.btnXOK.PerformClick()
                                  End Sub)
            ' Moving an entry to a section that cannot be written raises exactly one message box.
            Assert.Single(MessageTexts)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedEntry()
        Registry.SetValue(hklmRun, "Gone", "/bin/true")
        Registry.SetValue(hklmRun, "Kept", "/bin/true")
        Using main As frmMain = ShowMain()
            Row(main, "Gone").Selected = True
            main.btnXDelete.PerformClick()
            Assert.Null(Registry.GetValue(hklmRun, "Gone", Nothing))
            Assert.Null(Row(main, "Gone"))
            Assert.Equal("/bin/true", Registry.GetValue(hklmRun, "Kept", Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub UncheckingDisablesAndCheckingEnablesAnEntry()
        Registry.SetValue(hklmRun, "RegApp", "/bin/true -x")
        Dim enabledFile As String = Path.Combine(StartupPaths.AllUsersStartupFolder, "hello.sh")
        ' Unchecking and checking a Startup folder file moves it between these two folders with
        ' its content unchanged.
        Dim disabledFile As String = Path.Combine(StartupPaths.AllUsersDisableStartupFolder, "hello.sh")
        Directory.CreateDirectory(StartupPaths.AllUsersStartupFolder)
        File.WriteAllText(enabledFile, "echo hello")
        Using main As frmMain = ShowMain()
            Row(main, "RegApp").Checked = False
            Row(main, "hello").Checked = False
            Assert.Null(Registry.GetValue(hklmRun, "RegApp", Nothing))
            Assert.Equal("/bin/true -x", Registry.GetValue(hklmRun & "\WINAPP_DISABLED_KEY", "RegApp", Nothing))
            Assert.False(File.Exists(enabledFile))
            Assert.Equal("echo hello", File.ReadAllText(disabledFile))

            Row(main, "RegApp").Checked = True
            Row(main, "hello").Checked = True
            Assert.Null(Registry.GetValue(hklmRun & "\WINAPP_DISABLED_KEY", "RegApp", Nothing))
            Assert.Equal("/bin/true -x", Registry.GetValue(hklmRun, "RegApp", Nothing))
            Assert.False(File.Exists(disabledFile))
            Assert.Equal("echo hello", File.ReadAllText(enabledFile))
            ' Reloading the list shows that the checked state comes from where the file now lies,
            ' not from the old list.
            main.GetAutoRun()
            Assert.True(Row(main, "hello").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub AddWithNoNameShowsItsMessageAndWritesNothing()
        Using main As frmMain = ShowMain()
            WithDialog(Of frmAdd)(AddressOf main.btnXAdd.PerformClick,
                                  Sub(dialog)
                                      dialog.txtName.Text = ""
                                      dialog.txtTarget.Text = "/bin/true"
                                      dialog.btnXOK.PerformClick()
                                      ' A refused OK leaves the dialog open, so it is closed here;
                                      ' otherwise the modal call inside WithDialog would not
                                      ' return.
                                      dialog.Close()
                                  End Sub)
            Assert.Equal({"Application name unavailable!"}, MessageTexts)
            ' Not even the Run key is created when the name is missing.
            Assert.Null(Registry.LocalMachine.OpenSubKey(StartupPaths.Run))
        End Using
    End Sub
End Class
