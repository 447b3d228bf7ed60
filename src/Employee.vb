Imports OpenNETCF.IO
Imports System
Imports NapexCommon
Imports System.Data.SqlClient
Imports System.Xml
Imports NorthernApex.Logger

''' <summary>
''' The record of an Employee in employee form filled by the E-Commerce module
''' 
''' </summary>
''' <remarks></remarks>
Public Class EmployeeRecord
    Public EmployeeId As String
    Public LastName As String
    Public FirstName As String
    Private _Fullname As String
    Public TagID As String
    Public DB_ID As Integer
    Public HandGunSerialNumber As String
    Public Qualifications As List(Of UserQualification)
    Public FirearmsInstructor As Boolean
    Public Shift As String = ""
    Public Supervisor As Boolean = False

    ''' <summary>
    ''' Empty Employee Record Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parse the information onthe Tagant record and assign to variables.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal TagData As String)
        ' Both declared sizes are unused; Split replaces items and oParts is never filled.
        Dim items(5) As String
        Dim oParts(20) As String
        Try
            ' Split never yields Nothing elements. A missing position or a non-numeric
            ' database ID throws into the empty Catch, and the remaining fields keep their
            ' defaults.
            items = TagData.Split(Chr(3))
            If Not items(0) Is Nothing Then
                'full name
                FullName = items(0)
            End If
            If Not items(1) Is Nothing Then
                'employee ID
                EmployeeId = items(1)
            End If
            If Not items(2) Is Nothing Then
                'database ID
                DB_ID = CInt(items(2))
            End If
            If Not items(3) Is Nothing Then
                'firearms instructor flag
                If items(3) = "TRUE" Then
                    FirearmsInstructor = True
                Else
                    FirearmsInstructor = False
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Make an Employee record from an XmlNode from a Ajero Keypress macro file.
    ''' Here we are using the E-Commerce database fields.
    ''' A these values will be used to populate the EmployeeDatabase and then
    ''' used to validate users when reading the RFID tag.  The uyserID is also 
    ''' written to the tag as a Validator.
    ''' </summary>
    ''' <param name="eNode">XMLNode that is captured in the navigating the Ajero DOM</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal eNode As Xml.XmlNode)
        ' Repeated QUALIFICATIONS elements add to the same list; with none, Qualifications
        ' stays Nothing.
        Dim tmpList As New List(Of UserQualification)
        Dim childnode As Xml.XmlNode
        ' There is no Try here, so a non-numeric EMPLOYEEID propagates to the caller.
        For Each childnode In eNode.ChildNodes
            Select Case childnode.Name.ToUpper
                Case "EMPLOYEEID"
                    ' The XML employee ID goes into DB_ID; EmployeeId stays unset.
                    Me.DB_ID = CInt(childnode.InnerText)
                Case "FULLNAME"
                    Continue For
                Case "TAGID"
                    Me.TagID = childnode.InnerText
                Case "QUALIFICATIONS"
                    For Each Qualification As Xml.XmlNode In childnode.ChildNodes
                        tmpList.Add(New UserQualification(Qualification))
                    Next
                    Me.Qualifications = tmpList
                Case "INSTRUCTOR"
                    Me.FirearmsInstructor = Utilities.anythingToBoolean(childnode.InnerText)
                Case "SHIFT"
                    Me.Shift = childnode.InnerText
                Case "SUPERVISOR"
                    Me.Supervisor = Utilities.anythingToBoolean(childnode.InnerText)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Load the user into record from an employeeRecord DataRow
    ''' </summary>
    ''' <param name="DR">The DataRow for the User</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal DR As DataRow)
        ' Working disconnected, the qualifications come from the mobile file, as SystemManager.New
        ' chooses its DBManager.
        Dim oDA = If(WORKING_DISCONNECTED, New DataAccess(DataAccess.enumDBType.SQLCE, "Data Source=" & My.Settings.SQLCEFileLocation & ";", True), New DataAccess(DataAccess.enumDBType.SQLDatabase, My.Settings.SQLConnectionString, False))
        ' A missing column throws, the error is logged, and the remaining fields are left
        ' unset.
        Try
            If Not DR("FirstName") Is Nothing Then
                FirstName = DR("FirstName").ToString
            End If
            If Not DR("LastName") Is Nothing Then
                LastName = DR("LastName").ToString
            End If
            If Not DR("TagID").ToString Is Nothing Then
                TagID = DR("TagID").ToString
            End If
            If Not DR("_ID") Is Nothing Then
                DB_ID = DR("_ID")
            End If
            If Not DR("HandGunSerialNumber") Is Nothing Then
                HandGunSerialNumber = DR("HandGunSerialNumber").ToString
            End If
            If Not DR("EmployeeID") Is Nothing Then
                EmployeeId = DR("EmployeeID").ToString
            End If
            If Not DR("FireArmsInstructor") Is Nothing Then
                Me.FirearmsInstructor = Utilities.anythingToBoolean(DR("FireArmsInstructor"))
            End If
            If Not DR("Shift") Is Nothing Then
                Me.Shift = DR("Shift").ToString
            End If
            If Not DR("Supervisor") Is Nothing Then
                Me.Supervisor = Utilities.anythingToBoolean(DR("Supervisor").ToString)
            End If
            ' The list is created before the query, so a failed lookup leaves it empty rather
            ' than Nothing.
            Me.Qualifications = New List(Of UserQualification)
            ' EmployeeQualXREF.EmployeeID holds the _ID database key, as SaveEmployeeQualifications
            ' writes it.
            Dim cmd As String = "SELECT EmployeeQualXREF.QualID, EmployeeQualXREF.DateQualified, EmployeeQualXREF.ExpirationDate, EmployeeQualXREF.SerialNumber, Qualifications.QualDescription, EmployeeQualXREF.EmployeeID FROM EmployeeQualXREF INNER JOIN Qualifications ON EmployeeQualXREF.QualID = Qualifications.QualID WHERE(EmployeeQualXREF.EmployeeID = " & DB_ID & ")"
            Dim ds As DataSet = oDA.ExecuteQuery(cmd)
            For Each row As DataRow In ds.Tables(0).Rows
                Me.Qualifications.Add(New UserQualification(row))
            Next
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error creating new employee", Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A string representation of the Employee User record.
    ''' The full name is followed by the EmployeeId, the DB_ID (used to find
    '''     the employee in the database) and the firearms instructor flag.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TagString() As String
        Get
            Dim oUser As String = ""
            Dim oStr As String = ""
            ' Each field, including the last, ends with Chr(3), so the reader sees an extra
            ' empty fifth item. FullName carries the shift and an instructor suffix, for
            ' example "Jane Doe - Day (FAI)".
            oStr = FullName & Chr(3)
            oStr += EmployeeId & Chr(3)
            oStr += DB_ID & Chr(3)
            If FirearmsInstructor Then
                oStr += "TRUE" & Chr(3)
            Else
                oStr += "FALSE" & Chr(3)
            End If
            Return oStr
        End Get
        Set(value As String)

        End Set
    End Property

    Public Property FullName() As String
        Get
            ' A record made from tag data has the name only as the badge carries it.
            If _Fullname IsNot Nothing Then Return _Fullname
            If FirearmsInstructor Then
                Return FirstName & " " & LastName & " - " & Shift & " (FAI)"
            Else
                Return FirstName & " " & LastName & " - " & Shift
            End If
        End Get
        Set(value As String)
            _Fullname = value
        End Set
    End Property

    Public ReadOnly Property Items() As String()
        Get
            ' Order is EmployeeId, LastName, FirstName; ToString gives, for example, "{ 42,
            ' Doe, Jane }".
            Items = New String() {EmployeeId, LastName, FirstName}
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "{ " & String.Join(", ", Items) & " }"
    End Function
End Class

''' <summary>
''' A record of a Qualifcation that the Employee has achieved and is stored in the TagChip 
''' as an integer sent from the E-commerce module.
''' </summary>
''' <remarks></remarks>
Public Class UserQualification
    Public QualID As Integer
    Public UserID As Integer
    Public DateQualified As DateTime
    Public ExpirationDate As DateTime
    Public SerialNumber As String
    Public QualDescription As String

    ''' <summary>
    ''' A call with two Integer arguments binds here (UserID, QualID) rather than to the
    ''' QualificationID and SerialNumber overload.
    ''' </summary>
    Public Sub New(ByVal UserID As Integer, ByVal QualID As Integer)
        Me.UserID = UserID
        Me.QualID = QualID
    End Sub

    ''' <summary>
    ''' Create a qualifcation for the given QualID SerialNumber pair
    ''' </summary>
    ''' <param name="QualificationID">The Internal ID # of the Qualification eg 1 = Firearq,, 2 = Level 2 First Awarness etc</param>
    ''' <param name="SerialNumber">The SerialNumber of the weapon fot the qualification (eg Glock 17 Serial # 12345  </param>
    ''' <remarks></remarks>
    Public Sub New(ByVal QualificationID As Integer, Optional ByVal SerialNumber As String = "")
        QualID = QualificationID
        Me.SerialNumber = SerialNumber
    End Sub

    Public Sub New(ByVal qNode As Xml.XmlNode)
        Dim childnode As Xml.XmlNode
        Try
            For Each childnode In qNode.ChildNodes
                Select Case childnode.Name.ToUpper
                    Case "QUALID"
                        Me.QualID = CInt(childnode.InnerText)
                    Case "DESCRIPTION"
                        Me.QualDescription = childnode.InnerText
                    Case "EXPIRES"
                        Me.ExpirationDate = CDate(childnode.InnerText)
                    Case "DATEQUALIFIED"
                        Me.DateQualified = CDate(childnode.InnerText)
                End Select
            Next
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Error, "Error creating new user qualifiction from xml node:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))

        End Try
    End Sub

    ''' <summary>
    ''' Add a user qualification record from a Datarow.
    ''' A user qualificaiton record occurs when a user is qualified in the EmployeeQualXREF table 
    ''' for a specific asset.
    ''' </summary>
    ''' <param name="oDR">DataRow from the EmployeeQualXREF (Example a Certificate that was issued for a test fire with a specific serial number firearm).</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal oDR As DataRow)
        Try
            ' QualID converts implicitly from the string.
            QualID = oDR("QualID").ToString
            SerialNumber = oDR("SerialNumber").ToString
            If Not IsDBNull(oDR("DateQualified")) Then
                DateQualified = CDate(oDR("DateQualified").ToString)
            Else
                DateQualified = CDate("01/01/1900")
            End If
            If Not IsDBNull(oDR("ExpirationDate")) Then
                ExpirationDate = CDate(oDR("ExpirationDate").ToString)
            Else
                ExpirationDate = CDate("01/01/1900")
            End If

            QualDescription = oDR("QualDescription").ToString
        Catch ex As Exception

        End Try

    End Sub
