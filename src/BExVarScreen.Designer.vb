Partial Class BExVarScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomainUnhandledException
            RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf OnGuiUnhandledException
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BExVarScreen))
        Me.pnlAreaVariants = New System.Windows.Forms.Panel()
        Me.pcbPersonalized = New System.Windows.Forms.PictureBox()
        Me.cmdPersonalize = New System.Windows.Forms.Button()
        Me.pcbProperties = New System.Windows.Forms.PictureBox()
        Me.cmdProperties = New System.Windows.Forms.Button()
        Me.pcbSaveAs = New System.Windows.Forms.PictureBox()
        Me.cmdSaveAs = New System.Windows.Forms.Button()
        Me.pcbSaveVariant = New System.Windows.Forms.PictureBox()
        Me.pcbDeleteVariant = New System.Windows.Forms.PictureBox()
        Me.cmdDeleteVariant = New System.Windows.Forms.Button()
        Me.cmdSaveVariant = New System.Windows.Forms.Button()
        Me.cmbVariantList = New System.Windows.Forms.ComboBox()
        Me.lblAvailableVariants = New System.Windows.Forms.Label()
        Me.BExTechTextDisplay1 = New BExTechTextDisplay()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.pnlAreaMiddle = New System.Windows.Forms.Panel()
        Me.grpVariables = New System.Windows.Forms.GroupBox()
        Me.ttpVariableScreen = New System.Windows.Forms.ToolTip(Me.components)
        Me.hlpVarScreen = New System.Windows.Forms.HelpProvider()
        Me.pnlAreaVariants.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.pnlAreaMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAreaVariants
        '
        Me.pnlAreaVariants.AutoScroll = True
        Me.pnlAreaVariants.Controls.Add(Me.pcbPersonalized)
        Me.pnlAreaVariants.Controls.Add(Me.cmdPersonalize)
        Me.pnlAreaVariants.Controls.Add(Me.pcbProperties)
        Me.pnlAreaVariants.Controls.Add(Me.cmdProperties)
        Me.pnlAreaVariants.Controls.Add(Me.pcbSaveAs)
        Me.pnlAreaVariants.Controls.Add(Me.cmdSaveAs)
        Me.pnlAreaVariants.Controls.Add(Me.pcbSaveVariant)
        Me.pnlAreaVariants.Controls.Add(Me.pcbDeleteVariant)
        Me.pnlAreaVariants.Controls.Add(Me.cmdDeleteVariant)
        Me.pnlAreaVariants.Controls.Add(Me.cmdSaveVariant)
        Me.pnlAreaVariants.Controls.Add(Me.cmbVariantList)
        Me.pnlAreaVariants.Controls.Add(Me.lblAvailableVariants)
        Me.pnlAreaVariants.Controls.Add(Me.BExTechTextDisplay1)
        Me.pnlAreaVariants.Location = New System.Drawing.Point(8, 4)
        Me.pnlAreaVariants.Name = "pnlAreaVariants"
        Me.pnlAreaVariants.Size = New System.Drawing.Size(516, 56)
        Me.pnlAreaVariants.TabIndex = 0
        '
        'pcbPersonalized
        '
        Me.pcbPersonalized.Location = New System.Drawing.Point(496, 8)
        Me.pcbPersonalized.Name = "pcbPersonalized"
        Me.pcbPersonalized.Size = New System.Drawing.Size(16, 14)
        Me.pcbPersonalized.TabIndex = 11
        Me.pcbPersonalized.TabStop = False
        '
        'cmdPersonalize
        '
        Me.cmdPersonalize.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdPersonalize.Image = CType(resources.GetObject("cmdPersonalize.Image"), System.Drawing.Image)
        Me.cmdPersonalize.Location = New System.Drawing.Point(494, 4)
        Me.cmdPersonalize.Name = "cmdPersonalize"
        Me.cmdPersonalize.Size = New System.Drawing.Size(20, 22)
        Me.cmdPersonalize.TabIndex = 10
        '
        'pcbProperties
        '
        Me.pcbProperties.Location = New System.Drawing.Point(496, 34)
        Me.pcbProperties.Name = "pcbProperties"
        Me.pcbProperties.Size = New System.Drawing.Size(17, 16)
        Me.pcbProperties.TabIndex = 9
        Me.pcbProperties.TabStop = False
        '
        'cmdProperties
        '
        Me.cmdProperties.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdProperties.Image = CType(resources.GetObject("cmdProperties.Image"), System.Drawing.Image)
        Me.cmdProperties.Location = New System.Drawing.Point(494, 30)
        Me.cmdProperties.Name = "cmdProperties"
        Me.cmdProperties.Size = New System.Drawing.Size(20, 21)
        Me.cmdProperties.TabIndex = 8
        '
        'pcbSaveAs
        '
        Me.pcbSaveAs.Location = New System.Drawing.Point(446, 32)
        Me.pcbSaveAs.Name = "pcbSaveAs"
        Me.pcbSaveAs.Size = New System.Drawing.Size(16, 16)
        Me.pcbSaveAs.TabIndex = 7
        Me.pcbSaveAs.TabStop = False
        '
        'cmdSaveAs
        '
        Me.cmdSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSaveAs.Image = CType(resources.GetObject("cmdSaveAs.Image"), System.Drawing.Image)
        Me.cmdSaveAs.Location = New System.Drawing.Point(442, 30)
        Me.cmdSaveAs.Name = "cmdSaveAs"
        Me.cmdSaveAs.Size = New System.Drawing.Size(21, 21)
        Me.cmdSaveAs.TabIndex = 3
        '
        'pcbSaveVariant
        '
        Me.pcbSaveVariant.Location = New System.Drawing.Point(420, 34)
        Me.pcbSaveVariant.Name = "pcbSaveVariant"
        Me.pcbSaveVariant.Size = New System.Drawing.Size(16, 16)
        Me.pcbSaveVariant.TabIndex = 5
        Me.pcbSaveVariant.TabStop = False
        '
        'pcbDeleteVariant
        '
        Me.pcbDeleteVariant.Location = New System.Drawing.Point(472, 34)
        Me.pcbDeleteVariant.Name = "pcbDeleteVariant"
        Me.pcbDeleteVariant.Size = New System.Drawing.Size(16, 16)
        Me.pcbDeleteVariant.TabIndex = 4
        Me.pcbDeleteVariant.TabStop = False
        '
        'cmdDeleteVariant
        '
        Me.cmdDeleteVariant.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDeleteVariant.Image = CType(resources.GetObject("cmdDeleteVariant.Image"), System.Drawing.Image)
        Me.cmdDeleteVariant.Location = New System.Drawing.Point(468, 30)
        Me.cmdDeleteVariant.Name = "cmdDeleteVariant"
        Me.cmdDeleteVariant.Size = New System.Drawing.Size(21, 21)
        Me.cmdDeleteVariant.TabIndex = 4
        '
        'cmdSaveVariant
        '
        Me.cmdSaveVariant.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSaveVariant.Location = New System.Drawing.Point(416, 30)
        Me.cmdSaveVariant.Name = "cmdSaveVariant"
        Me.cmdSaveVariant.Size = New System.Drawing.Size(21, 21)
        Me.cmdSaveVariant.TabIndex = 2
        '
        'cmbVariantList
        '
        Me.cmbVariantList.AccessibleRole = System.Windows.Forms.AccessibleRole.DropList
        Me.cmbVariantList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbVariantList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVariantList.Location = New System.Drawing.Point(228, 30)
        Me.cmbVariantList.Name = "cmbVariantList"
        Me.cmbVariantList.Size = New System.Drawing.Size(184, 21)
        Me.cmbVariantList.TabIndex = 1
        '
        'lblAvailableVariants
        '
        Me.lblAvailableVariants.Location = New System.Drawing.Point(7, 34)
        Me.lblAvailableVariants.Name = "lblAvailableVariants"
        Me.lblAvailableVariants.Size = New System.Drawing.Size(144, 16)
        Me.lblAvailableVariants.TabIndex = 0
        Me.lblAvailableVariants.Text = "Available variants"
        '
        'BExTechTextDisplay1
        '
        Me.BExTechTextDisplay1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BExTechTextDisplay1.Location = New System.Drawing.Point(448, 2)
        Me.BExTechTextDisplay1.Name = "BExTechTextDisplay1"
        Me.BExTechTextDisplay1.Size = New System.Drawing.Size(48, 28)
        Me.BExTechTextDisplay1.TabIndex = 41
        '
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.cmdCheck)
        Me.pnlFooter.Controls.Add(Me.cmdCancel)
        Me.pnlFooter.Controls.Add(Me.cmdOk)
        Me.pnlFooter.Controls.Add(Me.cmdHelp)
        Me.pnlFooter.Location = New System.Drawing.Point(8, 84)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(516, 40)
        Me.pnlFooter.TabIndex = 2
        '
        'cmdCheck
        '
        Me.cmdCheck.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCheck.Location = New System.Drawing.Point(434, 8)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.Size = New System.Drawing.Size(80, 22)
        Me.cmdCheck.TabIndex = 9
        Me.cmdCheck.Text = "Check"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(346, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 22)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOk
        '
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(258, 8)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 22)
        Me.cmdOk.TabIndex = 7
        Me.cmdOk.Text = "Ok"
        '
        'cmdHelp
        '
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Location = New System.Drawing.Point(434, 8)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(80, 22)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.Visible = False
        '
        'pnlAreaMiddle
        '
        Me.pnlAreaMiddle.AutoScroll = True
        Me.pnlAreaMiddle.Controls.Add(Me.grpVariables)
        Me.pnlAreaMiddle.Location = New System.Drawing.Point(8, 60)
        Me.pnlAreaMiddle.Name = "pnlAreaMiddle"
        Me.pnlAreaMiddle.Size = New System.Drawing.Size(524, 24)
        Me.pnlAreaMiddle.TabIndex = 1
        '
        'grpVariables
        '
        Me.grpVariables.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpVariables.Location = New System.Drawing.Point(0, 0)
        Me.grpVariables.Name = "grpVariables"
        Me.grpVariables.Size = New System.Drawing.Size(514, 24)
        Me.grpVariables.TabIndex = 4
        Me.grpVariables.TabStop = False
        '
        'BExVarScreen
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(530, 119)
        Me.Controls.Add(Me.pnlAreaMiddle)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlAreaVariants)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BExVarScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select values for variables"
        Me.pnlAreaVariants.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlAreaMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlAreaVariants As System.Windows.Forms.Panel
    Friend WithEvents lblAvailableVariants As System.Windows.Forms.Label
    Friend WithEvents cmbVariantList As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSaveVariant As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteVariant As System.Windows.Forms.Button
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents pnlAreaMiddle As System.Windows.Forms.Panel
    Friend WithEvents pcbDeleteVariant As System.Windows.Forms.PictureBox
    Friend WithEvents pcbSaveVariant As System.Windows.Forms.PictureBox
    Friend WithEvents grpVariables As System.Windows.Forms.GroupBox
    Friend WithEvents ttpVariableScreen As System.Windows.Forms.ToolTip
    Friend WithEvents hlpVarScreen As System.Windows.Forms.HelpProvider
    Friend WithEvents pcbSaveAs As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents pcbProperties As System.Windows.Forms.PictureBox
    Friend WithEvents cmdProperties As System.Windows.Forms.Button
    Friend WithEvents pcbPersonalized As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPersonalize As System.Windows.Forms.Button
    Friend WithEvents BExTechTextDisplay1 As BExTechTextDisplay

End Class
