' Stand-in for DevComponents AdvTree, which no registry serves: a TreeView whose nodes carry cells,
' drawn as the node's text followed by its other cells.
Namespace DevComponents.AdvTree
    Public Class AdvTree
        Inherits TreeView

        Public Sub New()
            CheckBoxes = True
            FullRowSelect = True
            DrawMode = TreeViewDrawMode.OwnerDrawText
        End Sub

        Protected Overrides Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)
            Dim text As String = e.Node.Text
            Dim node As Node = TryCast(e.Node, Node)
            If node IsNot Nothing AndAlso node.Cells.Count > 1 Then
                text = String.Join("  |  ", node.Cells.Select(Function(cell) cell.Text))
            End If
            Dim color As Color = If(e.Node.ForeColor.IsEmpty, ForeColor, e.Node.ForeColor)
            If e.Node.IsSelected Then
                ' The selected node is drawn in the system's selection colours.
                e.Graphics.FillRectangle(SystemBrushes.Highlight, New Rectangle(e.Bounds.Location, TextRenderer.MeasureText(text, Font)))
                color = SystemColors.HighlightText
            End If
            TextRenderer.DrawText(e.Graphics, text, Font, e.Bounds.Location, color)
        End Sub
    End Class

    Public Class Cell
        Private cellText As String = ""
        Public Overridable Property Text As String
            Get
                Return cellText
            End Get
            Set(ByVal value As String)
                cellText = value
            End Set
        End Property
    End Class

    Public Class Cells
        Inherits List(Of Cell)
    End Class

    Public Class Node
        Inherits TreeNode
        Public Property CheckBoxVisible As Boolean
        Public Property Image As Image
        ''' <summary>Item 0 is the node's own cell, which shows the node's text.</summary>
        Public ReadOnly Property Cells As New Cells From {New NodeCell(Me)}

        Private Class NodeCell
            Inherits Cell
            Private ReadOnly owner As Node
            Public Sub New(ByVal owner As Node)
                Me.owner = owner
            End Sub
            Public Overrides Property Text As String
                Get
                    Return owner.Text
                End Get
                Set(ByVal value As String)
                    owner.Text = value
                End Set
            End Property
        End Class
    End Class
End Namespace
