Option Strict Off
Option Explicit On 
Partial Class VisualReflexive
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

    Friend WithEvents tipDescriptions As System.Windows.Forms.ToolTip

    Friend WithEvents pnlHeader As TD.SandBar.ContainerBar

    Friend WithEvents pnlMainDown As TD.SandBar.ContainerBarClientPanel

    Friend WithEvents pnlMain As System.Windows.Forms.Panel

    Friend WithEvents cmbBlock As TD.SandBar.FlatComboBox

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblChunk As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlDes As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tipDescriptions = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlHeader = New TD.SandBar.ContainerBar()
        Me.pnlMainDown = New TD.SandBar.ContainerBarClientPanel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlDes = New System.Windows.Forms.Panel()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbBlock = New TD.SandBar.FlatComboBox()
        Me.lblChunk = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        Me.pnlMainDown.SuspendLayout()
        Me.pnlDes.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.AddRemoveButtonsVisible = False
        Me.pnlHeader.Closable = False
        Me.pnlHeader.Controls.Add(Me.pnlMainDown)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHeader.DrawActionsButton = False
        Me.pnlHeader.FlipLastItem = True
        Me.pnlHeader.Flow = TD.SandBar.ToolBarLayout.Horizontal
        Me.pnlHeader.Guid = New System.Guid("9e82a508-e8a9-499f-bb0a-58393f0738ac")
        Me.pnlHeader.Location = New System.Drawing.Point(0, 8)
        Me.pnlHeader.Movable = False
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Overflow = TD.SandBar.ToolBarOverflow.None
        Me.pnlHeader.Resizable = False
        Me.pnlHeader.Size = New System.Drawing.Size(768, 80)
        Me.pnlHeader.Stretch = False
        Me.pnlHeader.TabIndex = 1
        Me.pnlHeader.Tearable = False
        Me.pnlHeader.Text = "Header"
        '
        'pnlMainDown
        '
        Me.pnlMainDown.Controls.Add(Me.pnlMain)
        Me.pnlMainDown.Controls.Add(Me.pnlDes)
        Me.pnlMainDown.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pnlMainDown.Location = New System.Drawing.Point(2, 27)
        Me.pnlMainDown.Name = "pnlMainDown"
        Me.pnlMainDown.Size = New System.Drawing.Size(764, 51)
        Me.pnlMainDown.TabIndex = 0
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.DockPadding.Left = 8
        Me.pnlMain.DockPadding.Right = 8
        Me.pnlMain.Location = New System.Drawing.Point(0, 40)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(764, 11)
        Me.pnlMain.TabIndex = 1
        '
        'pnlDes
        '
        Me.pnlDes.Controls.Add(Me.lblDescription)
        Me.pnlDes.Controls.Add(Me.Panel2)
        Me.pnlDes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDes.Location = New System.Drawing.Point(0, 0)
        Me.pnlDes.Name = "pnlDes"
        Me.pnlDes.Size = New System.Drawing.Size(764, 40)
        Me.pnlDes.TabIndex = 0
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(119, 16)
        Me.lblDescription.TabIndex = 1
        Me.lblDescription.Text = "Description Goes Here"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmbBlock)
        Me.Panel2.Controls.Add(Me.lblChunk)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(764, 24)
        Me.Panel2.TabIndex = 1
        '
        'cmbBlock
        '
        Me.cmbBlock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBlock.Location = New System.Drawing.Point(128, 0)
        Me.cmbBlock.Name = "cmbBlock"
        Me.cmbBlock.Size = New System.Drawing.Size(121, 21)
        Me.cmbBlock.TabIndex = 0
        '
        'lblChunk
        '
        Me.lblChunk.Location = New System.Drawing.Point(24, 0)
        Me.lblChunk.Name = "lblChunk"
        Me.lblChunk.TabIndex = 1
        Me.lblChunk.Text = "Chunk Number"
        Me.lblChunk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VisualReflexive
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlHeader)
        Me.DockPadding.Top = 8
        Me.Name = "VisualReflexive"
        Me.Size = New System.Drawing.Size(768, 88)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlMainDown.ResumeLayout(False)
        Me.pnlDes.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
