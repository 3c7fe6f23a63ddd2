' Stand-in for the commercial toolbar library TD.SandBar, which no registry serves: only the types
' and members that the Designer files use, on plain Windows Forms controls.
Namespace TD.SandBar

    Public Enum ToolBarLayout
        Horizontal
    End Enum

    Public Enum ToolBarOverflow
        None
    End Enum

    Public Class ToolBarItemEventArgs
        Inherits EventArgs
    End Class

    Public Class FlatComboBox
        Inherits ComboBox
    End Class

    Public Class ContainerBarClientPanel
        Inherits Panel
    End Class

    ''' <summary>
    ''' Shows its Text as a caption above its ClientPanel, which fills the rest. Double-clicking the
    ''' caption raises DoubleClick, as on any control; the designer's toolbar settings are only kept.
    ''' </summary>
    Public Class ContainerBar
        Inherits Panel

        Public Event ButtonClick(ByVal sender As Object, ByVal e As ToolBarItemEventArgs)

        Public Property AddRemoveButtonsVisible As Boolean
        Public Property Closable As Boolean
        Public Property DrawActionsButton As Boolean
        Public Property FlipLastItem As Boolean
        Public Property Flow As ToolBarLayout
        Public Property Guid As Guid
        Public Property Movable As Boolean
        Public Property Overflow As ToolBarOverflow
        Public Property Resizable As Boolean
        Public Property Stretch As Boolean
        Public Property Tearable As Boolean
        Public Property ClientPanel As ContainerBarClientPanel

        Public Sub New()
            Padding = New Padding(2, 27, 2, 2)
            BorderStyle = BorderStyle.FixedSingle
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is ContainerBarClientPanel Then
                ClientPanel = DirectCast(e.Control, ContainerBarClientPanel)
                ClientPanel.Dock = DockStyle.Fill
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using Caption As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, Text, Caption, New Rectangle(4, 0, Width - 8, Padding.Top), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            End Using
        End Sub

    End Class

End Namespace
