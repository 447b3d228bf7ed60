Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Armory.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  The script that creates the AssetQualXRef table.
        '''</summary>
        Friend ReadOnly Property CreateTableAssetQualXRef() As String
            Get
                Return ResourceManager.GetString("CreateTableAssetQualXRef", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the Assets table.
        '''</summary>
        Friend ReadOnly Property CreateTableAssets() As String
            Get
                Return ResourceManager.GetString("CreateTableAssets", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the AssetTypes table.
        '''</summary>
        Friend ReadOnly Property CreateTableAssetTypes() As String
            Get
                Return ResourceManager.GetString("CreateTableAssetTypes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the EmployeeQualXRef table.
        '''</summary>
        Friend ReadOnly Property CreateTableEmployeeQualXRef() As String
            Get
                Return ResourceManager.GetString("CreateTableEmployeeQualXRef", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the Employees table.
        '''</summary>
        Friend ReadOnly Property CreateTableEmployees() As String
            Get
                Return ResourceManager.GetString("CreateTableEmployees", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the InventoryDetail table.
        '''</summary>
        Friend ReadOnly Property CreateTableInventoryDetail() As String
            Get
                Return ResourceManager.GetString("CreateTableInventoryDetail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the InventoryMaster table.
        '''</summary>
        Friend ReadOnly Property CreateTableInventoryMaster() As String
            Get
                Return ResourceManager.GetString("CreateTableInventoryMaster", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the Locations table.
        '''</summary>
        Friend ReadOnly Property CreateTableLocations() As String
            Get
                Return ResourceManager.GetString("CreateTableLocations", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the Qualifications table.
        '''</summary>
        Friend ReadOnly Property CreateTableQualifications() As String
            Get
                Return ResourceManager.GetString("CreateTableQualifications", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the TagAssociation table.
        '''</summary>
        Friend ReadOnly Property CreateTableTagAssociation() As String
            Get
                Return ResourceManager.GetString("CreateTableTagAssociation", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the UserAccessLog table.
        '''</summary>
        Friend ReadOnly Property CreateTableUserAccessLog() As String
            Get
                Return ResourceManager.GetString("CreateTableUserAccessLog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the Users table.
        '''</summary>
        Friend ReadOnly Property CreateTableUsers() As String
            Get
                Return ResourceManager.GetString("CreateTableUsers", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the ActionLog table.
        '''</summary>
        Friend ReadOnly Property CreateTableActionLog() As String
            Get
                Return ResourceManager.GetString("CreateTableActionLog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  The script that creates the DeletedMobily table.
        '''</summary>
        Friend ReadOnly Property CreateTableDeletedMobily() As String
            Get
                Return ResourceManager.GetString("CreateTableDeletedMobily", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property renletrologo_Trans() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("renletrologo_Trans", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EandG() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EandG", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
