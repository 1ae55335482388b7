<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendOutProgress
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意:  以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelSend = New System.Windows.Forms.Panel
        Me.lblWait = New System.Windows.Forms.Label
        Me.cboSectionLength = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnInterrupt = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtStartAddress = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtStartPoint = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblProgressMsg = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.panelImport = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnIMCancel = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtImToWave = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtImAFGLength = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtImAFGStartPoint = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblReadProgress = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.panelSend.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.panelImport.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelSend
        '
        Me.panelSend.Controls.Add(Me.lblWait)
        Me.panelSend.Controls.Add(Me.cboSectionLength)
        Me.panelSend.Controls.Add(Me.Label7)
        Me.panelSend.Controls.Add(Me.TableLayoutPanel1)
        Me.panelSend.Controls.Add(Me.Label6)
        Me.panelSend.Controls.Add(Me.Label5)
        Me.panelSend.Controls.Add(Me.txtStartAddress)
        Me.panelSend.Controls.Add(Me.Label4)
        Me.panelSend.Controls.Add(Me.txtLength)
        Me.panelSend.Controls.Add(Me.Label3)
        Me.panelSend.Controls.Add(Me.txtStartPoint)
        Me.panelSend.Controls.Add(Me.Label2)
        Me.panelSend.Controls.Add(Me.lblProgressMsg)
        Me.panelSend.Controls.Add(Me.Label1)
        Me.panelSend.Controls.Add(Me.ProgressBar1)
        Me.panelSend.Location = New System.Drawing.Point(10, 13)
        Me.panelSend.Name = "panelSend"
        Me.panelSend.Size = New System.Drawing.Size(407, 231)
        Me.panelSend.TabIndex = 17
        '
        'lblWait
        '
        Me.lblWait.AutoSize = True
        Me.lblWait.ForeColor = System.Drawing.Color.Red
        Me.lblWait.Location = New System.Drawing.Point(201, 92)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(39, 13)
        Me.lblWait.TabIndex = 45
        Me.lblWait.Text = "Label8"
        Me.lblWait.Visible = False
        '
        'cboSectionLength
        '
        Me.cboSectionLength.FormattingEnabled = True
        Me.cboSectionLength.Location = New System.Drawing.Point(278, 62)
        Me.cboSectionLength.Name = "cboSectionLength"
        Me.cboSectionLength.Size = New System.Drawing.Size(91, 21)
        Me.cboSectionLength.TabIndex = 44
        Me.cboSectionLength.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(194, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 43
        Me.Label7.Text = "Section Length:"
        Me.Label7.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.37037!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.62963!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnInterrupt, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSend, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(83, 173)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(213, 44)
        Me.TableLayoutPanel1.TabIndex = 42
        '
        'btnInterrupt
        '
        Me.btnInterrupt.Location = New System.Drawing.Point(73, 3)
        Me.btnInterrupt.Name = "btnInterrupt"
        Me.btnInterrupt.Size = New System.Drawing.Size(63, 33)
        Me.btnInterrupt.TabIndex = 2
        Me.btnInterrupt.Text = "Interrupt"
        Me.btnInterrupt.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Location = New System.Drawing.Point(3, 3)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(63, 33)
        Me.btnSend.TabIndex = 3
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(142, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 33)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 74)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 13)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "To AFG:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 13)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "From Wave:"
        '
        'txtStartAddress
        '
        Me.txtStartAddress.Location = New System.Drawing.Point(99, 91)
        Me.txtStartAddress.Name = "txtStartAddress"
        Me.txtStartAddress.Size = New System.Drawing.Size(92, 20)
        Me.txtStartAddress.TabIndex = 39
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "Memory Address:"
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(278, 31)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(92, 20)
        Me.txtLength.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(231, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Length:"
        '
        'txtStartPoint
        '
        Me.txtStartPoint.Location = New System.Drawing.Point(99, 31)
        Me.txtStartPoint.Name = "txtStartPoint"
        Me.txtStartPoint.Size = New System.Drawing.Size(92, 20)
        Me.txtStartPoint.TabIndex = 35
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Start Point:"
        '
        'lblProgressMsg
        '
        Me.lblProgressMsg.AutoSize = True
        Me.lblProgressMsg.Location = New System.Drawing.Point(97, 128)
        Me.lblProgressMsg.Name = "lblProgressMsg"
        Me.lblProgressMsg.Size = New System.Drawing.Size(78, 13)
        Me.lblProgressMsg.TabIndex = 33
        Me.lblProgressMsg.Text = "lblProgressMsg"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Progress:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(5, 144)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(365, 23)
        Me.ProgressBar1.TabIndex = 31
        '
        'panelImport
        '
        Me.panelImport.Controls.Add(Me.Label8)
        Me.panelImport.Controls.Add(Me.TableLayoutPanel2)
        Me.panelImport.Controls.Add(Me.Label10)
        Me.panelImport.Controls.Add(Me.Label11)
        Me.panelImport.Controls.Add(Me.txtImToWave)
        Me.panelImport.Controls.Add(Me.Label12)
        Me.panelImport.Controls.Add(Me.txtImAFGLength)
        Me.panelImport.Controls.Add(Me.Label13)
        Me.panelImport.Controls.Add(Me.txtImAFGStartPoint)
        Me.panelImport.Controls.Add(Me.Label14)
        Me.panelImport.Controls.Add(Me.lblReadProgress)
        Me.panelImport.Controls.Add(Me.Label16)
        Me.panelImport.Controls.Add(Me.ProgressBar2)
        Me.panelImport.Location = New System.Drawing.Point(12, 10)
        Me.panelImport.Name = "panelImport"
        Me.panelImport.Size = New System.Drawing.Size(408, 231)
        Me.panelImport.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(276, 109)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 13)
        Me.Label8.TabIndex = 55
        Me.Label8.Text = "Label8"
        Me.Label8.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.64935!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.35065!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 73.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnImport, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnIMCancel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(81, 178)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(213, 42)
        Me.TableLayoutPanel2.TabIndex = 54
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(73, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 33)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Interrupt" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(3, 3)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(64, 33)
        Me.btnImport.TabIndex = 3
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnIMCancel
        '
        Me.btnIMCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnIMCancel.Location = New System.Drawing.Point(142, 3)
        Me.btnIMCancel.Name = "btnIMCancel"
        Me.btnIMCancel.Size = New System.Drawing.Size(64, 33)
        Me.btnIMCancel.TabIndex = 4
        Me.btnIMCancel.Text = "Cancel"
        Me.btnIMCancel.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 77)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 13)
        Me.Label10.TabIndex = 53
        Me.Label10.Text = "To Wave:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 13)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 13)
        Me.Label11.TabIndex = 52
        Me.Label11.Text = "From AFG:"
        '
        'txtImToWave
        '
        Me.txtImToWave.Location = New System.Drawing.Point(97, 94)
        Me.txtImToWave.Name = "txtImToWave"
        Me.txtImToWave.Size = New System.Drawing.Size(92, 20)
        Me.txtImToWave.TabIndex = 51
        Me.txtImToWave.Text = "0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 98)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Insert Point:"
        '
        'txtImAFGLength
        '
        Me.txtImAFGLength.Location = New System.Drawing.Point(276, 35)
        Me.txtImAFGLength.Name = "txtImAFGLength"
        Me.txtImAFGLength.Size = New System.Drawing.Size(92, 20)
        Me.txtImAFGLength.TabIndex = 49
        Me.txtImAFGLength.Text = "20"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(229, 38)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(43, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Length:"
        '
        'txtImAFGStartPoint
        '
        Me.txtImAFGStartPoint.Location = New System.Drawing.Point(97, 35)
        Me.txtImAFGStartPoint.Name = "txtImAFGStartPoint"
        Me.txtImAFGStartPoint.Size = New System.Drawing.Size(92, 20)
        Me.txtImAFGStartPoint.TabIndex = 47
        Me.txtImAFGStartPoint.Text = "0"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 35)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 13)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "Start Point:"
        '
        'lblReadProgress
        '
        Me.lblReadProgress.AutoSize = True
        Me.lblReadProgress.Location = New System.Drawing.Point(95, 131)
        Me.lblReadProgress.Name = "lblReadProgress"
        Me.lblReadProgress.Size = New System.Drawing.Size(84, 13)
        Me.lblReadProgress.TabIndex = 45
        Me.lblReadProgress.Text = "lblReadProgress"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 131)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(51, 13)
        Me.Label16.TabIndex = 44
        Me.Label16.Text = "Progress:"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(3, 147)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(365, 23)
        Me.ProgressBar2.TabIndex = 43
        '
        'frmSendOutProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(427, 254)
        Me.Controls.Add(Me.panelImport)
        Me.Controls.Add(Me.panelSend)
        Me.MaximizeBox = False
        Me.Name = "frmSendOutProgress"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmSendOutProgress"
        Me.panelSend.ResumeLayout(False)
        Me.panelSend.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.panelImport.ResumeLayout(False)
        Me.panelImport.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelSend As System.Windows.Forms.Panel
    Friend WithEvents panelImport As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents cboSectionLength As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnInterrupt As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtStartAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtStartPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblProgressMsg As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnIMCancel As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtImToWave As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtImAFGLength As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtImAFGStartPoint As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblReadProgress As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
