<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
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
        Me.tcSetup = New System.Windows.Forms.TabControl()
        Me.tpDatabase = New System.Windows.Forms.TabPage()
        Me.tpReader = New System.Windows.Forms.TabPage()
        Me.tpLocations = New System.Windows.Forms.TabPage()
        Me.tpAssetTypes = New System.Windows.Forms.TabPage()
        Me.tpQualifications = New System.Windows.Forms.TabPage()
        Me.tpUsers = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDBServerName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDBUserID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDBPassWord = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSQLCEFileLocation = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtBackUpLocation = New System.Windows.Forms.TextBox()
        Me.btnBackUp = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboReaderType = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtS002ComPort = New System.Windows.Forms.TextBox()
        Me.btnCheckReader = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtL400IPAddress = New System.Windows.Forms.TextBox()
        Me.chkL400UseUSB = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.nudInventoryAntennaPower = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.nudCheckOutWindowAntennaPower = New System.Windows.Forms.NumericUpDown()
        Me.lstLocations = New System.Windows.Forms.ListBox()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.btnAddLocation = New System.Windows.Forms.Button()
        Me.btnRemoveLocation = New System.Windows.Forms.Button()
        Me.lstAssetTypes = New System.Windows.Forms.ListBox()
        Me.txtAssetType = New System.Windows.Forms.TextBox()
        Me.chkUseDates = New System.Windows.Forms.CheckBox()
        Me.btnAddAssetType = New System.Windows.Forms.Button()
        Me.btnDeleteAssetType = New System.Windows.Forms.Button()
        Me.btnUpdateDates = New System.Windows.Forms.Button()
        Me.lvQualifications = New System.Windows.Forms.ListView()
        Me.txtQualification = New System.Windows.Forms.TextBox()
        Me.btnAddQualification = New System.Windows.Forms.Button()
        Me.btnRemoveQualification = New System.Windows.Forms.Button()
        Me.lvUsers = New System.Windows.Forms.ListView()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.chkIsAdmin = New System.Windows.Forms.CheckBox()
        Me.btnSaveUser = New System.Windows.Forms.Button()
        Me.btnDeleteUser = New System.Windows.Forms.Button()
        Me.lblLogInNeeded = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chQualification = New System.Windows.Forms.ColumnHeader()
        Me.chUserID = New System.Windows.Forms.ColumnHeader()
        Me.chFirstName = New System.Windows.Forms.ColumnHeader()
        Me.chLastName = New System.Windows.Forms.ColumnHeader()
        Me.chIsAdmin = New System.Windows.Forms.ColumnHeader()
        Me.tcSetup.SuspendLayout()
        Me.tpDatabase.SuspendLayout()
        Me.tpReader.SuspendLayout()
        Me.tpLocations.SuspendLayout()
        Me.tpAssetTypes.SuspendLayout()
        Me.tpQualifications.SuspendLayout()
        Me.tpUsers.SuspendLayout()
        CType(Me.nudInventoryAntennaPower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCheckOutWindowAntennaPower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcSetup
        '
        Me.tcSetup.Controls.Add(Me.tpDatabase)
        Me.tcSetup.Controls.Add(Me.tpReader)
        Me.tcSetup.Controls.Add(Me.tpLocations)
        Me.tcSetup.Controls.Add(Me.tpAssetTypes)
        Me.tcSetup.Controls.Add(Me.tpQualifications)
        Me.tcSetup.Controls.Add(Me.tpUsers)
        Me.tcSetup.Location = New System.Drawing.Point(12, 12)
        Me.tcSetup.Name = "tcSetup"
        Me.tcSetup.SelectedIndex = 0
        Me.tcSetup.Size = New System.Drawing.Size(536, 360)
        Me.tcSetup.TabIndex = 0
        '
        'tpDatabase
        '
        Me.tpDatabase.Controls.Add(Me.btnBackUp)
        Me.tpDatabase.Controls.Add(Me.txtBackUpLocation)
        Me.tpDatabase.Controls.Add(Me.Label6)
        Me.tpDatabase.Controls.Add(Me.txtSQLCEFileLocation)
        Me.tpDatabase.Controls.Add(Me.Label5)
        Me.tpDatabase.Controls.Add(Me.txtDBPassWord)
        Me.tpDatabase.Controls.Add(Me.Label4)
        Me.tpDatabase.Controls.Add(Me.txtDBUserID)
        Me.tpDatabase.Controls.Add(Me.Label3)
        Me.tpDatabase.Controls.Add(Me.txtDBName)
        Me.tpDatabase.Controls.Add(Me.Label2)
        Me.tpDatabase.Controls.Add(Me.txtDBServerName)
        Me.tpDatabase.Controls.Add(Me.Label1)
        Me.tpDatabase.Location = New System.Drawing.Point(4, 22)
        Me.tpDatabase.Name = "tpDatabase"
        Me.tpDatabase.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDatabase.Size = New System.Drawing.Size(528, 334)
        Me.tpDatabase.TabIndex = 0
        Me.tpDatabase.Text = "Database"
        Me.tpDatabase.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server:"
        '
        'txtDBServerName
        '
        Me.txtDBServerName.Location = New System.Drawing.Point(170, 12)
        Me.txtDBServerName.Name = "txtDBServerName"
        Me.txtDBServerName.Size = New System.Drawing.Size(250, 20)
        Me.txtDBServerName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Database:"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(170, 38)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(250, 20)
        Me.txtDBName.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 20)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "User ID:"
        '
        'txtDBUserID
        '
        Me.txtDBUserID.Location = New System.Drawing.Point(170, 64)
        Me.txtDBUserID.Name = "txtDBUserID"
        Me.txtDBUserID.Size = New System.Drawing.Size(250, 20)
        Me.txtDBUserID.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Password:"
        '
        'txtDBPassWord
        '
        Me.txtDBPassWord.Location = New System.Drawing.Point(170, 90)
        Me.txtDBPassWord.Name = "txtDBPassWord"
        Me.txtDBPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDBPassWord.Size = New System.Drawing.Size(250, 20)
        Me.txtDBPassWord.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Mobile database file:"
        '
        'txtSQLCEFileLocation
        '
        Me.txtSQLCEFileLocation.Location = New System.Drawing.Point(170, 116)
        Me.txtSQLCEFileLocation.Name = "txtSQLCEFileLocation"
        Me.txtSQLCEFileLocation.Size = New System.Drawing.Size(340, 20)
        Me.txtSQLCEFileLocation.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 20)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Backup location:"
        '
        'txtBackUpLocation
        '
        Me.txtBackUpLocation.Location = New System.Drawing.Point(170, 142)
        Me.txtBackUpLocation.Name = "txtBackUpLocation"
        Me.txtBackUpLocation.Size = New System.Drawing.Size(340, 20)
        Me.txtBackUpLocation.TabIndex = 11
        '
        'btnBackUp
        '
        Me.btnBackUp.Location = New System.Drawing.Point(170, 170)
        Me.btnBackUp.Name = "btnBackUp"
        Me.btnBackUp.Size = New System.Drawing.Size(140, 30)
        Me.btnBackUp.TabIndex = 12
        Me.btnBackUp.Text = "Back Up Database"
        Me.btnBackUp.UseVisualStyleBackColor = True
        '
        'tpReader
        '
        Me.tpReader.Controls.Add(Me.nudCheckOutWindowAntennaPower)
        Me.tpReader.Controls.Add(Me.Label11)
        Me.tpReader.Controls.Add(Me.nudInventoryAntennaPower)
        Me.tpReader.Controls.Add(Me.Label10)
        Me.tpReader.Controls.Add(Me.chkL400UseUSB)
        Me.tpReader.Controls.Add(Me.txtL400IPAddress)
        Me.tpReader.Controls.Add(Me.Label9)
        Me.tpReader.Controls.Add(Me.btnCheckReader)
        Me.tpReader.Controls.Add(Me.txtS002ComPort)
        Me.tpReader.Controls.Add(Me.Label8)
        Me.tpReader.Controls.Add(Me.cboReaderType)
        Me.tpReader.Controls.Add(Me.Label7)
        Me.tpReader.Location = New System.Drawing.Point(4, 22)
        Me.tpReader.Name = "tpReader"
        Me.tpReader.Padding = New System.Windows.Forms.Padding(3)
        Me.tpReader.Size = New System.Drawing.Size(528, 334)
        Me.tpReader.TabIndex = 1
        Me.tpReader.Text = "Reader"
        Me.tpReader.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 20)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Reader type:"
        '
        'cboReaderType
        '
        Me.cboReaderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReaderType.FormattingEnabled = True
        Me.cboReaderType.Items.AddRange(New Object() {"S002", "L400"})
        Me.cboReaderType.Location = New System.Drawing.Point(170, 12)
        Me.cboReaderType.Name = "cboReaderType"
        Me.cboReaderType.Size = New System.Drawing.Size(100, 21)
        Me.cboReaderType.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 20)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "S002 COM port:"
        '
        'txtS002ComPort
        '
        Me.txtS002ComPort.Location = New System.Drawing.Point(170, 38)
        Me.txtS002ComPort.Name = "txtS002ComPort"
        Me.txtS002ComPort.Size = New System.Drawing.Size(100, 20)
        Me.txtS002ComPort.TabIndex = 3
        '
        'btnCheckReader
        '
        Me.btnCheckReader.Location = New System.Drawing.Point(280, 36)
        Me.btnCheckReader.Name = "btnCheckReader"
        Me.btnCheckReader.Size = New System.Drawing.Size(100, 24)
        Me.btnCheckReader.TabIndex = 4
        Me.btnCheckReader.Text = "Check Reader"
        Me.btnCheckReader.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(150, 20)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "L400 IP address:"
        '
        'txtL400IPAddress
        '
        Me.txtL400IPAddress.Location = New System.Drawing.Point(170, 64)
        Me.txtL400IPAddress.Name = "txtL400IPAddress"
        Me.txtL400IPAddress.Size = New System.Drawing.Size(150, 20)
        Me.txtL400IPAddress.TabIndex = 6
        '
        'chkL400UseUSB
        '
        Me.chkL400UseUSB.Location = New System.Drawing.Point(170, 90)
        Me.chkL400UseUSB.Name = "chkL400UseUSB"
        Me.chkL400UseUSB.Size = New System.Drawing.Size(150, 20)
        Me.chkL400UseUSB.TabIndex = 7
        Me.chkL400UseUSB.Text = "L400 uses USB"
        Me.chkL400UseUSB.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 119)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(150, 20)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Inventory antenna power:"
        '
        'nudInventoryAntennaPower
        '
        Me.nudInventoryAntennaPower.Location = New System.Drawing.Point(170, 116)
        Me.nudInventoryAntennaPower.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudInventoryAntennaPower.Name = "nudInventoryAntennaPower"
        Me.nudInventoryAntennaPower.Size = New System.Drawing.Size(100, 20)
        Me.nudInventoryAntennaPower.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 145)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(150, 20)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Check-out window power:"
        '
        'nudCheckOutWindowAntennaPower
        '
        Me.nudCheckOutWindowAntennaPower.Location = New System.Drawing.Point(170, 142)
        Me.nudCheckOutWindowAntennaPower.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudCheckOutWindowAntennaPower.Name = "nudCheckOutWindowAntennaPower"
        Me.nudCheckOutWindowAntennaPower.Size = New System.Drawing.Size(100, 20)
        Me.nudCheckOutWindowAntennaPower.TabIndex = 11
        '
        'tpLocations
        '
        Me.tpLocations.Controls.Add(Me.btnRemoveLocation)
        Me.tpLocations.Controls.Add(Me.btnAddLocation)
        Me.tpLocations.Controls.Add(Me.txtLocation)
        Me.tpLocations.Controls.Add(Me.lstLocations)
        Me.tpLocations.Location = New System.Drawing.Point(4, 22)
        Me.tpLocations.Name = "tpLocations"
        Me.tpLocations.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLocations.Size = New System.Drawing.Size(528, 334)
        Me.tpLocations.TabIndex = 2
        Me.tpLocations.Text = "Locations"
        Me.tpLocations.UseVisualStyleBackColor = True
        '
        'lstLocations
        '
        Me.lstLocations.FormattingEnabled = True
        Me.lstLocations.Location = New System.Drawing.Point(12, 12)
        Me.lstLocations.Name = "lstLocations"
        Me.lstLocations.Size = New System.Drawing.Size(250, 303)
        Me.lstLocations.TabIndex = 0
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(280, 12)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(200, 20)
        Me.txtLocation.TabIndex = 1
        '
        'btnAddLocation
        '
        Me.btnAddLocation.Location = New System.Drawing.Point(280, 38)
        Me.btnAddLocation.Name = "btnAddLocation"
        Me.btnAddLocation.Size = New System.Drawing.Size(90, 26)
        Me.btnAddLocation.TabIndex = 2
        Me.btnAddLocation.Text = "Add"
        Me.btnAddLocation.UseVisualStyleBackColor = True
        '
        'btnRemoveLocation
        '
        Me.btnRemoveLocation.Location = New System.Drawing.Point(280, 70)
        Me.btnRemoveLocation.Name = "btnRemoveLocation"
        Me.btnRemoveLocation.Size = New System.Drawing.Size(90, 26)
        Me.btnRemoveLocation.TabIndex = 3
        Me.btnRemoveLocation.Text = "Remove"
        Me.btnRemoveLocation.UseVisualStyleBackColor = True
        '
        'tpAssetTypes
        '
        Me.tpAssetTypes.Controls.Add(Me.btnUpdateDates)
        Me.tpAssetTypes.Controls.Add(Me.btnDeleteAssetType)
        Me.tpAssetTypes.Controls.Add(Me.btnAddAssetType)
        Me.tpAssetTypes.Controls.Add(Me.chkUseDates)
        Me.tpAssetTypes.Controls.Add(Me.txtAssetType)
        Me.tpAssetTypes.Controls.Add(Me.lstAssetTypes)
        Me.tpAssetTypes.Location = New System.Drawing.Point(4, 22)
        Me.tpAssetTypes.Name = "tpAssetTypes"
        Me.tpAssetTypes.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAssetTypes.Size = New System.Drawing.Size(528, 334)
        Me.tpAssetTypes.TabIndex = 3
        Me.tpAssetTypes.Text = "Asset Types"
        Me.tpAssetTypes.UseVisualStyleBackColor = True
        '
        'lstAssetTypes
        '
        Me.lstAssetTypes.FormattingEnabled = True
        Me.lstAssetTypes.Location = New System.Drawing.Point(12, 12)
        Me.lstAssetTypes.Name = "lstAssetTypes"
        Me.lstAssetTypes.Size = New System.Drawing.Size(250, 303)
        Me.lstAssetTypes.TabIndex = 0
        '
        'txtAssetType
        '
        Me.txtAssetType.Location = New System.Drawing.Point(280, 12)
        Me.txtAssetType.Name = "txtAssetType"
        Me.txtAssetType.Size = New System.Drawing.Size(200, 20)
        Me.txtAssetType.TabIndex = 1
        '
        'chkUseDates
        '
        Me.chkUseDates.Location = New System.Drawing.Point(280, 38)
        Me.chkUseDates.Name = "chkUseDates"
        Me.chkUseDates.Size = New System.Drawing.Size(200, 20)
        Me.chkUseDates.TabIndex = 2
        Me.chkUseDates.Text = "Uses dates"
        Me.chkUseDates.UseVisualStyleBackColor = True
        '
        'btnAddAssetType
        '
        Me.btnAddAssetType.Location = New System.Drawing.Point(280, 64)
        Me.btnAddAssetType.Name = "btnAddAssetType"
        Me.btnAddAssetType.Size = New System.Drawing.Size(90, 26)
        Me.btnAddAssetType.TabIndex = 3
        Me.btnAddAssetType.Text = "Add"
        Me.btnAddAssetType.UseVisualStyleBackColor = True
        '
        'btnDeleteAssetType
        '
        Me.btnDeleteAssetType.Location = New System.Drawing.Point(280, 96)
        Me.btnDeleteAssetType.Name = "btnDeleteAssetType"
        Me.btnDeleteAssetType.Size = New System.Drawing.Size(90, 26)
        Me.btnDeleteAssetType.TabIndex = 4
        Me.btnDeleteAssetType.Text = "Delete"
        Me.btnDeleteAssetType.UseVisualStyleBackColor = True
        '
        'btnUpdateDates
        '
        Me.btnUpdateDates.Location = New System.Drawing.Point(280, 150)
        Me.btnUpdateDates.Name = "btnUpdateDates"
        Me.btnUpdateDates.Size = New System.Drawing.Size(140, 30)
        Me.btnUpdateDates.TabIndex = 5
        Me.btnUpdateDates.Text = "Update Asset Dates"
        Me.btnUpdateDates.UseVisualStyleBackColor = True
        '
        'tpQualifications
        '
        Me.tpQualifications.Controls.Add(Me.btnRemoveQualification)
        Me.tpQualifications.Controls.Add(Me.btnAddQualification)
        Me.tpQualifications.Controls.Add(Me.txtQualification)
        Me.tpQualifications.Controls.Add(Me.lvQualifications)
        Me.tpQualifications.Location = New System.Drawing.Point(4, 22)
        Me.tpQualifications.Name = "tpQualifications"
        Me.tpQualifications.Padding = New System.Windows.Forms.Padding(3)
        Me.tpQualifications.Size = New System.Drawing.Size(528, 334)
        Me.tpQualifications.TabIndex = 4
        Me.tpQualifications.Text = "Qualifications"
        Me.tpQualifications.UseVisualStyleBackColor = True
        '
        'lvQualifications
        '
        Me.lvQualifications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chQualification})
        Me.lvQualifications.FullRowSelect = True
        Me.lvQualifications.HideSelection = False
        Me.lvQualifications.Location = New System.Drawing.Point(12, 12)
        Me.lvQualifications.MultiSelect = False
        Me.lvQualifications.Name = "lvQualifications"
        Me.lvQualifications.Size = New System.Drawing.Size(250, 303)
        Me.lvQualifications.TabIndex = 0
        Me.lvQualifications.UseCompatibleStateImageBehavior = False
        Me.lvQualifications.View = System.Windows.Forms.View.Details
        '
        'txtQualification
        '
        Me.txtQualification.Location = New System.Drawing.Point(280, 12)
        Me.txtQualification.Name = "txtQualification"
        Me.txtQualification.Size = New System.Drawing.Size(200, 20)
        Me.txtQualification.TabIndex = 1
        '
        'btnAddQualification
        '
        Me.btnAddQualification.Location = New System.Drawing.Point(280, 38)
        Me.btnAddQualification.Name = "btnAddQualification"
        Me.btnAddQualification.Size = New System.Drawing.Size(90, 26)
        Me.btnAddQualification.TabIndex = 2
        Me.btnAddQualification.Text = "Add"
        Me.btnAddQualification.UseVisualStyleBackColor = True
        '
        'btnRemoveQualification
        '
        Me.btnRemoveQualification.Location = New System.Drawing.Point(280, 70)
        Me.btnRemoveQualification.Name = "btnRemoveQualification"
        Me.btnRemoveQualification.Size = New System.Drawing.Size(90, 26)
        Me.btnRemoveQualification.TabIndex = 3
        Me.btnRemoveQualification.Text = "Remove"
        Me.btnRemoveQualification.UseVisualStyleBackColor = True
        '
        'tpUsers
        '
        Me.tpUsers.Controls.Add(Me.btnDeleteUser)
        Me.tpUsers.Controls.Add(Me.btnSaveUser)
        Me.tpUsers.Controls.Add(Me.chkIsAdmin)
        Me.tpUsers.Controls.Add(Me.txtLastName)
        Me.tpUsers.Controls.Add(Me.Label15)
        Me.tpUsers.Controls.Add(Me.txtFirstName)
        Me.tpUsers.Controls.Add(Me.Label14)
        Me.tpUsers.Controls.Add(Me.txtPassword)
        Me.tpUsers.Controls.Add(Me.Label13)
        Me.tpUsers.Controls.Add(Me.txtUserID)
        Me.tpUsers.Controls.Add(Me.Label12)
        Me.tpUsers.Controls.Add(Me.lvUsers)
        Me.tpUsers.Location = New System.Drawing.Point(4, 22)
        Me.tpUsers.Name = "tpUsers"
        Me.tpUsers.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUsers.Size = New System.Drawing.Size(528, 334)
        Me.tpUsers.TabIndex = 5
        Me.tpUsers.Text = "Users"
        Me.tpUsers.UseVisualStyleBackColor = True
        '
        'lvUsers
        '
        Me.lvUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chUserID, Me.chFirstName, Me.chLastName, Me.chIsAdmin})
        Me.lvUsers.FullRowSelect = True
        Me.lvUsers.HideSelection = False
        Me.lvUsers.Location = New System.Drawing.Point(12, 12)
        Me.lvUsers.MultiSelect = False
        Me.lvUsers.Name = "lvUsers"
        Me.lvUsers.Size = New System.Drawing.Size(300, 303)
        Me.lvUsers.TabIndex = 0
        Me.lvUsers.UseCompatibleStateImageBehavior = False
        Me.lvUsers.View = System.Windows.Forms.View.Details
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(320, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(75, 20)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "User ID:"
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(400, 12)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(110, 20)
        Me.txtUserID.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(320, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(75, 20)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(400, 38)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(110, 20)
        Me.txtPassword.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(320, 67)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(75, 20)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "First name:"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(400, 64)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(110, 20)
        Me.txtFirstName.TabIndex = 6
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(320, 93)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(75, 20)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "Last name:"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(400, 90)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(110, 20)
        Me.txtLastName.TabIndex = 8
        '
        'chkIsAdmin
        '
        Me.chkIsAdmin.Location = New System.Drawing.Point(400, 116)
        Me.chkIsAdmin.Name = "chkIsAdmin"
        Me.chkIsAdmin.Size = New System.Drawing.Size(110, 20)
        Me.chkIsAdmin.TabIndex = 9
        Me.chkIsAdmin.Text = "Administrator"
        Me.chkIsAdmin.UseVisualStyleBackColor = True
        '
        'btnSaveUser
        '
        Me.btnSaveUser.Location = New System.Drawing.Point(400, 142)
        Me.btnSaveUser.Name = "btnSaveUser"
        Me.btnSaveUser.Size = New System.Drawing.Size(110, 26)
        Me.btnSaveUser.TabIndex = 10
        Me.btnSaveUser.Text = "Save User"
        Me.btnSaveUser.UseVisualStyleBackColor = True
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.Location = New System.Drawing.Point(400, 174)
        Me.btnDeleteUser.Name = "btnDeleteUser"
        Me.btnDeleteUser.Size = New System.Drawing.Size(110, 26)
        Me.btnDeleteUser.TabIndex = 11
        Me.btnDeleteUser.Text = "Delete User"
        Me.btnDeleteUser.UseVisualStyleBackColor = True
        '
        'chQualification
        '
        Me.chQualification.Text = "Qualification"
        Me.chQualification.Width = 220
        '
        'chUserID
        '
        Me.chUserID.Text = "User ID"
        Me.chUserID.Width = 70
        '
        'chFirstName
        '
        Me.chFirstName.Text = "First Name"
        Me.chFirstName.Width = 80
        '
        'chLastName
        '
        Me.chLastName.Text = "Last Name"
        Me.chLastName.Width = 80
        '
        'chIsAdmin
        '
        Me.chIsAdmin.Text = "Admin"
        Me.chIsAdmin.Width = 50
        '
        'lblLogInNeeded
        '
        Me.lblLogInNeeded.Location = New System.Drawing.Point(12, 380)
        Me.lblLogInNeeded.Name = "lblLogInNeeded"
        Me.lblLogInNeeded.Size = New System.Drawing.Size(350, 30)
        Me.lblLogInNeeded.TabIndex = 1
        Me.lblLogInNeeded.Text = "Locations, asset types, qualifications, users, the backup and asset dates need a logged-in administrator."
        Me.lblLogInNeeded.Visible = False
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(380, 380)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 30)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(468, 380)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 30)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSetup
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 420)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblLogInNeeded)
        Me.Controls.Add(Me.tcSetup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setup"
        Me.tcSetup.ResumeLayout(False)
        Me.tpDatabase.ResumeLayout(False)
        Me.tpDatabase.PerformLayout()
        Me.tpReader.ResumeLayout(False)
        Me.tpReader.PerformLayout()
        Me.tpLocations.ResumeLayout(False)
        Me.tpLocations.PerformLayout()
        Me.tpAssetTypes.ResumeLayout(False)
        Me.tpAssetTypes.PerformLayout()
        Me.tpQualifications.ResumeLayout(False)
        Me.tpQualifications.PerformLayout()
        Me.tpUsers.ResumeLayout(False)
        Me.tpUsers.PerformLayout()
        CType(Me.nudInventoryAntennaPower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCheckOutWindowAntennaPower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcSetup As System.Windows.Forms.TabControl
    Friend WithEvents tpDatabase As System.Windows.Forms.TabPage
    Friend WithEvents tpReader As System.Windows.Forms.TabPage
    Friend WithEvents tpLocations As System.Windows.Forms.TabPage
    Friend WithEvents tpAssetTypes As System.Windows.Forms.TabPage
    Friend WithEvents tpQualifications As System.Windows.Forms.TabPage
    Friend WithEvents tpUsers As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDBServerName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDBUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDBPassWord As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSQLCEFileLocation As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBackUpLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnBackUp As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboReaderType As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtS002ComPort As System.Windows.Forms.TextBox
    Friend WithEvents btnCheckReader As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtL400IPAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkL400UseUSB As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents nudInventoryAntennaPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents nudCheckOutWindowAntennaPower As System.Windows.Forms.NumericUpDown
    Friend WithEvents lstLocations As System.Windows.Forms.ListBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Friend WithEvents btnAddLocation As System.Windows.Forms.Button
    Friend WithEvents btnRemoveLocation As System.Windows.Forms.Button
    Friend WithEvents lstAssetTypes As System.Windows.Forms.ListBox
    Friend WithEvents txtAssetType As System.Windows.Forms.TextBox
    Friend WithEvents chkUseDates As System.Windows.Forms.CheckBox
    Friend WithEvents btnAddAssetType As System.Windows.Forms.Button
    Friend WithEvents btnDeleteAssetType As System.Windows.Forms.Button
    Friend WithEvents btnUpdateDates As System.Windows.Forms.Button
    Friend WithEvents lvQualifications As System.Windows.Forms.ListView
    Friend WithEvents txtQualification As System.Windows.Forms.TextBox
    Friend WithEvents btnAddQualification As System.Windows.Forms.Button
    Friend WithEvents btnRemoveQualification As System.Windows.Forms.Button
    Friend WithEvents lvUsers As System.Windows.Forms.ListView
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents chkIsAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveUser As System.Windows.Forms.Button
    Friend WithEvents btnDeleteUser As System.Windows.Forms.Button
    Friend WithEvents lblLogInNeeded As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chQualification As System.Windows.Forms.ColumnHeader
    Friend WithEvents chUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFirstName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLastName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chIsAdmin As System.Windows.Forms.ColumnHeader
End Class
