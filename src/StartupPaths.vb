''' <summary>
''' Holds, as shared read-only properties, the registry key paths and file-system folders where
''' Windows startup entries are kept, plus two text labels for the startup folders. Each property
''' returns a shared field that is computed once, when the type is first used. The relative key
''' paths are built from three base constants. The Node-prefixed values join a hive name to those
''' relative paths as plain text. Shared field initializers run in declaration order, so each
''' relative path field must stay declared above every Node field that reads it through its
''' property.
''' </summary>
Public Class StartupPaths
    ''' <summary>
    ''' Base for the Run-family keys; the NT constant below differs in letter case, which does not
    ''' matter for lookups because registry key names are case-insensitive.
    ''' </summary>
    Private Const REG_BASE_PATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion"
    Private Const REG_BASE_PATH_NT As String = "Software\Microsoft\Windows NT\CurrentVersion"
    ''' <summary>
    ''' On 64-bit Windows, 32-bit programs see this branch as their SOFTWARE key, so entries written
    ''' by 32-bit installers appear here rather than under the plain base path.
    ''' </summary>
    Private Const REG_WOW64_BASE_PATH As String = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion"
    ' _RunOnce_1.3.1 mise à jour pour 64 bits
    Private Shared _Run As String = String.Format("{0}\Run", REG_BASE_PATH)
    ''' <summary>
    ''' Returns the relative key without a hive, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", so
    ''' callers can open it under either HKEY_LOCAL_MACHINE or HKEY_CURRENT_USER.
    ''' </summary>
    Public Shared ReadOnly Property Run() As String
        Get
            Return _Run
        End Get
    End Property


    Private Shared _RunOnce As String = String.Format("{0}\RunOnce", REG_BASE_PATH)
    Public Shared ReadOnly Property RunOnce() As String
        Get
            Return _RunOnce
        End Get
    End Property


    Private Shared _RunOnceEx As String = String.Format("{0}\RunOnceEx", REG_BASE_PATH)
    Public Shared ReadOnly Property RunOnceEx() As String
        Get
            Return _RunOnceEx
        End Get
    End Property


    Private Shared _RunServices As String = String.Format("{0}\RunServices", REG_BASE_PATH)
    Public Shared ReadOnly Property RunServices() As String
        Get
            Return _RunServices
        End Get
    End Property

    ''' <summary>
    ''' Expands to "SOFTWARE\Microsoft\Windows\CurrentVersion\Policies\Explorer\Run", the Run list
    ''' kept under the Explorer policies branch.
    ''' </summary>
    Private Shared _PoliciesRun As String = String.Format("{0}\Policies\Explorer\Run", REG_BASE_PATH)
    Public Shared ReadOnly Property PoliciesRun() As String
        Get
            Return _PoliciesRun
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other relative paths, this one uses the Windows NT base and ends in the key
    ''' "Windows" itself, giving "Software\Microsoft\Windows NT\CurrentVersion\Windows".
    ''' </summary>
    Private Shared _WindowsRun As String = String.Format("{0}\Windows", REG_BASE_PATH_NT)
    Public Shared ReadOnly Property WindowsRun() As String
        Get
            Return _WindowsRun
        End Get
    End Property
    ' _RunOnce_1.3.1 Mise à jour des chemins WOW6432
    Private Shared _RunWow64 As String = String.Format("{0}\Run", REG_WOW64_BASE_PATH)
    ''' <summary>
    ''' Only the Run and RunOnce keys get a WOW64 form in this class.
    ''' </summary>
    Public Shared ReadOnly Property RunWow64() As String
        Get
            Return _RunWow64
        End Get
    End Property

    Private Shared _RunOnceWow64 As String = String.Format("{0}\RunOnce", REG_WOW64_BASE_PATH)
    Public Shared ReadOnly Property RunOnceWow64() As String
        Get
            Return _RunOnceWow64
        End Get
    End Property


    ''' <summary>
    ''' Joins the hive name as text, giving
    ''' "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run". This form fits
    ''' Registry.GetValue, but the hive prefix must be removed before passing it to
    ''' RegistryKey.OpenSubKey. It reads Run, so _Run must already be set: if this field moved above
    ''' _Run, the property would return Nothing and the value would be just "HKEY_LOCAL_MACHINE\".
    ''' </summary>
    Private Shared _NodeRegistryAllUsersRun As String = "HKEY_LOCAL_MACHINE\" & Run
    Public Shared ReadOnly Property NodeRegistryAllUsersRun() As String
        Get
            Return _NodeRegistryAllUsersRun
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserRun As String = "HKEY_CURRENT_USER\" & Run
    Public Shared ReadOnly Property NodeRegistryCurrentUserRun() As String
        Get
            Return _NodeRegistryCurrentUserRun
        End Get
    End Property

    Private Shared _NodeRegistryAllUsersRunOnce As String = "HKEY_LOCAL_MACHINE\" & RunOnce
    Public Shared ReadOnly Property NodeRegistryAllUsersRunOnce() As String
        Get
            Return _NodeRegistryAllUsersRunOnce
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserRunOnce As String = "HKEY_CURRENT_USER\" & RunOnce
    Public Shared ReadOnly Property NodeRegistryCurrentUserRunOnce() As String
        Get
            Return _NodeRegistryCurrentUserRunOnce
        End Get
    End Property

    Private Shared _NodeRegistryAllUsersOtherRunOnceEx As String = "HKEY_LOCAL_MACHINE\" & RunOnceEx
    Public Shared ReadOnly Property NodeRegistryAllUsersOtherRunOnceEx() As String
        Get
            Return _NodeRegistryAllUsersOtherRunOnceEx
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserOtherRunOnceEx As String = "HKEY_CURRENT_USER\" & RunOnceEx
    Public Shared ReadOnly Property NodeRegistryCurrentUserOtherRunOnceEx() As String
        Get
            Return _NodeRegistryCurrentUserOtherRunOnceEx
        End Get
    End Property

    Private Shared _NodeRegistryAllUsersOtherRunServices As String = "HKEY_LOCAL_MACHINE\" & RunServices
    Public Shared ReadOnly Property NodeRegistryAllUsersOtherRunServices() As String
        Get
            Return _NodeRegistryAllUsersOtherRunServices
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserOtherRunServices As String = "HKEY_CURRENT_USER\" & RunServices
    Public Shared ReadOnly Property NodeRegistryCurrentUserOtherRunServices() As String
        Get
            Return _NodeRegistryCurrentUserOtherRunServices
        End Get
    End Property

    ''' <summary>
    ''' Despite the OtherRun name, this combines the hive with PoliciesRun, not with Run.
    ''' </summary>
    Private Shared _NodeRegistryAllUsersOtherRun As String = "HKEY_LOCAL_MACHINE\" & PoliciesRun
    Public Shared ReadOnly Property NodeRegistryAllUsersOtherRun() As String
        Get
            Return _NodeRegistryAllUsersOtherRun
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserOtherRun As String = "HKEY_CURRENT_USER\" & PoliciesRun
    Public Shared ReadOnly Property NodeRegistryCurrentUserOtherRun() As String
        Get
            Return _NodeRegistryCurrentUserOtherRun
        End Get
    End Property

    ''' <summary>
    ''' Combines the hive with the Windows NT "...\Windows" key, not a Run key.
    ''' </summary>
    Private Shared _NodeRegistryAllUsersOtherWindows As String = "HKEY_LOCAL_MACHINE\" & WindowsRun
    Public Shared ReadOnly Property NodeRegistryAllUsersOtherWindows() As String
        Get
            Return _NodeRegistryAllUsersOtherWindows
        End Get
    End Property

    Private Shared _NodeRegistryCurrentUserOtherWindows As String = "HKEY_CURRENT_USER\" & WindowsRun
    Public Shared ReadOnly Property NodeRegistryCurrentUserOtherWindows() As String
        Get
            Return _NodeRegistryCurrentUserOtherWindows
        End Get
    End Property

    ''' <summary>
    ''' The WOW64 paths have only HKEY_LOCAL_MACHINE forms; this class defines no current-user
    ''' counterpart for them.
    ''' </summary>
    Private Shared _NodeRegistryAllUsersRunWow64 As String = "HKEY_LOCAL_MACHINE\" & RunWow64 ' _RunOnce_1.3.1 Mise à jour des chemins WOW6432
    Public Shared ReadOnly Property NodeRegistryAllUsersRunWow64() As String
        Get
            Return _NodeRegistryAllUsersRunWow64
        End Get
    End Property

    Private Shared _NodeRegistryAllUsersRunOnceWow64 As String = "HKEY_LOCAL_MACHINE\" & RunOnceWow64 ' _RunOnce_1.3.1 Mise à jour des chemins WOW6432
    Public Shared ReadOnly Property NodeRegistryAllUsersRunOnceWow64() As String
        Get
            Return _NodeRegistryAllUsersRunOnceWow64
        End Get
    End Property

    ''' <summary>
    ''' The two Node values for folders are fixed labels, not paths, so they stay the same on every
    ''' machine while the real folder paths are resolved below.
    ''' </summary>
    Private Shared _NodeStartupFolderAllUsers As String = "ALL USERS STARTUP FOLDER"
    Public Shared ReadOnly Property NodeStartupFolderAllUsers() As String
        Get
            Return _NodeStartupFolderAllUsers
        End Get
    End Property

    Private Shared _NodeStartupFolderCurrentUser As String = "CURRENT USER STARTUP FOLDER"
    Public Shared ReadOnly Property NodeStartupFolderCurrentUser() As String
        Get
            Return _NodeStartupFolderCurrentUser
        End Get
    End Property

    ''' <summary>
    ''' Resolved once, at type initialization, from the common application data folder. For example,
    ''' "C:\ProgramData" gives "C:\ProgramData\Microsoft\Windows\Start Menu\Programs\Startup". Later
    ''' environment changes are not picked up.
    ''' </summary>
    Private Shared _AllUsersStartupFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Microsoft\Windows\Start Menu\Programs\Startup")
    Public Shared ReadOnly Property AllUsersStartupFolder() As String
        Get
            Return _AllUsersStartupFolder
        End Get
    End Property

    ''' <summary>
    ''' Sits beside the all-users Startup folder, under the same Programs parent, with the name
    ''' "StartupDisabled".
    ''' </summary>
    Private Shared _AllUsersDisableStartupFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Microsoft\Windows\Start Menu\Programs\StartupDisabled")
    Public Shared ReadOnly Property AllUsersDisableStartupFolder() As String
        Get
            Return _AllUsersDisableStartupFolder
        End Get
    End Property

    ''' <summary>
    ''' Taken directly from the Startup special folder rather than combined by hand, unlike the
    ''' all-users path above.
    ''' </summary>
    Private Shared _CurrentUserStartupFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
    Public Shared ReadOnly Property CurrentUserStartupFolder() As String
        Get
            Return _CurrentUserStartupFolder
        End Get
    End Property

    ''' <summary>
    ''' Placed under the current user's Start Menu root, not beside the Startup folder inside
    ''' Programs. It is spelled "Startup (Disabled)", so its layout differs from the all-users
    ''' disabled folder.
    ''' </summary>
    Private Shared _CurrentUserDisableStartupFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.StartMenu), "Startup (Disabled)")
    Public Shared ReadOnly Property CurrentUserDisableStartupFolder() As String
        Get
            Return _CurrentUserDisableStartupFolder
        End Get
    End Property

End Class
