Partial Class VisualEnumerator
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
    Friend WithEvents cmbEnum As TD.SandBar.FlatComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tipDescriptions = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbEnum = New TD.SandBar.FlatComboBox()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Location = New System.Drawing.Point(128, 8)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(384, 21)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "Name of enumerator."
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbEnum
        '
        Me.cmbEnum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnum.Location = New System.Drawing.Point(0, 8)
        Me.cmbEnum.Name = "cmbEnum"
        Me.cmbEnum.Size = New System.Drawing.Size(121, 21)
        Me.cmbEnum.TabIndex = 2
        '
        'VisualEnumerator
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.cmbEnum)
        Me.Controls.Add(Me.lblName)
        Me.Name = "VisualEnumerator"
        Me.Size = New System.Drawing.Size(512, 40)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
