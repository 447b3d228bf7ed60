' Shared set-up for the tests: a fresh working folder (the current folder) holding the main
' database made by the stubs' MakeMainDatabase from the program's CreateTable scripts, the
' settings pointed at it and at a mobile file in the folder, and a SystemManager as the start
' makes one after log-in.
Public Module TestEnv
    Public Const MainConnection As String = "Data Source=dbserver\SqlExpress;Initial Catalog=Armory;Persist Security Info=True;User ID=armory;Password=x"

    Public Function NewWorkFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "armory-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        MakeMainDatabase.MainDatabase.Create(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources.resx"), MainConnection)
        Armory.My.Settings.SQLConnectionString = MainConnection
        Armory.My.Settings.SQLCEFileLocation = Path.Combine(folder, "ArmoryDBCE.sdf")
        Armory.My.Settings.ReaderType = "S002"
        Armory.My.Settings.S002ComPort = "Com2"
        Globals.WORKING_DISCONNECTED = False
        If Globals.DBTables.Count = 0 Then
            Globals.DBTables.AddRange(New String() {"AssetQualXRef", "Assets", "AssetTypes", "EmployeeQualXRef", "Employees", "InventoryDetail", "InventoryMaster", "Locations", "Qualifications", "TagAssociation", "Users", "ActionLog"})
        End If
        Globals.UserSec = New UserSecurity(MainConnection, DataAccess.enumDBType.SQLServer)
        Globals.SysMgr = New SystemManager
        Return folder
    End Function

    ''' <summary>
    ''' Lets the forms and the reader's events run until Done holds, for at most 10 seconds.
    ''' </summary>
    Public Sub WaitFor(ByVal Done As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(10)
        Do Until Done() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(Done())
    End Sub

    ''' <summary>
    ''' Runs Work with a timer closing the message boxes it shows, so that they do not block the test.
    ''' </summary>
    Public Sub WithoutMessageBoxes(ByVal Work As Action)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
                                       If Application.OpenForms(i).GetType.Name = "MessageBoxForm" Then Application.OpenForms(i).Close()
                                   Next
                               End Sub
            t.Start()
            Work()
        End Using
    End Sub
End Module
