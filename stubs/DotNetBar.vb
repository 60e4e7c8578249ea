' Stand-in for DevComponents DotNetBar, which no registry serves: a plain panel and button with the
' style members that the forms set, drawn as ordinary Windows Forms controls.
Namespace DevComponents.DotNetBar
    Public Enum eColorSchemePart
        PanelBackground
        PanelBackground2
        PanelBorder
        PanelText
    End Enum

    Public Enum eBorderType
        None
        SingleLine
    End Enum

    Public Enum eButtonColor
        BlueOrb
        BlueWithBackground
    End Enum

    Public Enum eDotNetBarStyle
        StyleManagerControlled
    End Enum

    Public Class ColorEx
        Public Property ColorSchemePart As eColorSchemePart
    End Class

    Public Class ItemStyle
        Public Property Alignment As StringAlignment
        Public Property BackColor1 As New ColorEx
        Public Property BackColor2 As New ColorEx
        Public Property Border As eBorderType
        Public Property BorderColor As New ColorEx
        Public Property ForeColor As New ColorEx
        Public Property GradientAngle As Integer
    End Class

    Public Class PanelEx
        Inherits Panel
        Public Property AntiAlias As Boolean
        Public Property Style As New ItemStyle

        ''' <summary>
        ''' Only Style's Border and Alignment take effect here. Its colours, GradientAngle and
        ''' AntiAlias are ignored, whereas DotNetBar's PanelEx paints with them.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Style.Border = eBorderType.SingleLine Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            Using format As New StringFormat With {.Alignment = Style.Alignment, .LineAlignment = StringAlignment.Center}
                e.Graphics.DrawString(Text, Font, SystemBrushes.ControlText, ClientRectangle, format)
            End Using
        End Sub
    End Class

    Public Class ButtonX
        Inherits Button
        Public Property ColorTable As eButtonColor
        Public Property Style As eDotNetBarStyle
    End Class
End Namespace
