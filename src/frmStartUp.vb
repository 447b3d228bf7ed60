' Runs the desktop program's main menu: on load it registers the synchronized tables, upgrades
' settings, starts logging, chooses the main SQL Server database or the local SQL CE file, and
' requires a login before any button can be used. The buttons open modal forms, and several of
' them are limited to administrators. Handheld sync writes qualifications, employees and assets as
' XML files under DeskTopDirectory and copies them to the device through the ActiveSync manager.
' It then pulls back NewUserQuals.XML and AssetUpdates.XML, loads them into the database and moves
' them into a BackUp folder. Load must finish first, because the handlers read UserSec or SysMgr,
' and Load is what creates them.
Imports OpenNETCF.Net
Imports System.ComponentModel
Imports NapexCommon
Imports NorthernApex
Imports Microsoft.VisualBasic

Public Class frmStartUp
    ''' <summary>
    ''' Set by SynchHandheld when a sync starts, and read afterwards by SendToHandHeld and by the
    ''' step that pulls files back, so neither of those can run before SynchHandheld has assigned
    ''' it.
    ''' </summary>
    Private mAsyncManager As ActiveSyncManager


    Private Sub btnInventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInventory.Click
        ' Using disposes the modal form however it is closed; the dialog result is read, but
        ' nothing on this menu changes with it.
        Dim f As New frmInventory
        Try
            Using f
                If f.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    f.Close()
                End If
            End Using
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub btnCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckOut.Click
        Dim f As New frmCheckInOut
        Try
            Using f
                If f.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    f.Close()


                End If
            End Using

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Tag initialization is open only to administrators; CurrentUser is the account set by the
    ''' login in frmStartUp_Load.
    ''' </summary>
    Private Sub btnInitialization_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitialization.Click
        Dim f As New frmTagAssociation
        Try
            If UserSec.CurrentUser.IsAdmin Then
                Using f
                    If f.ShowDialog() = Windows.Forms.DialogResult.OK Then

                        f.Close()
                    End If
                End Using
            Else
                MsgBox("You must be an administrator to Initialize Tags")
            End If

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Setup is open only to administrators; no action follows an OK result because the setup form
    ''' applies its own changes.
    ''' </summary>
    Private Sub btnSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetup.Click
        Try
            If UserSec.CurrentUser.IsAdmin Then
                Dim f As New frmSetup
                Using f
                    If f.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    End If
                End Using
            Else
                MsgBox("You must be an administrator to go into Setup")
            End If

        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    Private Sub btnReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReports.Click
        ' The three reports of the links below the button, offered under it.
        Dim mnuReports As New ContextMenuStrip
        ' The lambdas pass the button as sender and Nothing as the event args; the link handlers
        ' never read e, so this is enough to run them.
        mnuReports.Items.Add(llCurrentInventory.Text, Nothing, Sub() llCurrentInventory_LinkClicked(sender, Nothing))
        mnuReports.Items.Add(LinkLabel1.Text, Nothing, Sub() LinkLabel1_LinkClicked(sender, Nothing))
        mnuReports.Items.Add(llLocationReport.Text, Nothing, Sub() llLocationReport_LinkClicked(sender, Nothing))
        ' Showing the menu at the button's height places it directly under the button's lower left
        ' corner.
        mnuReports.Show(btnReports, 0, btnReports.Height)
    End Sub

    ''' <summary>
    ''' Runs in this order: register tables, upgrade settings, start logging, set up on first run,
    ''' pick a database, build UserSec, log in, handle an expired password, create SysMgr, show the
    ''' connection status. A failed login reaches an End statement, which stops the whole process
    ''' rather than just closing the form.
    ''' </summary>
    Private Sub frmStartUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'These tables are used by the frmCheckInOut frmInventory and frmSynch - They are added so that they can be synchronized to the SQLMobile db if they are added, edited, reconciled etc.
            DBTables.Add("AssetQualXRef")
            DBTables.Add("Assets")
            DBTables.Add("AssetTypes")
            DBTables.Add("EmployeeQualXRef")
            DBTables.Add("Employees")
            DBTables.Add("InventoryDetail")
            DBTables.Add("InventoryMaster")
            DBTables.Add("Locations")
            DBTables.Add("Qualifications")
            DBTables.Add("TagAssociation")
            DBTables.Add("Users")
            DBTables.Add("ActionLog")

            'Upgrade the user settings once - the "Settings Upgraded" flag keeps the upgrade from running again and resetting the settings
            Try
                If My.Settings.SettingsUpgraded = False Then
                    My.Settings.Upgrade()
                    My.Settings.SettingsUpgraded = True
                    My.Settings.Save()
                End If

            Catch ex As Exception
                ' A failure in the settings upgrade is absorbed here so that startup carries on.
                Application.DoEvents()
            End Try


            'Attach the logging file to the application
            Logger.AppLogger.Clear()
            ' Clearing first means a second run of this handler, as btnWorkDisconnected_Click
            ' does, replaces the file and debug loggers instead of adding a second pair.
            Logger.AppLogger.Add(New Logger.FileLogger(Logger.LogLevel.Debug))
            Logger.AppLogger.Add(New Logger.DebugLogger(Logger.LogLevel.Debug))
            ' Logs the assembly title and version at Debug level through every logger just added.
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Debug, "Starting: {0} v{1}", My.Application.Info.Title, My.Application.Info.Version)

            ' Both settings empty means a first run with nothing configured, so setup is shown
            ' before any connection is tried.
            If My.Settings.SQLConnectionString = "" AndAlso My.Settings.DBName = "" Then
                Using f As New frmSetup
                    f.ShowDialog()

                End Using
            End If
            'Test the DB Connection - If that fails, then look for the mobile DB
            If DBConnectionGood(My.Settings.SQLConnectionString) = False Then
                'Looks like they can't connect to the database - Check for the mobile connection
                If System.IO.File.Exists(My.Settings.SQLCEFileLocation) = False Then
                    'No Local DB - Go into setup
                    MsgBox("Can't connect to database - Going into Setup")
                    Using f As New frmSetup
                        f.ShowDialog()
                    End Using
                Else
                    'Mobile DB found, ask user if they want to work disconnected
                    If MsgBox("Can't find main database, but mobile database found on local machine.  Would you like to work disonnected?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' This shared flag decides which database UserSecurity is built on below.
                        ' It is never set back to False in this form, so once it is set, later
                        ' runs of Load keep using the mobile file.
                        WORKING_DISCONNECTED = True
                    Else
                        'User declined working disconnected - Go into setup
                        Using f As New frmSetup
                            f.ShowDialog()
                        End Using
                    End If
                End If
            End If

            If WORKING_DISCONNECTED Then
                ' For SQL CE the connection string is built from the file path alone, for example
                ' "Data Source=" plus the path plus ";".
                UserSec = New UserSecurity("Data Source=" & My.Settings.SQLCEFileLocation & ";", DataAccess.enumDBType.SQLCe)
            Else
                UserSec = New UserSecurity(My.Settings.SQLConnectionString, DataAccess.enumDBType.SQLServer)
            End If

            'Create Admin User if there are no users
            Try
                ' The admin account is created only when the user table is empty, so a new
                ' database can still be logged into. Any error while counting or saving is ignored
                ' and the login form is still shown.
                If UserSec.UserCount = 0 Then
                    Dim AdminUser As New User("Admin", "12345678")
                    AdminUser.IsAdmin = True
                    AdminUser.FirstName = "Admin"
                    AdminUser.LastName = "Nimda"
                    UserSec.SaveUser(AdminUser)
                End If
            Catch ex As Exception

            End Try
            Using f As New frmLogin(UserSec)
                f.ShowDialog()
            End Using

            If UserSec IsNot Nothing Then
                If UserSec.CurrentUser IsNot Nothing Then
                    ' A successful login leaves LoggedIn True; in every other case the branches
                    ' below either replace an expired password or end the program.
                    If UserSec.CurrentUser.LoggedIn = True Then
                        'do nothing - everything is dandy
                    ElseIf UserSec.CurrentUser.PassWordExpired Then
                        'Make them change their password
                        MsgBox("Password has expired.  Please click 'OK' to enter new password", , "Expired Password")
                        ' The new password is asked for twice, each time in a fresh frmPWEntry,
                        ' and the two entries are compared.
                        Dim nPW As String = "Enter New Password"
                        Dim pwe As New frmPWEntry(nPW)
                        pwe.ShowDialog()
                        Dim NewPW As String = pwe.PW
                        nPW = "Re-Enter Password"
                        pwe = New frmPWEntry(nPW)
                        pwe.ShowDialog()
                        Dim NewPW2 As String = pwe.PW
                        If NewPW <> NewPW2 Then
                            MsgBox("The passwords entered are not the same.  Please try again")
                            End
                        Else
                            ' pwe now holds the second entry, which has just been checked to equal
                            ' the first, so either value could be saved.
                            UserSec.CurrentUser.Password = pwe.PW
                            If Not UserSec.UpdateUser(UserSec.CurrentUser) Then
                                MsgBox("Couldn't update password.  Please try again")
                                End
                            End If

                        End If

                    Else
                        MsgBox("Couldn't verify user credentials.  " & vbCrLf & UserSec.Status)
                        End

                    End If
                Else
                    MsgBox("Couldn't verify user credentials.  Closing now")
                    End
                End If

            Else
                MsgBox("Couldn't verify user credentials.  Closing now")
                End
            End If
            ' SysMgr is created only after a valid login; the sync, report and disconnected-work
            ' handlers all reach the database through SysMgr.DBMgr.
            SysMgr = New SystemManager

            ' The status label always becomes visible: yellow on dark blue for the mobile
            ' database, black on white for the main one.
            If WORKING_DISCONNECTED = True Then
                lblConnectionStatus.Visible = True
                lblConnectionStatus.BackColor = System.Drawing.Color.DarkBlue
                lblConnectionStatus.ForeColor = Color.Yellow
                lblConnectionStatus.Text = "WORKING DISCONNECTED"
            Else
                lblConnectionStatus.Visible = True
                lblConnectionStatus.BackColor = System.Drawing.Color.White
                lblConnectionStatus.ForeColor = System.Drawing.Color.Black
                lblConnectionStatus.Text = "CONNECTED"
                'OK - Check for a mobile DB, and see if there are mobile records to sync on startup
                'Ask if they want to copy the records back
                If SysMgr.DBMgr.MobileRecordsToTransfer Then
                    ' Records waiting in the mobile database are pushed to the main one only when
                    ' connected and only if the user agrees.
                    If MsgBox("There are records that need to be transferred from the mobile database to the main database.  Would you like to do that now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        SysMgr.DBMgr.SyncMobileToMainDB()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Error starting up forms:  " & Utilities.getFullErrorMessage(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Opens and closes a SqlConnection to test the string. Any exception during Open becomes
    ''' False; an empty string, for example, throws when Open is called and so returns False.
    ''' </summary>
    Private Function DBConnectionGood(ByVal ConnString As String) As Boolean
        Try
            Try
                Using myCon As New SqlClient.SqlConnection
                    myCon.ConnectionString = ConnString
                    myCon.Open()
                    myCon.Close()
                End Using
                Return True
            Catch ex As SqlClient.SqlException
                Return False
            Catch ex As Exception
                Return False
            End Try
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub btnSynchHandHeld_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSynchHandHeld.Click
        ' Handheld sync is open only to administrators.
        If UserSec.CurrentUser.IsAdmin Then
            SynchHandheld()
        Else
            MsgBox("You must be an administrator to sync Handheld")
        End If

    End Sub

    ''' <summary>
    ''' Each stage has its own Try, so a failure while building one XML file is shown and the later
    ''' stages still run. The file-name variables start as bare names and are replaced by the full
    ''' paths that SendToFile returns.
    ''' </summary>
    Private Sub SynchHandheld()
        'Master Sync Routine
        'Push One
        'Qualifications
        'Employees
        'Current Asset List
        Try
            ' All three lists are read from the database before the device check, so a database
            ' error is reported by the outer handler at the end.
            Dim QualList As List(Of QualificationDefinition) = SysMgr.DBMgr.GetAllQualificationDefinitions
            Dim EmpList As List(Of EmployeeRecord) = SysMgr.DBMgr.GetAllEmployees
            Dim AssetList As List(Of AssetRecord) = SysMgr.DBMgr.GetAllAssets
            Dim AllQualsFileName As String = "AllQualifications.XML"
            Dim AllEmpsFileName As String = "AllEmployees.XML"
            Dim AllAssetsFileName As String = "AllAssets.XML"
            'Create All Qualification XML File
            Try

                mAsyncManager = ActiveSyncManager.GetInstance()

                ' Returning here, before any file is written, leaves the desktop folder and the
                ' device unchanged.
                If Not mAsyncManager.IsDevicePresent Then
                    MsgBox("Device is not present.  Please connect device and try again")
                    Exit Sub
                End If

                Dim xmlDoc As Xml.XmlDocument = NapexCommon.Utilities.setupXMLDocument
                ' Children are added under this element first; it becomes the document root only
                ' when it is appended after the loop.
                Dim pNode As Xml.XmlElement = xmlDoc.CreateElement("Qualifications")
                For Each eq As QualificationDefinition In QualList
                    Dim aNode As Xml.XmlNode = xmlDoc.CreateElement("Qualification")
                    Dim nd As Xml.XmlElement = xmlDoc.CreateElement("QualID")
                    nd.InnerText = eq.QualID.ToString
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("QualDescription")
                    nd.InnerText = eq.Description
                    aNode.AppendChild(nd)
                    pNode.AppendChild(aNode)

                Next
                'apply the root node to the document
                xmlDoc.AppendChild(pNode)
                ' The two-argument SendToFile overwrites any earlier AllQualifications.XML rather
                ' than appending to it.
                AllQualsFileName = SendToFile(AllQualsFileName, xmlDoc.OuterXml)

            Catch ex As Exception
                MsgBox("Synchronization Error:  " & Utilities.getFullErrorMessage(ex))
            End Try

            'Create All Employees XML file

            Try

                Dim xmlDoc As Xml.XmlDocument = NapexCommon.Utilities.setupXMLDocument
                Dim pNode As Xml.XmlElement = xmlDoc.CreateElement("Employees")
                Dim aNode As Xml.XmlNode = Nothing
                For Each eq As EmployeeRecord In EmpList
                    ' Each employee's qualifications are read separately by DB_ID and stored on
                    ' the record before it is written out.
                    eq.Qualifications = SysMgr.DBMgr.GetAllEmployeeQualifications(eq.DB_ID)
                    aNode = xmlDoc.CreateElement("Employee")
                    Dim nd As Xml.XmlElement = xmlDoc.CreateElement("EmployeeID")
                    nd.InnerText = eq.DB_ID.ToString
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("FullName")
                    nd.InnerText = eq.FullName
                    aNode.AppendChild(nd)
                    Dim nd2 As Xml.XmlElement = xmlDoc.CreateElement("TagID")
                    nd2.InnerText = eq.TagID.ToString
                    aNode.AppendChild(nd2)
                    ' The Qualifications element is appended even when the list is Nothing, so an
                    ' employee with no qualifications gets an empty element.
                    Dim pnd As Xml.XmlElement = xmlDoc.CreateElement("Qualifications")
                    If eq.Qualifications IsNot Nothing Then
                        For Each q As UserQualification In eq.Qualifications
                            Dim qnode As Xml.XmlElement = xmlDoc.CreateElement("Qual")
                            Dim qid As Xml.XmlElement = xmlDoc.CreateElement("QualID")
                            qid.InnerText = q.QualID.ToString
                            qnode.AppendChild(qid)
                            Dim qdes As Xml.XmlElement = xmlDoc.CreateElement("Description")
                            qdes.InnerText = q.QualDescription
                            qnode.AppendChild(qdes)
                            Dim qe As Xml.XmlElement = xmlDoc.CreateElement("Expires")
                            ' ToShortDateString uses the current culture's short date pattern, so
                            ' the date text depends on the machine's regional settings.
                            qe.InnerText = q.ExpirationDate.ToShortDateString
                            qnode.AppendChild(qe)
                            Dim qdate As Xml.XmlElement = xmlDoc.CreateElement("DateQualified")
                            qdate.InnerText = q.DateQualified.ToShortDateString
                            qnode.AppendChild(qdate)
                            pnd.AppendChild(qnode)
                        Next
                    End If

                    aNode.AppendChild(pnd)
                    If aNode IsNot Nothing Then
                        pNode.AppendChild(aNode)
                    End If


                Next
                xmlDoc.AppendChild(pNode)
                AllEmpsFileName = SendToFile(AllEmpsFileName, xmlDoc.OuterXml)
            Catch ex As Exception
                MsgBox("Error while creating employee XML file:  " & ex.Message)
            End Try

            'Create All Assets XML file

            Try

                Dim xmlDoc As Xml.XmlDocument = NapexCommon.Utilities.setupXMLDocument
                Dim pNode As Xml.XmlElement = xmlDoc.CreateElement("Assets")
                For Each eq As AssetRecord In AssetList
                    Dim aNode As Xml.XmlElement = xmlDoc.CreateElement("Asset")
                    Dim nd As Xml.XmlElement = xmlDoc.CreateElement("ASSETID")
                    nd.InnerText = eq.AssetID.ToString
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("TagID")
                    nd.InnerText = eq.TagID.ToString
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("AssetType")
                    nd.InnerText = eq.Type
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("Description")
                    nd.InnerText = eq.Description
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("SerialNumber")
                    nd.InnerText = eq.SerialNumber
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("CleanDate")
                    nd.InnerText = eq.CleaningDate.ToShortDateString
                    aNode.AppendChild(nd)
                    nd = xmlDoc.CreateElement("TestFireDate")
                    nd.InnerText = eq.TestFireDate.ToShortDateString
                    aNode.AppendChild(nd)
                    pNode.AppendChild(aNode)
                Next
                xmlDoc.AppendChild(pNode)
                ' False is passed explicitly here, which overwrites the file just as the
                ' two-argument overload does.
                AllAssetsFileName = SendToFile(AllAssetsFileName, xmlDoc.OuterXml, False)
            Catch ex As Exception
                MsgBox("Error while creating Asset XML File:  " & ex.Message)
            End Try

            'Copy files over to the device
            Try
                ' Files go in the order employees, qualifications, assets, and ConfirmReplace is
                ' False for each one.
                SendToHandHeld(AllEmpsFileName, False)

                SendToHandHeld(AllQualsFileName, False)
                SendToHandHeld(AllAssetsFileName, False)

            Catch ex As Exception
                MsgBox("Error sending files to the handheld:  " & ex.Message)
            End Try
            'Pull files off the handheld
            'NewUserQuals.XML
            'ASSETUPDATES.XML
            Try
                ' Building the path by plain concatenation depends on DeskTopDirectory ending in a
                ' backslash, which the SendToFile calls above ensure.
                Dim NewQualsFileName As String = DeskTopDirectory & "NewUserQuals.XML"
                ' The names are compared in upper case, so any spelling case of the two file names
                ' on the device matches. Each file is removed from the device once it has been
                ' copied.
                For Each s As String In mAsyncManager.ListHHFiles
                    If s.ToUpper = "NEWUSERQUALS.XML" Then
                        mAsyncManager.CopyFileToDesktop(s, True)
                        mAsyncManager.DeleteFileFromHandHeld(s)
                    End If
                    If s.ToUpper = "ASSETUPDATES.XML" Then
                        mAsyncManager.CopyFileToDesktop(s, True)
                        mAsyncManager.DeleteFileFromHandHeld(s)
                    End If
                Next
                'Need to Make sure that the correct directory by the name of "BackUp" exists and add it if not
                If Not System.IO.Directory.Exists(DeskTopDirectory & "BackUp") Then
                    System.IO.Directory.CreateDirectory(DeskTopDirectory & "BackUp")
                End If
                If System.IO.File.Exists(NewQualsFileName) Then
                    If LoadNewQualifications(NewQualsFileName) Then
                        ' The file is moved only when the load reports success. The timestamp runs
                        ' to milliseconds (yyyyMMddHHmmssfff, 17 digits), so repeated syncs do not
                        ' collide.
                        System.IO.File.Move(NewQualsFileName, DeskTopDirectory & "BackUp\" & "NewUserQuals_" & Format(Now, "yyyyMMddHHmmssfff") & ".XML")
                    End If
                End If


                'Asset Updates
                Dim AssetFileName As String = DeskTopDirectory & "AssetUpdates.XML"
                If System.IO.File.Exists(AssetFileName) Then
                    ' LoadAssetUpdates returns False only when it fails with an exception, and in
                    ' that case the file stays in place.
                    If LoadAssetUpdates(AssetFileName) Then
                        System.IO.File.Move(AssetFileName, DeskTopDirectory & "BackUp\" & "AssetUPdates_" & Format(Now, "yyyyMMddHHmmssfff") & ".XML")
                    End If
                End If

                MsgBox("Synchronization with handheld is complete")
                Exit Sub
            Catch ex As Exception
                MsgBox("Error while getting files from the handheld device:  " & ex.Message)
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox("Error synchronizing handheld:  " & NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Only the file name is used, and the copy is made from Globals.DeskTopDirectory, so
    ''' FullFileName must point into that folder. No Return is reached, so the result is always the
    ''' default False.
    ''' </summary>
    Private Function SendToHandHeld(ByVal FullFileName As String, ByVal ConfirmReplace As Boolean) As Boolean
        Try
            Dim FILENAME_WITHOUT_PATH As String = System.IO.Path.GetFileName(FullFileName)
            mAsyncManager.CopyFileToHandHeld(Globals.DeskTopDirectory, FILENAME_WITHOUT_PATH, ConfirmReplace)
        Catch ex As System.Exception
            ' Shown here, so that one file that can't be sent does not stop the others.
            MsgBox("Error sending files to the handheld:  " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The first child node of the document is read as the root. Each of its children is one asset,
    ''' and each field element inside it is matched by name without regard to case. Names not in the
    ''' list below are ignored, and fields that are missing keep the stored asset's values (those of a
    ''' new AssetRecord for an unknown AssetID), so the update keeps who holds the asset.
    ''' </summary>
    Public Function LoadAssetUpdates(ByVal FileName As String) As Boolean
        Dim xmlDoc As New Xml.XmlDocument
        ' With no resolver, external DTDs or entities referenced by the file are not fetched while
        ' it loads.
        xmlDoc.XmlResolver = Nothing
        Dim startNode As Xml.XmlElement = Nothing
        Dim assetRecNode As Xml.XmlElement = Nothing
        Dim ReturnMessage As String = ""
        Dim AssetCounter As Integer = 0
        Try
            If Not System.IO.File.Exists(FileName) Then
                MsgBox("Can't find file " & FileName)
                Exit Function
            End If
            xmlDoc.Load(FileName)
            startNode = xmlDoc.ChildNodes(0)
            For Each assetRecNode In startNode.ChildNodes
                Dim CurrentAssetRec As New AssetRecord
                'loop through each child node and read the asset values
                For Each crNode As Xml.XmlElement In assetRecNode.ChildNodes
                    Select Case crNode.Name.ToUpper
                        Case "ASSETID"
                            ' Find returns Nothing when no stored asset has this ID, and If() then
                            ' keeps the new record. Because the record is replaced here, an
                            ' AssetID that comes after a date element discards that date; for
                            ' example, a CleaningDate placed before AssetID 5 is lost. Text that
                            ' is not numeric makes CInt throw, which ends the whole file.
                            CurrentAssetRec = If(SysMgr.DBMgr.GetAllAssets.Find(Function(a) a.AssetID = CInt(crNode.InnerText)), CurrentAssetRec)
                            CurrentAssetRec.AssetID = crNode.InnerText
                        Case "CLEANINGDATE"
                            ' The text is converted to a date with the current culture, and text
                            ' that cannot be parsed throws, which stops processing of the
                            ' remaining assets.
                            CurrentAssetRec.CleaningDate = crNode.InnerText
                        Case "INSPECTIONDATE"
                            CurrentAssetRec.InspectionDate = crNode.InnerText
                        Case "TESTFIREDATE"
                            CurrentAssetRec.TestFireDate = crNode.InnerText
                    End Select
                Next
                ' A failed update does not stop the loop; it is counted out and named in the
                ' message shown afterwards.
                If SysMgr.DBMgr.UpdateAsset(CurrentAssetRec) Then
                    AssetCounter = AssetCounter + 1
                Else


                    ReturnMessage = ReturnMessage & "Error updating asset " & CurrentAssetRec.AssetID.ToString & vbCrLf
                End If
            Next
            ' The count goes first, followed by one line for each asset that failed.
            ReturnMessage = AssetCounter.ToString & " Assets updated" & vbCrLf & ReturnMessage
            MsgBox(ReturnMessage)
            ' Returns True once the loop completes, even if some assets failed, so the caller
            ' still moves the file into BackUp.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Returns the full path written. On any exception it shows a message and returns Nothing, and
    ''' callers then pass that on as the file name.
    ''' </summary>
    Public Function SendToFile(ByVal FileName As String, ByVal Data As String, ByVal Append As Boolean) As String
        Dim dt As DateTime = DateTime.Now
        Try
            ' DeskTopDirectory is shared and is changed here to end in a backslash, so later
            ' concatenations elsewhere in this form rely on this call having run; for example "D"
            ' becomes "D\".
            If Not DeskTopDirectory.EndsWith("\") Then DeskTopDirectory = DeskTopDirectory & "\"
            If Not System.IO.Directory.Exists(DeskTopDirectory) Then
                System.IO.Directory.CreateDirectory(DeskTopDirectory)
            End If
            If Append Then
                System.IO.File.AppendAllText(DeskTopDirectory & FileName, Data)
            Else
                System.IO.File.WriteAllText(DeskTopDirectory & FileName, Data)
            End If

            Return DeskTopDirectory & FileName
        Catch ex As Exception
            MsgBox("error sending xml to file:  " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The two-argument form always overwrites the file.
    ''' </summary>
    Public Function SendToFile(ByVal FileName As String, ByVal Data As String) As String
        Return SendToFile(FileName, Data, False)
    End Function

    Private Function LoadNewQualifications(ByVal FileName As String) As Boolean
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        Dim startNode As Xml.XmlElement = Nothing
        Dim empQualNode As Xml.XmlElement = Nothing
        ' These values are declared outside the loop and set back for each record, so a record
        ' that leaves out a field gets 0, the default date or an empty serial number.
        Dim EmployeeID As Integer
        Dim QualID As Integer
        Dim EmpQualDate As DateTime
        Dim EmpQualExpDate As DateTime
        Dim SerialNumber As String = ""
        Dim ReturnMessage As String = ""
        Dim QualCount As Integer = 0
        Try
            If Not System.IO.File.Exists(FileName) Then
                MsgBox("Can't find file " & FileName)
                Exit Function
            End If
            xmlDoc.Load(FileName)
            startNode = xmlDoc.ChildNodes(0)
            For Each empQualNode In startNode.ChildNodes
                ' Each record starts from these defaults; the reset is what keeps a field from an
                ' earlier record out of a record that omits it.
                EmployeeID = 0 : QualID = 0 : EmpQualDate = Nothing : EmpQualExpDate = Nothing : SerialNumber = ""
                'loop through each child node and read the qualification values
                For Each crNode As Xml.XmlElement In empQualNode.ChildNodes
                    Select Case crNode.Name.ToUpper
                        Case "EMPLOYEEID"
                            ' The text is converted implicitly to Integer, and non-numeric text
                            ' throws, which ends the load.
                            EmployeeID = crNode.InnerText
                        Case "QUALID"
                            QualID = crNode.InnerText
                        Case "QUALDATE"
                            EmpQualDate = crNode.InnerText
                        Case "EXPIRATIONDATE"
                            EmpQualExpDate = crNode.InnerText
                        Case "SERIALNUMBER"
                            SerialNumber = crNode.InnerText


                    End Select
                Next
                ' The database call decides whether this is an add or an update; the message below
                ' only counts the calls that succeeded.
                If SysMgr.DBMgr.SaveEmployeeQualification(EmployeeID, QualID, EmpQualDate, EmpQualExpDate, SerialNumber) Then
                    QualCount = QualCount + 1
                Else


                    ReturnMessage = ReturnMessage & "Error saving Qualification " & QualID.ToString & vbCrLf
                End If
            Next
            ReturnMessage = "Loading new qualifications is complete.  There were " & QualCount.ToString & " qualifications added or updated.  " & vbCrLf & ReturnMessage
            MsgBox(ReturnMessage)
            Return True
        Catch ex As Exception
            ' Rethrowing sends the error to the catch in SynchHandheld, which reports it and
            ' leaves the file where it is.
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Reads the file from the folder of the running assembly, not from DeskTopDirectory. Each
    ''' child of the first node is turned into an AssetRecord by that type's XML constructor. On
    ''' error it shows a message and returns Nothing.
    ''' </summary>
    Private Function LoadAssetsFromXML(ByVal FileName As String) As List(Of AssetRecord)
        Dim OurExecutingFolder As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location).ToLower
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        Dim startNode As Xml.XmlElement = Nothing
        Dim ERNode As Xml.XmlElement = Nothing
        Dim ERecNodes As New List(Of AssetRecord)
        Try
            xmlDoc.Load(OurExecutingFolder & "\" & FileName)
            startNode = xmlDoc.ChildNodes(0)
            For Each ERNode In startNode.ChildNodes
                ERecNodes.Add(New AssetRecord(ERNode))
            Next

            Return ERecNodes
        Catch ex As Exception
            MsgBox("Error loading assets from XML file:  " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the file from the running assembly's folder and builds one EmployeeRecord per child
    ''' node. Errors are not shown, and the result is then Nothing.
    ''' </summary>
    Private Function LoadEmployeesFromXML(ByVal FileName As String) As List(Of EmployeeRecord)
        Dim OurExecutingFolder As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location).ToLower
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.XmlResolver = Nothing
        Dim startNode As Xml.XmlElement = Nothing
        Dim ERNode As Xml.XmlNode = Nothing
        Dim ERecNodes As New List(Of EmployeeRecord)
        Try
            xmlDoc.Load(OurExecutingFolder & "\" & FileName)
            startNode = xmlDoc.ChildNodes(0)
            For Each ERNode In startNode.ChildNodes
                ERecNodes.Add(New EmployeeRecord(ERNode))
            Next

            Return ERecNodes
        Catch ex As Exception

        End Try
    End Function

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click


    End Sub


    Private Sub llCurrentInventory_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llCurrentInventory.LinkClicked
        Using f As New frmInventorySummary
            f.ShowDialog()
        End Using

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Using f As New frmAssetReport
            f.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Duplicate badges are open only to administrators.
    ''' </summary>
    Private Sub llDuplicateBadge_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llDuplicateBadge.LinkClicked
        If UserSec.CurrentUser.IsAdmin Then
            Using f As New frmDuplicateBadge
                f.ShowDialog()
            End Using
        Else
            MsgBox("You must be an administrator to create a duplicate badge")
        End If

    End Sub

    Private Sub llLocationReport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLocationReport.LinkClicked
        Using f As New frmLocationReport
            f.ShowDialog()
        End Using

    End Sub

    Private Sub btnSyncRemoteData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSyncRemoteData.Click
        ' A message is shown only on success; any reporting of a failure is left to
        ' SyncMobileToMainDB.
        If SysMgr.DBMgr.SyncMobileToMainDB() Then
            MsgBox("Mobile Data successfully transferred")
        End If

    End Sub

    Private Sub btnWorkDisconnected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWorkDisconnected.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If SysMgr.DBMgr.CreateSQLCEDatabase(True, True) Then
                WORKING_DISCONNECTED = True
                ' Reruns the whole startup sequence, including the login, now that
                ' WORKING_DISCONNECTED is set, so UserSec and SysMgr are rebuilt on
                ' My.Settings.SQLCEFileLocation.
                frmStartUp_Load(Nothing, Nothing)
                MsgBox("Created new database and copied data.  You may now work disconnected.  Remember that you must use the 'Sync Mobile Data' function to copy data back to main database")
            End If
        Catch ex As Exception
            MsgBox(Utilities.getFullErrorMessage(ex))
        Finally
            ' Finally puts the cursor back whether or not the database creation or the reload
            ' throws.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
