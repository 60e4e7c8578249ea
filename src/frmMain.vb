Imports Microsoft.Win32
Imports DevComponents.AdvTree
Imports W10MPCL

''' <summary>
''' Lists startup entries in two views and turns checks and buttons on them into registry and file
''' changes. livStartup is filled by reading each Run-style key and startup folder twice, enabled
''' and disabled, through MyClsAutoRun.GetKeyLocation. Each row keeps its section in column 3 and
''' its location in Tag, which the check, delete and edit handlers depend on. advTreeStartup is
''' filled by an AdvancedStartup object, which also moves an entry when its node is checked.
''' blnFilling is raised around every fill and every programmatic check so that the check handlers
''' do nothing then.
''' </summary>
Public Class frmMain
    Dim MyClsAutoRun As New MyClsAutoRun
    Dim objAdvancedStartup As AdvancedStartup
    ' True while the lists are filled, so that checking a row or a node there moves no entry.
    Dim blnFilling As Boolean

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = appTitle
        frmAdd.objFrmMain = Me
        ' DoEvents lets the init window paint before the fills, which block the UI thread; the
        ' window closes once both views are filled.
        Dim init As New frmInit
        init.Show()
        Application.DoEvents()
        GetAutoRun()
        GetAdvancedStartup()
        init.Close()
        If blnStartDeleteInvalidItems Then
            ' Started with DeleteItems: every entry whose image path names no file is deleted.
            For Each item As ListViewItem In livStartup.Items
                ' Column 5 is the image path, so an entry with an empty path also counts as
                ' invalid. Rows are not removed from the list here, so deleting while looping over
                ' Items does not disturb the loop.
                If Not File.Exists(item.SubItems(5).Text) Then
                    ' A failed deletion is ignored, and the sweep goes on with the remaining rows.
                    Try
                        MyClsAutoRun.DeleteSelectItem(item)
                    Catch ex As Exception
                    End Try
                End If
            Next
            Me.Close()
        End If
    End Sub

#Region "Startup"
    ''' <summary>Lists the entries of every registry key and startup folder, enabled ones checked.</summary>
    Public Sub GetAutoRun()
        blnFilling = True
        ' Groups are cleared along with the items, so AddStartupItem rebuilds them, and a key or
        ' folder with no entries gets no group.
        livStartup.BeginUpdate()
        livStartup.Items.Clear()
        livStartup.Groups.Clear()
        ' Each key is read enabled first, then its WINAPP_DISABLED_KEY subkey, so within a group
        ' the enabled rows come first.
        For Each node As String In {StartupPaths.NodeRegistryAllUsersRun, StartupPaths.NodeRegistryCurrentUserRun,
                                    StartupPaths.NodeRegistryAllUsersRunOnce, StartupPaths.NodeRegistryCurrentUserRunOnce,
                                    StartupPaths.NodeRegistryAllUsersOtherRunOnceEx, StartupPaths.NodeRegistryCurrentUserOtherRunOnceEx,
                                    StartupPaths.NodeRegistryAllUsersOtherRunServices, StartupPaths.NodeRegistryCurrentUserOtherRunServices,
                                    StartupPaths.NodeRegistryAllUsersOtherRun, StartupPaths.NodeRegistryCurrentUserOtherRun,
                                    StartupPaths.NodeRegistryAllUsersOtherWindows, StartupPaths.NodeRegistryCurrentUserOtherWindows,
                                    StartupPaths.NodeRegistryAllUsersRunWow64, StartupPaths.NodeRegistryAllUsersRunOnceWow64}
            ' The section is the one frmAdd offers for this key, else the key itself.
            Dim section As String = If(MyClsAutoRun.SectionLocations.FirstOrDefault(Function(pair) pair.Value = node).Key, node)
            GetRegistryItems(node, section, True)
            GetRegistryItems(node, section, False)
        Next
        ' These section texts must equal SectionLocations keys so that GetKeyLocation can map them
        ' to the folder or to its disabled twin.
        GetFolderItems(StartupPaths.NodeStartupFolderAllUsers, "Startup folder\All Users", True)
        GetFolderItems(StartupPaths.NodeStartupFolderAllUsers, "Startup folder\All Users", False)
        GetFolderItems(StartupPaths.NodeStartupFolderCurrentUser, "Startup folder\Current User", True)
        GetFolderItems(StartupPaths.NodeStartupFolderCurrentUser, "Startup folder\Current User", False)
        livStartup.EndUpdate()
        blnFilling = False
    End Sub

    ''' <summary>The values of the section's key, or of its holding subkey when not enabled.</summary>
    Private Sub GetRegistryItems(ByVal node As String, ByVal section As String, ByVal enabled As Boolean)
        Try
            ' create is False, so listing never makes a disabled subkey; a key that can't be
            ' opened is skipped by the empty Catch.
            Dim keyPath As String = MyClsAutoRun.GetKeyLocation(section, enabled, False)
            Dim mainKey As RegistryKey = Nothing
            Dim subKey As String = ""
            OperateRegistry.KeyStringToMainRegKeyAndSubKeyString(keyPath, mainKey, subKey)
            Using key As RegistryKey = mainKey.OpenSubKey(subKey)
                If key Is Nothing Then Return
                For Each valueName As String In key.GetValueNames()
                    ' A Windows key holds one startup entry, its value run; its other values are settings.
                    If node.EndsWith(StartupPaths.WindowsRun) AndAlso valueName.ToLower <> "run" Then Continue For
                    AddStartupItem(node, valueName, Convert.ToString(key.GetValue(valueName)), section, enabled, keyPath)
                Next
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The files of the section's startup folder, or of its disabled twin when not enabled.</summary>
    Private Sub GetFolderItems(ByVal node As String, ByVal section As String, ByVal enabled As Boolean)
        Try
            ' A missing folder, often the disabled twin, makes GetFiles throw, which leaves that
            ' section empty. Every file is listed, not only shortcuts.
            For Each fileName As String In Directory.GetFiles(MyClsAutoRun.GetKeyLocation(section, enabled, False))
                ' A shortcut shows its target; any other file shows its own path.
                Dim target As String = fileName
                If Path.GetExtension(fileName).ToLower = ".lnk" Then
                    Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(fileName)
                    ' For example, TargetPath C:\a.exe with empty Arguments gives C:\a.exe; Trim
                    ' drops the space that the empty Arguments leaves.
                    target = (shortcut.TargetPath & " " & shortcut.Arguments).Trim()
                End If
                AddStartupItem(node, Path.GetFileNameWithoutExtension(fileName), target, section, enabled, fileName)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddStartupItem(ByVal node As String, ByVal name As String, ByVal target As String, ByVal section As String,
                               ByVal enabled As Boolean, ByVal location As String)
        Dim imagePath As String = ParseFilePath.GetFileImagePathFromCommandLine(target)
        Dim description As String = ""
        Dim company As String = ""
        Try
            ' A missing or unreadable image throws here, which leaves description and company
            ' empty; & "" turns a Nothing field into an empty string.
            Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(imagePath)
            description = info.FileDescription & ""
            company = info.CompanyName & ""
        Catch ex As Exception
        End Try
        ' Looking up a group by key gives Nothing when it is absent, so a node's first entry
        ' creates its group.
        Dim group As ListViewGroup = livStartup.Groups(node)
        If group Is Nothing Then group = livStartup.Groups.Add(node, node)
        ' The columns are name, target, description, section, company and image path. The handlers
        ' read columns 1, 3 and 5 by index, so this order must hold.
        Dim item As New ListViewItem(New String() {name, target, description, section, company, imagePath}, group)
        item.Checked = enabled
        ' Where the entry is: the key that holds the value, or the file's path.
        item.Tag = location
        livStartup.Items.Add(item)
    End Sub

    Private Sub btnXAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXAdd.Click
        Using form As New frmAdd
            form.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnXEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXEdit.Click, livStartup.DoubleClick
        If livStartup.SelectedItems.Count = 0 Then Return
        ' frmAdd knows by this caption that it edits the selected row.
        Using form As New frmAdd With {.Text = "Правка"}
            form.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnXDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXDelete.Click
        If livStartup.SelectedItems.Count = 0 Then Return
        Try
            ' Only the first selected row is deleted. It leaves the list only after its entry is
            ' removed, so a failure keeps the row.
            MyClsAutoRun.DeleteSelectItem(livStartup.SelectedItems(0))
            W7MPCL.ListViewMoveToNext.DeleteMoveToNext(livStartup)
        Catch ex As Exception
            MessageBox.Show(ex.Message, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub livStartup_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles livStartup.ItemChecked
        If blnFilling Then Return
        ' The entry moves between its enabled and its disabled location; a Startup-folder file moves as it is.
        Try
            ' The target comes from the row's section and its new check state, and is created when
            ' absent. For example, unchecking a Registry\Current User\Run row gives that key's
            ' WINAPP_DISABLED_KEY subkey, and rechecking it gives the key itself.
            Dim location As String = MyClsAutoRun.GetKeyLocation(e.Item.SubItems(3).Text, e.Item.Checked, True)
            If Not location.StartsWith("HKEY_") Then
                location = Path.Combine(location, Path.GetFileName(CStr(e.Item.Tag)))
                File.Move(CStr(e.Item.Tag), location)
                e.Item.Tag = location
                Return
            End If
            ' Tag still names the old location, so the value is deleted there first and then
            ' written from the target column into the new key. The returned key becomes the Tag
            ' that the next toggle or delete uses.
            MyClsAutoRun.DeleteSelectItem(e.Item)
            e.Item.Tag = MyClsAutoRun.AddAutoItem(location, e.Item.Text, e.Item.SubItems(1).Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, appTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnXSecurity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXSecurity.Click
        Using form As New frmTweakStartup
            form.ShowDialog(Me)
        End Using
    End Sub
#End Region

#Region "Advanced"
    Private Sub GetAdvancedStartup()
        blnFilling = True
        advTreeStartup.Nodes.Clear()
        objAdvancedStartup = New AdvancedStartup(advTreeStartup)
        objAdvancedStartup.GetWinLogon(AddRootNode("Winlogon"))
        objAdvancedStartup.GetShellServiceObjectDelayLoad(AddRootNode("ShellServiceObjectDelayLoad"))
        objAdvancedStartup.GetShell(AddRootNode("Shell"))
        objAdvancedStartup.GetShellExecuteHooks(AddRootNode("ShellExecuteHooks"))
        objAdvancedStartup.GetInstalledComponents(AddRootNode("Installed Components"))
        objAdvancedStartup.GetAppInit_DLLs(AddRootNode("AppInit_DLLs"))
        objAdvancedStartup.GetRegistryOther(AddRootNode("Other"))
        advTreeStartup.ExpandAll()
        blnFilling = False
    End Sub

    Private Function AddRootNode(ByVal text As String) As Node
        Dim rootNode As New Node With {.Text = text}
        advTreeStartup.Nodes.Add(rootNode)
        Return rootNode
    End Function

    Private Sub advTreeStartup_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles advTreeStartup.AfterCheck
        Dim node As Node = TryCast(e.Node, Node)
        If blnFilling OrElse node Is Nothing OrElse node.Parent Is Nothing Then Return
        ' Cells: 1 hive, 2 key path, 3 value name, 4 value.
        Dim mainKey As RegistryKey = Nothing
        Dim subKey As String = ""
        OperateRegistry.KeyStringToMainRegKeyAndSubKeyString(node.Cells(1).Text, mainKey, subKey)
        Dim done As Boolean
        ' The AppInit_DLLs value is toggled through its data, a node tagged 32 moves one value,
        ' and any other node moves its whole key. Cell 2 becomes the path for the new state only
        ' when the move succeeds.
        If node.Cells(3).Text = "AppInit_DLLs" Then
            done = objAdvancedStartup.DisableOrEnableAppInit_DLLs(node.Checked, node.Cells(4).Text)
            If done Then node.Cells(2).Text = objAdvancedStartup.ConvertValueKeyPath(node.Checked, node.Cells(2).Text)
        ElseIf CStr(node.Tag) = "32" Then
            done = objAdvancedStartup.DisableOrEnableValueName(node.Checked, mainKey, node.Cells(2).Text, node.Cells(3).Text)
            If done Then node.Cells(2).Text = objAdvancedStartup.ConvertValueKeyPath(node.Checked, node.Cells(2).Text)
        Else
            done = objAdvancedStartup.DisableOrEnableKey(node.Checked, mainKey, node.Cells(2).Text)
            If done Then node.Cells(2).Text = objAdvancedStartup.ConvertKeyPath(node.Checked, node.Cells(2).Text)
        End If
        ' blnFilling keeps the restyling, or the flipping back of the check after a failed move,
        ' from running this handler again.
        blnFilling = True
        If done Then objAdvancedStartup.SetNodeElementStyle(node) Else node.Checked = Not node.Checked
        blnFilling = False
    End Sub

    Private Sub btnXRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXRestore.Click
        Dim node As Node = TryCast(advTreeStartup.SelectedNode, Node)
        ' Restore works only on a selected AppInit_DLLs child node; the whole tree is then
        ' rebuilt.
        If node Is Nothing OrElse node.Parent Is Nothing OrElse node.Cells(3).Text <> "AppInit_DLLs" Then Return
        objAdvancedStartup.RestoreOneValueFromAppInit_DLLs(node.Cells(4).Text)
        GetAdvancedStartup()
    End Sub
#End Region
End Class