End Class

Public Class AssetQualification
    Public AssetID As Integer
    Public QualID As String

    Public Sub New(ByVal oDR As DataRow)
        AssetID = CInt(oDR("AssetID"))
        QualID = oDR("QualID").ToString
    End Sub

    ''' <summary>
    ''' The Integer ID is stored as its decimal text, for example 3 becomes "3".
    ''' </summary>
    Public Sub New(ByVal AssetID As Integer, ByVal qualid As Integer)
        Me.AssetID = AssetID
        Me.QualID = qualid
    End Sub
End Class

''' <summary>
''' A Definition of a qualifcation for the QualificationdDB table.
''' </summary>
''' <remarks></remarks>
Public Class QualificationDefinition
    Public QualLevel As String
    Public Description As String
    Public QualID As Integer

    Public Sub New()

    End Sub

    Public Sub New(ByVal xNode As XmlNode)
        Dim eNode As XmlNode
        ' QualLevel is not read from XML and stays Nothing. There is no Try, so a non-numeric
        ' QUALID propagates to the caller.
        For Each eNode In xNode.ChildNodes
            Select Case eNode.Name.ToUpper
                Case "QUALID"
                    Me.QualID = eNode.InnerText
                Case "QUALDESCRIPTION"
                    Me.Description = eNode.InnerText
            End Select
        Next
    End Sub

    Public Sub New(ByVal oDR As DataRow)
        QualID = CInt(oDR("QualID"))
        Description = oDR("QualDescription").ToString
        QualLevel = oDR("QualLevel").ToString
    End Sub
End Class

''' <summary>
''' A Definition of an Item party that can be harvested by an eMployeechip
''' </summary>
''' <remarks></remarks>
Public Class AssetType

    Public AssetCode As String
    Public AssetDescription As String
    Public UseDates As Boolean

    Public Sub New()

    End Sub

    Public Sub New(ByVal oDR As DataRow)
        AssetCode = oDR("AssetCode").ToString
        AssetDescription = oDR("AssetDescription").ToString
        UseDates = NapexCommon.Utilities.anythingToBoolean(oDR("UseDates").ToString)
    End Sub
End Class
