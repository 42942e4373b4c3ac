Partial Class GSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents Button As System.Windows.Forms.Button
    Friend WithEvents mskCode As C1.Win.C1Input.C1TextBox
    Friend WithEvents lblBackground As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.Button = New System.Windows.Forms.Button()
        Me.mskCode = New C1.Win.C1Input.C1TextBox()
        Me.lblBackground = New System.Windows.Forms.Label()
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtLabel
        '
        Me.txtLabel.AcceptsReturn = True
        Me.txtLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLabel.BackColor = System.Drawing.SystemColors.Window
        Me.txtLabel.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLabel.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLabel.Location = New System.Drawing.Point(94, 15)
        Me.txtLabel.MaxLength = 0
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.ReadOnly = True
        Me.txtLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLabel.Size = New System.Drawing.Size(167, 22)
        Me.txtLabel.TabIndex = 1
        Me.txtLabel.TabStop = False
        '
        'Button
        '
        Me.Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button.BackColor = System.Drawing.SystemColors.Control
        Me.Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button.Location = New System.Drawing.Point(270, 16)
        Me.Button.Name = "Button"
        Me.Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button.Size = New System.Drawing.Size(34, 22)
        Me.Button.TabIndex = 2
        Me.Button.Text = "..."
        Me.Button.UseVisualStyleBackColor = True
        '
        'mskCode
        '
        Me.mskCode.AcceptsEscape = False
        Me.mskCode.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mskCode.Location = New System.Drawing.Point(13, 16)
        Me.mskCode.MaskInfo.ShowLiterals = CType(3, C1.Win.C1Input.ShowLiteralsEnum)
        Me.mskCode.Name = "mskCode"
        Me.mskCode.Size = New System.Drawing.Size(70, 22)
        Me.mskCode.TabIndex = 0
        Me.mskCode.Tag = Nothing
        Me.mskCode.TextDetached = True
        '
        'lblBackground
        '
        Me.lblBackground.BackColor = System.Drawing.SystemColors.Control
        Me.lblBackground.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBackground.Location = New System.Drawing.Point(0, 0)
        Me.lblBackground.Name = "lblBackground"
        Me.lblBackground.Size = New System.Drawing.Size(308, 54)
        Me.lblBackground.TabIndex = 3
        '
        'GSelector
        '
        Me.Controls.Add(Me.mskCode)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.Button)
        Me.Controls.Add(Me.lblBackground)
        Me.Name = "GSelector"
        Me.Size = New System.Drawing.Size(308, 54)
        CType(Me.mskCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
