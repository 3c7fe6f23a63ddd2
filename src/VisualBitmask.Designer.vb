Partial Class VisualBitmask
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpBitmask As System.Windows.Forms.GroupBox
    Friend WithEvents tipDescriptions As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.grpBitmask = New System.Windows.Forms.GroupBox
        Me.tipDescriptions = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'grpBitmask
        '
        Me.grpBitmask.BackColor = System.Drawing.SystemColors.Control
        Me.grpBitmask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBitmask.Location = New System.Drawing.Point(0, 8)
        Me.grpBitmask.Name = "grpBitmask"
        Me.grpBitmask.Size = New System.Drawing.Size(512, 40)
        Me.grpBitmask.TabIndex = 0
        Me.grpBitmask.TabStop = False
        Me.grpBitmask.Text = "Text should go here..."
        '
        'VisualBitmask
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.grpBitmask)
        Me.DockPadding.Bottom = 8
        Me.DockPadding.Top = 8
        Me.Name = "VisualBitmask"
        Me.Size = New System.Drawing.Size(512, 56)
        Me.ResumeLayout(False)

    End Sub

End Class
