Imports Microsoft.Win32
Imports W10MPCL

''' <summary>
''' Reads and writes the entries of the startup list: registry values and startup-folder shortcuts.
''' A disabled entry is held in its key's WINAPP_DISABLED_KEY subkey, or in the disabled twin of
''' its startup folder.
''' </summary>
Public Class MyClsAutoRun
    Public Const DisabledKeyName As String = "WINAPP_DISABLED_KEY"

    ''' <summary>The sections that frmAdd offers, with the location each stands for.</summary>
    Public Shared ReadOnly SectionLocations As New Dictionary(Of String, String) From {
        {"Registry\All Users\Run", StartupPaths.NodeRegistryAllUsersRun},
        {"Registry\All Users\RunOnce", StartupPaths.NodeRegistryAllUsersRunOnce},
        {"Registry\Current User\Run", StartupPaths.NodeRegistryCurrentUserRun},
        {"Registry\Current User\RunOnce", StartupPaths.NodeRegistryCurrentUserRunOnce},
        {"Registry\All Users\Run-Wow64", StartupPaths.NodeRegistryAllUsersRunWow64},
        {"Registry\All Users\RunOnce-Wow64", StartupPaths.NodeRegistryAllUsersRunOnceWow64},
        {"Startup folder\All Users", StartupPaths.AllUsersStartupFolder},
        {"Startup folder\Current User", StartupPaths.CurrentUserStartupFolder}}

    ''' <summary>
    ''' The key ("HKEY_...") or folder that a section's entries are kept in, enabled or disabled. A
    ''' section that is no known name is a key path already. With create, it is made when absent.
    ''' </summary>
    Public Function GetKeyLocation(ByVal section As String, ByVal enabled As Boolean, ByVal create As Boolean) As String
        Dim location As String = section
        If SectionLocations.ContainsKey(section) Then location = SectionLocations(section)
        If location.StartsWith("HKEY_") Then
            If Not enabled Then location &= "\" & DisabledKeyName
            If create Then
                Dim mainKey As RegistryKey = Nothing
                Dim subKey As String = ""
                OperateRegistry.KeyStringToMainRegKeyAndSubKeyString(location, mainKey, subKey)
                mainKey.CreateSubKey(subKey).Close()
            End If
        Else
            If Not enabled Then
                location = If(location = StartupPaths.AllUsersStartupFolder, StartupPaths.AllUsersDisableStartupFolder,
                              StartupPaths.CurrentUserDisableStartupFolder)
            End If
            If create Then Directory.CreateDirectory(location)
        End If
        Return location
    End Function

    ''' <summary>
    ''' Writes the value name = target into a key, or the shortcut name.lnk to target into a folder,
    ''' and returns where the entry now is: the key, or the shortcut's path.
    ''' </summary>
    Public Function AddAutoItem(ByVal location As String, ByVal name As String, ByVal target As String) As String
        If location.StartsWith("HKEY_") Then
            Registry.SetValue(location, name, target)
            Return location
        End If
        Dim shortcutPath As String = Path.Combine(location, name & ".lnk")
        Dim commandLine As String = Environment.ExpandEnvironmentVariables(target).Trim()
        Dim imagePath As String = ParseFilePath.GetFileImagePathFromCommandLine(commandLine)
        Dim shortcut As Object = CreateObject("WScript.Shell").CreateShortcut(shortcutPath)
        shortcut.TargetPath = imagePath
        ' What follows the executable's path, and its closing quote, is the shortcut's arguments.
        shortcut.Arguments = commandLine.Substring(commandLine.IndexOf(imagePath) + imagePath.Length).TrimStart(""""c).Trim()
        shortcut.Save()
        Return shortcutPath
    End Function

    ''' <summary>
    ''' Removes the entry that a livStartup row shows: its Tag is the key that holds the value
    ''' named in its first column, or the path of its file.
    ''' </summary>
    Public Sub DeleteSelectItem(ByVal item As ListViewItem)
        Dim location As String = CStr(item.Tag)
        If Not location.StartsWith("HKEY_") Then
            File.Delete(location)
            Return
        End If
        Dim mainKey As RegistryKey = Nothing
        Dim subKey As String = ""
        OperateRegistry.KeyStringToMainRegKeyAndSubKeyString(location, mainKey, subKey)
        Using key As RegistryKey = mainKey.OpenSubKey(subKey, True)
            key.DeleteValue(item.Text, False)
        End Using
    End Sub
End Class
