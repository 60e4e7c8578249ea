' Scans Windows startup-related registry values and startup files, adds one row per entry to a
' ListView and group passed in by the caller, and repairs or removes entries the user selects.
' Most scan methods read a value and pass it to a private writer. The writer compares it with a
' built-in default, picks a status and an action label, and sets the row's Tag.
' GetShellExecuteHooks builds its rows itself instead. On the repair side, FixRegistryItem
' switches on a Tag string, while the Delete and Restore methods read the name from the text of
' the first selected row. Every writer overwrites the shared fields arrItem, objLVI and strTip for
' each row it adds.
Imports Microsoft.Win32
Imports System.IO

Module Module3

    Public Class AdvancedStartupList
        ''' <summary>
        ''' Holds the three cells of a row: the entry text, a status label (正常 normal, 已改动 changed,
        ''' 未知 unknown, 增加 added) and an action label (恢复默认 restore default, 删除 delete, 查看 view, or
        ''' empty). Each writer sets all three before it builds the item.
        ''' </summary>
        Dim arrItem(2) As String
        Dim objLVI As ListViewItem
        Dim ValueName As String
        Dim CurrentValue As String
        Dim DefaultValue As String
        Dim strTip As String
        ''' <summary>
        ''' Reads three values under the HKLM Winlogon key and lists each one against its stock
        ''' value. Each read sits in its own Try, so a missing key or a failed read skips only that
        ''' row. A missing value falls back to "", which differs from every default here and so
        ''' shows as changed.
        ''' </summary>
        Sub WinLogon(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)


            Try
                ValueName = "Shell"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon").GetValue(ValueName, "").ToString
                DefaultValue = "Explorer.exe"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "Shell")
            Catch ex As Exception

            End Try
            Try
                ValueName = "UserInit"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon").GetValue(ValueName, "").ToString
                DefaultValue = Environment.SystemDirectory & "\userinit.exe,"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "UserInit")
            Catch ex As Exception

            End Try
            Try
                ValueName = "VmApplet"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon").GetValue(ValueName, "").ToString
                DefaultValue = "rundll32 shell32,Control_RunDLL " & Chr(34) & "sysdm.cpl" & Chr(34)
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "VmApplet")
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Lists every value under ShellServiceObjectDelayLoad. One Try wraps the whole loop, so an
        ''' exception on any value ends the listing. If the key is missing, OpenSubKey returns
        ''' Nothing, GetValueNames throws, and no rows are added.
        ''' </summary>
        Sub ShellServiceObjectDelayLoad(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)
            Try
                Dim objRegKey As RegistryKey
                objRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\ShellServiceObjectDelayLoad")
                For Each Value In objRegKey.GetValueNames
                    ValueName = Value
                    CurrentValue = objRegKey.GetValue(Value, "")
                    DefaultValue = GetDefaultValue(Value)
                    WriteShellServiceObjectDelayLoad(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue)
                Next
                objRegKey.Close()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Maps the four known value names to fixed class ID strings and returns "" for any other
        ''' name. The name is lowercased first, so the match ignores case.
        ''' ShellServiceObjectDelayLoadIsSystem accepts exactly these four names, so the two lists
        ''' must change together.
        ''' </summary>
        Private Function GetDefaultValue(ByVal ValueName As String) As String
            Dim lowValueName As String = ValueName.ToLower
            Select Case lowValueName
                Case "webcheck"
                    Return "{E6FB5E20-DE35-11CF-9C87-00AA005127ED}"
                Case "postbootreminder"
                    Return "{7849596a-48ea-486e-8937-a2a3009f31a9}"
                Case "cdburn"
                    Return "{fbeb8a05-beee-4442-804e-409d6c4515e9}"
                Case "systray"
                    Return "{35CEC8A3-2BE6-11D2-8773-92E220524153}"
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Picks the status in three steps. A case-insensitive match with the default is normal.
        ''' Otherwise a built-in name is changed and offered restore, and any other name is unknown
        ''' and offered delete. For example, a value named Foo has a default of "", so any non-empty
        ''' data for it gives 未知/删除.
        ''' </summary>
        Private Sub WriteShellServiceObjectDelayLoad(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup, ByVal ValueName As String, ByVal CurrentValue As String, ByVal DefaultValue As String)
            Try


                arrItem(0) = ValueName & " = " & CurrentValue
                If CurrentValue.ToLower = DefaultValue.ToLower Then
                    arrItem(1) = "正常"
                    arrItem(2) = ""
                Else
                    If ShellServiceObjectDelayLoadIsSystem(ValueName) Then
                        arrItem(1) = "已改动"
                        arrItem(2) = "恢复默认"
                    Else
                        arrItem(1) = "未知"
                        arrItem(2) = "删除"
                    End If
                End If
                strTip = "系统默认值： " & DefaultValue
                objLVI = New ListViewItem(arrItem, ListViewGroupName)
                ' Unlike WriteListView, this writer colours both changed and unknown rows red.
                If arrItem(1) <> "正常" Then
                    objLVI.ForeColor = Color.Red
                End If
                objLVI.ToolTipText = strTip
                ' This fixed tag matches no case in FixRegistryItem; rows with it belong to the
                ' Delete and Restore methods below.
                objLVI.Tag = "ShellServiceObjectDelayLoad"
                ListViewName.Items.Add(objLVI)
            Catch ex As Exception

            End Try

        End Sub
        Private Function ShellServiceObjectDelayLoadIsSystem(ByVal ValueName As String) As Boolean
            Select Case ValueName.ToLower
                Case "webcheck", "postbootreminder", "cdburn", "systray"
                    Return True
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Deletes the value named in the first selected row. Row text has the form "Name = Data",
        ''' so splitting on "=" and trimming piece 0 recovers the name; for example "WebCheck =
        ''' {...}" gives "WebCheck". With no selection, SelectedItems(0) throws and the Catch
        ''' absorbs it, as it does a missing key or a failed write.
        ''' </summary>
        Sub DeleteShellServiceObjectDelayLoad(ByVal ListViewName As ListView)
            Try
                Dim objRegKey As RegistryKey
                objRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\ShellServiceObjectDelayLoad", True)
                objRegKey.DeleteValue(Trim(ListViewName.SelectedItems(0).Text.Split("=")(0)))
                objRegKey.Close()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Writes GetDefaultValue's result back under the parsed name. For a name outside the four
        ''' built-ins that result is "", so the value is set to an empty string rather than removed.
        ''' </summary>
        Sub RestoreShellServiceObjectDelayLoad(ByVal ListViewName As ListView)
            Try
                Dim objRegKey As RegistryKey
                objRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\ShellServiceObjectDelayLoad", True)
                Dim ValueName As String = Trim(ListViewName.SelectedItems(0).Text.Split("=")(0))
                objRegKey.SetValue(ValueName, GetDefaultValue(ValueName))
                objRegKey.Close()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Follows the same per-value pattern as WinLogon, for the two command lines under the WOW
        ''' control key. Both defaults are built from Environment.SystemDirectory, so they follow
        ''' the running system's path.
        ''' </summary>
        Sub WOWCompatibility(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)
            Try
                ValueName = "cmdline"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\WOW").GetValue(ValueName, "").ToString
                DefaultValue = Environment.SystemDirectory & "\ntvdm.exe -o"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "cmdline")
            Catch ex As Exception

            End Try
            Try
                ValueName = "wowcmdline"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\WOW").GetValue(ValueName, "").ToString
                ' With C:\Windows\system32 as the system directory, this becomes
                ' "C:\Windows\system32\ntvdm.exe -a C:\Windows\system32\krnl386".
                DefaultValue = Environment.SystemDirectory & "\ntvdm.exe -a " & Environment.SystemDirectory & "\krnl386"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "wowcmdline")
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Checks four unrelated values: the screensaver under HKCU and three values under HKLM.
        ''' Each one is isolated in its own Try.
        ''' </summary>
        Sub RegistryOther(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)
            Try
                ValueName = "SCRNSAVE.EXE"
                CurrentValue = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop").GetValue(ValueName, "").ToString
                DefaultValue = Environment.SystemDirectory & "\logon.scr"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "SCRNSAVE.EXE")
            Catch ex As Exception

            End Try
            Try
                ValueName = "AppInit_DLLs"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows").GetValue(ValueName, "").ToString
                ' Because the default is empty, only an empty or missing AppInit_DLLs counts as
                ' normal; any listed DLL shows as changed.
                DefaultValue = ""
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "AppInit_DLLs")
            Catch ex As Exception

            End Try
            Try
                ValueName = "AlternateShell"
                CurrentValue = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\SafeBoot").GetValue(ValueName, "").ToString
                DefaultValue = "cmd.exe"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "AlternateShell")
            Catch ex As Exception

            End Try
            Try
                ValueName = "BootExecute"
                ' BootExecute is a multi-string, read as a string array. If the value is absent,
                ' the "" fallback is a String rather than an array, so this assignment throws and
                ' the Catch skips the row.
                Dim arrTemp() As String = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Control\Session Manager").GetValue(ValueName, "")
                CurrentValue = ""
                ' Joins the entries with "; " for display. For example, {"autocheck autochk *",
                ' "extra"} gives "autocheck autochk *; extra", which differs from the single-entry
                ' default and shows as changed.
                For i As Int16 = 0 To arrTemp.Length - 1
                    If i = 0 Then
                        CurrentValue = arrTemp(i)
                    Else
                        CurrentValue = CurrentValue & "; " & arrTemp(i)
                    End If
                Next i
                DefaultValue = "autocheck autochk *"
                WriteListView(ListViewName, ListViewGroupName, ValueName, CurrentValue, DefaultValue, "BootExecute")
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Two-state writer for single fixed values: a case-insensitive match is normal with no
        ''' action, and anything else is changed with restore default. Callers pass the value name
        ''' as Tag, which is the string FixRegistryItem switches on. The tooltip shows the stock
        ''' value.
        ''' </summary>
        Private Sub WriteListView(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup, _
                                               ByVal ValueName As String, ByVal CurrentValue As String, ByVal DefaultValue As String, ByVal Tag As String)
            arrItem(0) = ValueName & " = " & CurrentValue
            If CurrentValue.ToLower = DefaultValue.ToLower Then
                arrItem(1) = "正常"
                arrItem(2) = ""
            Else
                arrItem(1) = "已改动"
                arrItem(2) = "恢复默认"
            End If
            strTip = "系统默认值： " & DefaultValue
            objLVI = New ListViewItem(arrItem, ListViewGroupName)
            If arrItem(1) = "已改动" Then
                objLVI.ForeColor = Color.Red '只有已改动的才显示为红色
            End If
            objLVI.ToolTipText = strTip
            objLVI.Tag = Tag
            ListViewName.Items.Add(objLVI)
        End Sub
        ''' <summary>
        ''' Writes back the stock value for the given tag. CreateSubKey opens the key for writing
        ''' and creates it if absent. These defaults repeat the ones in the scan methods, so both
        ''' places must change together. A tag that matches no case writes nothing but still shows
        ''' the completion message, and any exception is shown as its message instead.
        ''' </summary>
        Public Sub FixRegistryItem(ByVal Tag As String)
            Try
                Select Case Tag
                    Case "Shell"
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon")
                            .SetValue(Tag, "Explorer.exe")
                        End With
                    Case "UserInit"
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon")
                            .SetValue(Tag, Environment.SystemDirectory & "\userinit.exe,")
                        End With
                    Case "VmApplet"
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon")
                            .SetValue(Tag, "rundll32 shell32,Control_RunDLL " & Chr(34) & "sysdm.cpl" & Chr(34))
                        End With
                    Case "cmdline"
                        With Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\WOW")
                            .SetValue(Tag, Environment.SystemDirectory & "\ntvdm.exe -o")
                        End With
                    Case "wowcmdline"
                        With Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\WOW")
                            .SetValue(Tag, Environment.SystemDirectory & "\ntvdm.exe -a " & Environment.SystemDirectory & "\krnl386")
                        End With
                    Case "SCRNSAVE.EXE"
                        With Registry.CurrentUser.CreateSubKey("Control Panel\Desktop")
                            .SetValue(Tag, Environment.SystemDirectory & "\logon.scr")
                        End With
                    Case "AppInit_DLLs"
                        With Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\Windows")
                            .SetValue(Tag, "")
                        End With
                    Case "AlternateShell"
                        With Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\SafeBoot")
                            .SetValue(Tag, "cmd.exe")
                        End With
                    Case "BootExecute"
                        Dim sz(0) As String
                        sz(0) = "autocheck autochk *"
                        With Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\Session Manager")
                            ' Written as a one-element MultiString, the type BootExecute is read
                            ' back as by RegistryOther.
                            .SetValue(Tag, sz, RegistryValueKind.MultiString)
                        End With
                End Select
                MessageBox.Show("修理完成！", "完成", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Adds a row for each of four legacy startup files that exists. Directory.GetParent of the
        ''' system directory gives its parent folder; for example, C:\Windows\system32 yields
        ''' C:\Windows.
        ''' </summary>
        Sub GetBatch(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)
            WriteBatch(ListViewName, ListViewGroupName, "c:\Autoexec.bat", "批处理")
            WriteBatch(ListViewName, ListViewGroupName, Directory.GetParent(Environment.SystemDirectory).ToString & "\Winstart.bat", "批处理")
            WriteBatch(ListViewName, ListViewGroupName, Environment.SystemDirectory & "\AUTOEXEC.NT", "批处理")
            WriteBatch(ListViewName, ListViewGroupName, Environment.SystemDirectory & "\Config.nt", "批处理")
        End Sub
        Sub GetINI(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)
            WriteBatch(ListViewName, ListViewGroupName, Directory.GetParent(Environment.SystemDirectory).ToString & "\Wininit.ini", "INI")
        End Sub
        ''' <summary>
        ''' Lists only existing files, with status always unknown and action view, because file
        ''' contents are not inspected here. A missing file adds nothing, since File.Exists returns
        ''' False instead of throwing.
        ''' </summary>
        Private Sub WriteBatch(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup, ByVal FileName As String, ByVal Tag As String)
            If File.Exists(FileName) Then
                arrItem(0) = FileName
                arrItem(1) = "未知"
                arrItem(2) = "查看"

                objLVI = New ListViewItem(arrItem, ListViewGroupName)
                objLVI.ToolTipText = FileName
                objLVI.Tag = Tag
                ListViewName.Items.Add(objLVI)
            End If
        End Sub
        ''' <summary>
        ''' Lists each value name under ShellExecuteHooks. The one fixed class ID is treated as
        ''' normal, and every other name is marked added, in red, with delete offered. The tooltip
        ''' resolves each class ID to its in-process server file. Any exception ends the listing
        ''' through the single Catch.
        ''' </summary>
        Sub GetShellExecuteHooks(ByVal ListViewName As ListView, ByVal ListViewGroupName As ListViewGroup)

            Dim myClassID() As String
            Try
                myClassID = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellExecuteHooks").GetValueNames
                For Each Value In myClassID
                    arrItem(0) = Value
                    arrItem(1) = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellExecuteHooks").GetValue(Value, "")
                    ' Both sides are lowercased, so letter case in the stored class ID does not
                    ' affect the match.
                    If arrItem(0).ToLower = "{AEB6717E-7E19-11d0-97EE-00C04FD91972}".ToLower Then
                        arrItem(1) = "正常"
                        arrItem(2) = ""
                    Else
                        arrItem(1) = "增加"
                        arrItem(2) = "删除"
                    End If
                    objLVI = New ListViewItem(arrItem, ListViewGroupName)
                    If arrItem(1) = "增加" Then
                        objLVI.ForeColor = Color.Red
                    End If
                    objLVI.ToolTipText = "执行文件：" & FromClassGetFilePath(arrItem(0))
                    objLVI.Tag = "ShellExecuteHooks"
                    ListViewName.Items.Add(objLVI)
                Next

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Opens HKCR\CLSID\&lt;id&gt;\InProcServer32 and returns its unnamed default value; the
        ''' Using block closes the key after the read. A missing key, a missing default value or any
        ''' error all give "".
        ''' </summary>
        Private Function FromClassGetFilePath(ByVal ClassID As String) As String
            Dim objRegKey As RegistryKey
            Try
                objRegKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & ClassID & "\InProcServer32")
                If objRegKey Is Nothing Then
                    Return ""
                Else
                    Using objRegKey
                        Return objRegKey.GetValue("", "")
                    End Using
                End If
            Catch ex As Exception

            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Hook rows show the bare value name with no " = " part, so the whole row text is used as
        ''' the name to delete.
        ''' </summary>
        Sub DeleteShellExecuteHooks(ByVal ListViewName As ListView)
            Try
                Dim objRegKey As RegistryKey
                objRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\ShellExecuteHooks", True)
                objRegKey.DeleteValue(ListViewName.SelectedItems(0).Text)
                objRegKey.Close()
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Module
