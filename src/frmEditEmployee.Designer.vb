<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditEmployee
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
        Me.components = New System.ComponentModel.Container
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsslReaderStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.tmrScanFlasher = New System.Windows.Forms.Timer(Me.components)
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblTagID = New System.Windows.Forms.Label
        Me.lblStatusMessage = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtEmployeeID = New System.Windows.Forms.TextBox
        Me.txtShift = New System.Windows.Forms.TextBox
        Me.cboHandGunSerialNumber = New System.Windows.Forms.ComboBox
        Me.chkFirearmsInstructor = New System.Windows.Forms.CheckBox
        Me.chkSupervisor = New System.Windows.Forms.CheckBox
        Me.llStartReader = New System.Windows.Forms.LinkLabel
        Me.Label7 = New System.Windows.Forms.Label
        Me.lvQualifications = New System.Windows.Forms.ListView
        Me.chQualification = New System.Windows.Forms.ColumnHeader
        Me.chDateQualified = New System.Windows.Forms.ColumnHeader
        Me.chExpirationDate = New System.Windows.Forms.ColumnHeader
        Me.chSerialNumber = New System.Windows.Forms.ColumnHeader
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.dtpDateQualified = New System.Windows.Forms.DateTimePicker
        Me.dtpExpirationDate = New System.Windows.Forms.DateTimePicker
        Me.txtQualSerialNumber = New System.Windows.Forms.TextBox
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.tsslReaderStatus})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 409)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(661, 30)
        Me.StatusStrip.TabIndex = 18
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 25)
        Me.ToolStripStatusLabel1.Text = "RFID:"
        '
        'tsslReaderStatus
        '
        Me.tsslReaderStatus.AutoSize = False
        Me.tsslReaderStatus.BackColor = System.Drawing.Color.Red
        Me.tsslReaderStatus.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslReaderStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Adjust
        Me.tsslReaderStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslReaderStatus.Name = "tsslReaderStatus"
        Me.tsslReaderStatus.Size = New System.Drawing.Size(150, 25)
        Me.tsslReaderStatus.Text = "<Status>"
        '
        'tmrScanFlasher
        '
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(239, 296)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(91, 41)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(127, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 41)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTagID
        '
        Me.lblTagID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagID.Location = New System.Drawing.Point(127, 16)
        Me.lblTagID.Name = "lblTagID"
        Me.lblTagID.Size = New System.Drawing.Size(205, 17)
        Me.lblTagID.TabIndex = 23
        '
        'lblStatusMessage
        '
        Me.lblStatusMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStatusMessage.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatusMessage.Location = New System.Drawing.Point(0, 388)
        Me.lblStatusMessage.Name = "lblStatusMessage"
        Me.lblStatusMessage.Size = New System.Drawing.Size(661, 21)
        Me.lblStatusMessage.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Badge Tag ID"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "First Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Last Name"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Employee ID"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 149)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Shift"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Handgun Serial #"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(127, 59)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(203, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(127, 88)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(203, 20)
        Me.txtLastName.TabIndex = 2
        '
        'txtEmployeeID
        '
        Me.txtEmployeeID.Location = New System.Drawing.Point(127, 117)
        Me.txtEmployeeID.Name = "txtEmployeeID"
        Me.txtEmployeeID.Size = New System.Drawing.Size(203, 20)
        Me.txtEmployeeID.TabIndex = 3
        '
        'txtShift
        '
        Me.txtShift.Location = New System.Drawing.Point(127, 146)
        Me.txtShift.Name = "txtShift"
        Me.txtShift.Size = New System.Drawing.Size(203, 20)
        Me.txtShift.TabIndex = 4
        '
        'cboHandGunSerialNumber
        '
        Me.cboHandGunSerialNumber.FormattingEnabled = True
        Me.cboHandGunSerialNumber.Location = New System.Drawing.Point(127, 175)
        Me.cboHandGunSerialNumber.Name = "cboHandGunSerialNumber"
        Me.cboHandGunSerialNumber.Size = New System.Drawing.Size(203, 21)
        Me.cboHandGunSerialNumber.TabIndex = 5
        '
        'chkFirearmsInstructor
        '
        Me.chkFirearmsInstructor.AutoSize = True
        Me.chkFirearmsInstructor.Location = New System.Drawing.Point(127, 208)
        Me.chkFirearmsInstructor.Name = "chkFirearmsInstructor"
        Me.chkFirearmsInstructor.Size = New System.Drawing.Size(114, 17)
        Me.chkFirearmsInstructor.TabIndex = 6
        Me.chkFirearmsInstructor.Text = "Firearms Instructor"
        Me.chkFirearmsInstructor.UseVisualStyleBackColor = True
        '
        'chkSupervisor
        '
        Me.chkSupervisor.AutoSize = True
        Me.chkSupervisor.Location = New System.Drawing.Point(127, 234)
        Me.chkSupervisor.Name = "chkSupervisor"
        Me.chkSupervisor.Size = New System.Drawing.Size(76, 17)
        Me.chkSupervisor.TabIndex = 7
        Me.chkSupervisor.Text = "Supervisor"
        Me.chkSupervisor.UseVisualStyleBackColor = True
        '
        'llStartReader
        '
        Me.llStartReader.AutoSize = True
        Me.llStartReader.Location = New System.Drawing.Point(-3, 327)
        Me.llStartReader.Name = "llStartReader"
        Me.llStartReader.Size = New System.Drawing.Size(95, 13)
        Me.llStartReader.TabIndex = 31
        Me.llStartReader.TabStop = True
        Me.llStartReader.Text = "Start RFID Reader"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(350, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(297, 25)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Qualifications"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvQualifications
        '
        Me.lvQualifications.CheckBoxes = True
        Me.lvQualifications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chQualification, Me.chDateQualified, Me.chExpirationDate, Me.chSerialNumber})
        Me.lvQualifications.FullRowSelect = True
        Me.lvQualifications.HideSelection = False
        Me.lvQualifications.Location = New System.Drawing.Point(349, 44)
        Me.lvQualifications.MultiSelect = False
        Me.lvQualifications.Name = "lvQualifications"
        Me.lvQualifications.Size = New System.Drawing.Size(300, 220)
        Me.lvQualifications.TabIndex = 8
        Me.lvQualifications.UseCompatibleStateImageBehavior = False
        Me.lvQualifications.View = System.Windows.Forms.View.Details
        '
        'chQualification
        '
        Me.chQualification.Text = "Qualification"
        Me.chQualification.Width = 75
        '
        'chDateQualified
        '
        Me.chDateQualified.Text = "Qualified"
        Me.chDateQualified.Width = 72
        '
        'chExpirationDate
        '
        Me.chExpirationDate.Text = "Expires"
        Me.chExpirationDate.Width = 72
        '
        'chSerialNumber
        '
        Me.chSerialNumber.Text = "Serial #"
        Me.chSerialNumber.Width = 70
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(349, 276)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Date Qualified"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(349, 302)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Expiration Date"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(349, 328)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 13)
        Me.Label10.TabIndex = 35
        Me.Label10.Text = "Serial Number"
        '
        'dtpDateQualified
        '
        Me.dtpDateQualified.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDateQualified.Location = New System.Drawing.Point(451, 272)
        Me.dtpDateQualified.Name = "dtpDateQualified"
        Me.dtpDateQualified.Size = New System.Drawing.Size(198, 20)
        Me.dtpDateQualified.TabIndex = 9
        '
        'dtpExpirationDate
        '
        Me.dtpExpirationDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpExpirationDate.Location = New System.Drawing.Point(451, 298)
        Me.dtpExpirationDate.Name = "dtpExpirationDate"
        Me.dtpExpirationDate.Size = New System.Drawing.Size(198, 20)
        Me.dtpExpirationDate.TabIndex = 12
        '
        'txtQualSerialNumber
        '
        Me.txtQualSerialNumber.Location = New System.Drawing.Point(451, 325)
        Me.txtQualSerialNumber.Name = "txtQualSerialNumber"
        Me.txtQualSerialNumber.Size = New System.Drawing.Size(198, 20)
        Me.txtQualSerialNumber.TabIndex = 13
        '
        'frmEditEmployee
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.PeachPuff
        Me.ClientSize = New System.Drawing.Size(661, 439)
        Me.Controls.Add(Me.txtQualSerialNumber)
        Me.Controls.Add(Me.dtpExpirationDate)
        Me.Controls.Add(Me.dtpDateQualified)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lvQualifications)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.llStartReader)
        Me.Controls.Add(Me.chkSupervisor)
        Me.Controls.Add(Me.chkFirearmsInstructor)
        Me.Controls.Add(Me.cboHandGunSerialNumber)
        Me.Controls.Add(Me.txtShift)
        Me.Controls.Add(Me.txtEmployeeID)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblStatusMessage)
        Me.Controls.Add(Me.lblTagID)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.StatusStrip)
        Me.Name = "frmEditEmployee"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEditEmployee"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslReaderStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tmrScanFlasher As System.Windows.Forms.Timer
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTagID As System.Windows.Forms.Label
    Friend WithEvents lblStatusMessage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtEmployeeID As System.Windows.Forms.TextBox
    Friend WithEvents txtShift As System.Windows.Forms.TextBox
    Friend WithEvents cboHandGunSerialNumber As System.Windows.Forms.ComboBox
    Friend WithEvents chkFirearmsInstructor As System.Windows.Forms.CheckBox
    Friend WithEvents chkSupervisor As System.Windows.Forms.CheckBox
    Friend WithEvents llStartReader As System.Windows.Forms.LinkLabel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lvQualifications As System.Windows.Forms.ListView
    Friend WithEvents chQualification As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDateQualified As System.Windows.Forms.ColumnHeader
    Friend WithEvents chExpirationDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSerialNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents dtpDateQualified As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpExpirationDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtQualSerialNumber As System.Windows.Forms.TextBox
End Class
