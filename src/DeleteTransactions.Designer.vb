<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeleteTransactions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeleteTransactions))
        Me.cmbSelectLocation = New System.Windows.Forms.ComboBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.dtEndDelete = New System.Windows.Forms.DateTimePicker()
        Me.dtStartDelete = New System.Windows.Forms.DateTimePicker()
        Me.btnProcess = New System.Windows.Forms.Button()
        Me.lblQBFileStatus = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.gbTransactions = New System.Windows.Forms.GroupBox()
        Me.cbCOGS = New System.Windows.Forms.CheckBox()
        Me.cbSales = New System.Windows.Forms.CheckBox()
        Me.gbTransactions.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbSelectLocation
        '
        Me.cmbSelectLocation.FormattingEnabled = True
        Me.cmbSelectLocation.Location = New System.Drawing.Point(12, 12)
        Me.cmbSelectLocation.Name = "cmbSelectLocation"
        Me.cmbSelectLocation.Size = New System.Drawing.Size(118, 21)
        Me.cmbSelectLocation.TabIndex = 1000
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(306, 240)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(145, 27)
        Me.btnExit.TabIndex = 1006
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblStartDate
        '
        Me.lblStartDate.Location = New System.Drawing.Point(12, 45)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(118, 15)
        Me.lblStartDate.TabIndex = 1040
        Me.lblStartDate.Text = "Start Date"
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEndDate
        '
        Me.lblEndDate.Location = New System.Drawing.Point(12, 95)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(118, 15)
        Me.lblEndDate.TabIndex = 1039
        Me.lblEndDate.Text = "End Date"
        Me.lblEndDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dtEndDelete
        '
        Me.dtEndDelete.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtEndDelete.Location = New System.Drawing.Point(12, 113)
        Me.dtEndDelete.Name = "dtEndDelete"
        Me.dtEndDelete.ShowCheckBox = True
        Me.dtEndDelete.Size = New System.Drawing.Size(118, 20)
        Me.dtEndDelete.TabIndex = 1038
        '
        'dtStartDelete
        '
        Me.dtStartDelete.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtStartDelete.Location = New System.Drawing.Point(12, 63)
        Me.dtStartDelete.Name = "dtStartDelete"
        Me.dtStartDelete.Size = New System.Drawing.Size(118, 20)
        Me.dtStartDelete.TabIndex = 1037
        '
        'btnProcess
        '
        Me.btnProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnProcess.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcess.Location = New System.Drawing.Point(12, 240)
        Me.btnProcess.Name = "btnProcess"
        Me.btnProcess.Size = New System.Drawing.Size(145, 27)
        Me.btnProcess.TabIndex = 1041
        Me.btnProcess.Text = "Delete"
        Me.btnProcess.UseVisualStyleBackColor = True
        '
        'lblQBFileStatus
        '
        Me.lblQBFileStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblQBFileStatus.AutoSize = True
        Me.lblQBFileStatus.Location = New System.Drawing.Point(9, 215)
        Me.lblQBFileStatus.Name = "lblQBFileStatus"
        Me.lblQBFileStatus.Size = New System.Drawing.Size(79, 13)
        Me.lblQBFileStatus.TabIndex = 1043
        Me.lblQBFileStatus.Text = "Not Connected"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(9, 279)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 1042
        Me.lblStatus.Text = "Status"
        '
        'gbTransactions
        '
        Me.gbTransactions.Controls.Add(Me.cbCOGS)
        Me.gbTransactions.Controls.Add(Me.cbSales)
        Me.gbTransactions.Location = New System.Drawing.Point(168, 48)
        Me.gbTransactions.Name = "gbTransactions"
        Me.gbTransactions.Size = New System.Drawing.Size(283, 74)
        Me.gbTransactions.TabIndex = 1044
        Me.gbTransactions.TabStop = False
        Me.gbTransactions.Text = "Transactions"
        '
        'cbCOGS
        '
        Me.cbCOGS.AutoSize = True
        Me.cbCOGS.Location = New System.Drawing.Point(7, 44)
        Me.cbCOGS.Name = "cbCOGS"
        Me.cbCOGS.Size = New System.Drawing.Size(157, 17)
        Me.cbCOGS.TabIndex = 4
        Me.cbCOGS.Text = "Sales COGS Journal Entries"
        Me.cbCOGS.UseVisualStyleBackColor = True
        '
        'cbSales
        '
        Me.cbSales.AutoSize = True
        Me.cbSales.Location = New System.Drawing.Point(7, 19)
        Me.cbSales.Name = "cbSales"
        Me.cbSales.Size = New System.Drawing.Size(97, 17)
        Me.cbSales.TabIndex = 0
        Me.cbSales.Text = "Sales Receipts"
        Me.cbSales.UseVisualStyleBackColor = True
        '
        'DeleteTransactions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(464, 301)
        Me.Controls.Add(Me.gbTransactions)
        Me.Controls.Add(Me.lblQBFileStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnProcess)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.dtEndDelete)
        Me.Controls.Add(Me.dtStartDelete)
        Me.Controls.Add(Me.cmbSelectLocation)
        Me.Controls.Add(Me.btnExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeleteTransactions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Delete Transactions"
        Me.gbTransactions.ResumeLayout(False)
        Me.gbTransactions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmbSelectLocation As System.Windows.Forms.ComboBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblStartDate As Label
    Friend WithEvents lblEndDate As Label
    Friend WithEvents dtEndDelete As DateTimePicker
    Friend WithEvents dtStartDelete As DateTimePicker
    Friend WithEvents btnProcess As Button
    Friend WithEvents lblQBFileStatus As Label
    Friend WithEvents lblStatus As Label
    Friend WithEvents gbTransactions As GroupBox
    Friend WithEvents cbSales As CheckBox
    Friend WithEvents cbCOGS As CheckBox
End Class
