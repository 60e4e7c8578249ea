''' <summary>
''' Declares a public class that defines no members or behaviour of its own.
''' </summary>
Public Class frmInit

End Class
