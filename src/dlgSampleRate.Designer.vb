<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSampleRate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.nupdnSamplerate = New System.Windows.Forms.NumericUpDown
        Me.cboFreqUnit = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.nupdnHLength = New System.Windows.Forms.NumericUpDown
        CType(Me.nupdnSamplerate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupdnHLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(116, 85)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Sample rate:"
        '
        'nupdnSamplerate
        '
        Me.nupdnSamplerate.DecimalPlaces = 9
        Me.nupdnSamplerate.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdnSamplerate.Location = New System.Drawing.Point(116, 12)
        Me.nupdnSamplerate.Maximum = New Decimal(New Integer() {200000000, 0, 0, 0})
        Me.nupdnSamplerate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupdnSamplerate.Name = "nupdnSamplerate"
        Me.nupdnSamplerate.Size = New System.Drawing.Size(125, 20)
        Me.nupdnSamplerate.TabIndex = 2
        Me.nupdnSamplerate.ThousandsSeparator = True
        Me.nupdnSamplerate.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'cboFreqUnit
        '
        Me.cboFreqUnit.FormattingEnabled = True
        Me.cboFreqUnit.Items.AddRange(New Object() {"MSa/s", "KSa/s", "Sa/s"})
        Me.cboFreqUnit.Location = New System.Drawing.Point(247, 12)
        Me.cboFreqUnit.Name = "cboFreqUnit"
        Me.cboFreqUnit.Size = New System.Drawing.Size(59, 21)
        Me.cboFreqUnit.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Horizontal length:"
        '
        'nupdnHLength
        '
        Me.nupdnHLength.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nupdnHLength.Location = New System.Drawing.Point(116, 42)
        Me.nupdnHLength.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nupdnHLength.Name = "nupdnHLength"
        Me.nupdnHLength.Size = New System.Drawing.Size(125, 20)
        Me.nupdnHLength.TabIndex = 5
        Me.nupdnHLength.ThousandsSeparator = True
        Me.nupdnHLength.Value = New Decimal(New Integer() {20000, 0, 0, 0})
        '
        'dlgSampleRate
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(308, 111)
        Me.Controls.Add(Me.nupdnHLength)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboFreqUnit)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.nupdnSamplerate)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgSampleRate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Initial parameter"
        CType(Me.nupdnSamplerate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupdnHLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nupdnSamplerate As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboFreqUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nupdnHLength As System.Windows.Forms.NumericUpDown

End Class
