Partial Class VisualReference
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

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

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tipDescriptions As System.Windows.Forms.ToolTip
    Friend WithEvents cmbReference As TD.SandBar.FlatComboBox
    Friend WithEvents cmbAux As TD.SandBar.FlatComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tipDescriptions = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbReference = New TD.SandBar.FlatComboBox()
        Me.cmbAux = New TD.SandBar.FlatComboBox()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(296, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(208, 21)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Name Goes Here!!"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbReference
        '
        Me.cmbReference.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.cmbReference.Location = New System.Drawing.Point(64, 8)
        Me.cmbReference.Name = "cmbReference"
        Me.cmbReference.Size = New System.Drawing.Size(232, 21)
        Me.cmbReference.TabIndex = 2
        '
        'cmbAux
        '
        Me.cmbAux.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.cmbAux.Location = New System.Drawing.Point(0, 8)
        Me.cmbAux.Name = "cmbAux"
        Me.cmbAux.Size = New System.Drawing.Size(56, 21)
        Me.cmbAux.TabIndex = 3
        '
        'VisualReference
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.cmbAux)
        Me.Controls.Add(Me.cmbReference)
        Me.Controls.Add(Me.lblName)
        Me.Name = "VisualReference"
        Me.Size = New System.Drawing.Size(512, 40)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
