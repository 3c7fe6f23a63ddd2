Partial Class VisualTag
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

    Friend WithEvents vrxMain As blueGuerilla.VisualReflexive

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.vrxMain = New blueGuerilla.VisualReflexive
        Me.SuspendLayout()
        '
        'vrxMain
        '
        Me.vrxMain.BackColor = System.Drawing.SystemColors.Control
        Me.vrxMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.vrxMain.DockPadding.Top = 8
        Me.vrxMain.Location = New System.Drawing.Point(0, 0)
        Me.vrxMain.Name = "vrxMain"
        Me.vrxMain.Size = New System.Drawing.Size(256, 96)
        Me.vrxMain.TabIndex = 0
        '
        'VisualTag
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.vrxMain)
        Me.Name = "VisualTag"
        Me.Size = New System.Drawing.Size(256, 80)
        Me.ResumeLayout(False)

    End Sub

End Class
