<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.AFGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SendToAFGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReadFromAFGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AFGSampleRateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InterfaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GPIBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RS232ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.USBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.WaveFormToolsToolStrip = New System.Windows.Forms.ToolStrip
        Me.FileToolStrip = New System.Windows.Forms.ToolStrip
        Me.EditToolStrip = New System.Windows.Forms.ToolStrip
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AFGToolStripMenuItem, Me.InterfaceToolStripMenuItem, Me.ToolsToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 0
        '
        'AFGToolStripMenuItem
        '
        Me.AFGToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SendToAFGToolStripMenuItem, Me.ReadFromAFGToolStripMenuItem, Me.AFGSampleRateToolStripMenuItem})
        Me.AFGToolStripMenuItem.Name = "AFGToolStripMenuItem"
        Me.AFGToolStripMenuItem.Text = "&AFG"
        Me.SendToAFGToolStripMenuItem.Name = "SendToAFGToolStripMenuItem"
        Me.SendToAFGToolStripMenuItem.Text = "&Send Waveform to AFG..."
        Me.ReadFromAFGToolStripMenuItem.Name = "ReadFromAFGToolStripMenuItem"
        Me.ReadFromAFGToolStripMenuItem.Text = "&Read Waveform from AFG..."
        Me.AFGSampleRateToolStripMenuItem.Name = "AFGSampleRateToolStripMenuItem"
        Me.AFGSampleRateToolStripMenuItem.Text = "AFG Sample Ra&te..."
        '
        'InterfaceToolStripMenuItem
        '
        Me.InterfaceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GPIBToolStripMenuItem, Me.RS232ToolStripMenuItem, Me.USBToolStripMenuItem})
        Me.InterfaceToolStripMenuItem.Name = "InterfaceToolStripMenuItem"
        Me.InterfaceToolStripMenuItem.Text = "&Interface"
        Me.GPIBToolStripMenuItem.Name = "GPIBToolStripMenuItem"
        Me.GPIBToolStripMenuItem.Text = "GPIB"
        Me.RS232ToolStripMenuItem.Name = "RS232ToolStripMenuItem"
        Me.RS232ToolStripMenuItem.Text = "RS232"
        Me.USBToolStripMenuItem.Name = "USBToolStripMenuItem"
        Me.USBToolStripMenuItem.Text = "USB"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "&Options..."
        '
        'ToolStrips
        '
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.WaveFormToolsToolStrip.Name = "WaveFormToolsToolStrip"
        Me.FileToolStrip.Name = "FileToolStrip"
        Me.EditToolStrip.Name = "EditToolStrip"
        '
        'mdiMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 620)
        Me.Controls.Add(Me.EditToolStrip)
        Me.Controls.Add(Me.FileToolStrip)
        Me.Controls.Add(Me.WaveFormToolsToolStrip)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "mdiMain"
        Me.Text = "Arbitrary Waveform Editing Software"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AFGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendToAFGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadFromAFGToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AFGSampleRateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InterfaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GPIBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RS232ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents USBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents WaveFormToolsToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents FileToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents EditToolStrip As System.Windows.Forms.ToolStrip

End Class
