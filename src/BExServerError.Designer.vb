Partial Class BExServerError
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents ttpServerError As System.Windows.Forms.ToolTip
    Friend WithEvents clhType As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhMsgClass As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCheckError As System.Windows.Forms.Label
    Friend WithEvents lstErrors As System.Windows.Forms.ListView
    Friend WithEvents ImgErrors As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BExServerError))
        Me.lblCheckError = New System.Windows.Forms.Label()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.ttpServerError = New System.Windows.Forms.ToolTip(Me.components)
        Me.lstErrors = New System.Windows.Forms.ListView()
        Me.clhType = New System.Windows.Forms.ColumnHeader()
        Me.clhMsgClass = New System.Windows.Forms.ColumnHeader()
        Me.clhNumber = New System.Windows.Forms.ColumnHeader()
        Me.clhDescription = New System.Windows.Forms.ColumnHeader()
        Me.ImgErrors = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'lblCheckError
        '
        Me.lblCheckError.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheckError.Location = New System.Drawing.Point(8, 8)
        Me.lblCheckError.Name = "lblCheckError"
        Me.lblCheckError.Size = New System.Drawing.Size(320, 24)
        Me.lblCheckError.TabIndex = 1
        Me.lblCheckError.Text = "There are some errors in the variable values."
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.Location = New System.Drawing.Point(336, 176)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 22)
        Me.cmdOk.TabIndex = 9
        Me.cmdOk.Text = "OK"
        '
        'lstErrors
        '
        Me.lstErrors.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clhType, Me.clhMsgClass, Me.clhNumber, Me.clhDescription})
        Me.lstErrors.FullRowSelect = True
        Me.lstErrors.GridLines = True
        Me.lstErrors.LargeImageList = Me.ImgErrors
        Me.lstErrors.Location = New System.Drawing.Point(8, 32)
        Me.lstErrors.MultiSelect = False
        Me.lstErrors.Name = "lstErrors"
        Me.lstErrors.Size = New System.Drawing.Size(408, 136)
        Me.lstErrors.SmallImageList = Me.ImgErrors
        Me.lstErrors.TabIndex = 12
        Me.lstErrors.View = System.Windows.Forms.View.Details
        '
        'clhType
        '
        Me.clhType.Text = "Type"
        Me.clhType.Width = 41
        '
        'clhMsgClass
        '
        Me.clhMsgClass.Text = "Message Class"
        Me.clhMsgClass.Width = 1
        '
        'clhNumber
        '
        Me.clhNumber.Text = "Message Number"
        Me.clhNumber.Width = 0
        '
        'clhDescription
        '
        Me.clhDescription.Text = "Description"
        Me.clhDescription.Width = 355
        '
        'ImgErrors
        '
        Me.ImgErrors.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgErrors.ImageStream = CType(resources.GetObject("ImgErrors.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgErrors.TransparentColor = System.Drawing.Color.Transparent
        '
        'BExServerError
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 208)
        Me.Controls.Add(Me.lstErrors)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblCheckError)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BExServerError"
        Me.Text = "Variable value errors"
        Me.ResumeLayout(False)

    End Sub
End Class
