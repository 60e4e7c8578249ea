' Stand-in for the maker's LockSystem.exe, which can't be had: a window that says so.
Module LockSystem
    <STAThread()>
    Sub Main()
        Dim form As New Form With {.Text = "LockSystem", .Width = 420, .Height = 120}
        form.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter,
                                          .Text = "Stand-in for LockSystem.exe, which can't be had here."})
        Application.Run(form)
    End Sub
End Module
