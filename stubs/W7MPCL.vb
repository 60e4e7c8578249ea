' Stand-in for the maker's W7MPCL library, which can't be had: the members this program calls,
' written from their callers and doing their work with the framework and the registry.
Imports System.Text.RegularExpressions

Namespace W7MPCL
    Public Class Detect_x86orx64
        Public Shared Function Detect_x86x64() As String
            Return If(Environment.Is64BitOperatingSystem, "x64", "x86")
        End Function
    End Class

    Public Class ParseFilePath
        ''' <summary>
        ''' The executable's path out of a command line: the quoted part of a quoted one; of an
        ''' unquoted one, the shortest part before a space that names a file, else the part up to
        ''' ".exe", else the first word. Environment variables are expanded first.
        ''' </summary>
        Public Shared Function GetFileImagePathFromCommandLine(ByVal commandLine As String) As String
            Dim line As String = Environment.ExpandEnvironmentVariables(commandLine).Trim()
            If line.StartsWith("""") Then Return line.Substring(1).Split(""""c)(0)
            If File.Exists(line) Then Return line
            Dim space As Integer = line.IndexOf(" "c)
            Do While space > 0
                If File.Exists(line.Substring(0, space)) Then Return line.Substring(0, space)
                space = line.IndexOf(" "c, space + 1)
            Loop
            Dim exe As Match = Regex.Match(line, "^.*?\.exe\b", RegexOptions.IgnoreCase)
            If exe.Success Then Return exe.Value
            Return line.Split(" "c)(0)
        End Function
    End Class

    Public Class MyClsIcon
        Public Enum IconSize
            Small
            Large
        End Enum

        ''' <summary>The icon that the file shows, or that of defaultIconFile when the file is missing.</summary>
        Public Shared Function GetDefaultIcon(ByVal fileName As String, ByVal size As IconSize, ByVal defaultIconFile As String) As Icon
            If Not File.Exists(fileName) AndAlso defaultIconFile <> "" Then fileName = defaultIconFile
            Dim pixels As Integer = If(size = IconSize.Small, 16, 32)
            Return New Icon(Icon.ExtractAssociatedIcon(fileName), pixels, pixels)
        End Function
    End Class

    Public Class ListViewMoveToNext
        ''' <summary>Removes the selected row and selects the row that takes its place.</summary>
        Public Shared Sub DeleteMoveToNext(ByVal listView As ListView)
            If listView.SelectedItems.Count = 0 Then Return
            Dim index As Integer = listView.SelectedItems(0).Index
            listView.SelectedItems(0).Remove()
            If listView.Items.Count = 0 Then Return
            Dim nextItem As ListViewItem = listView.Items(Math.Min(index, listView.Items.Count - 1))
            nextItem.Selected = True
            nextItem.Focused = True
        End Sub
    End Class

    Public Class MyClsBlnREG_DWORD
        ''' <summary>The REG_DWORD value, 0 when it or its key is absent.</summary>
        Public Shared Function RegIsSeted(ByVal mainKey As RegistryKey, ByVal subKeyName As String, ByVal valueName As String) As Integer
            Using key As RegistryKey = mainKey.OpenSubKey(subKeyName)
                If key Is Nothing Then Return 0
                Return CInt(key.GetValue(valueName, 0))
            End Using
        End Function

        Public Shared Sub SetRegValue(ByVal mainKey As RegistryKey, ByVal subKeyName As String, ByVal valueName As String, ByVal value As Integer)
            Using key As RegistryKey = mainKey.CreateSubKey(subKeyName)
                key.SetValue(valueName, value, RegistryValueKind.DWord)
            End Using
        End Sub
    End Class
End Namespace
