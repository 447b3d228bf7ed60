' Builds an asset record from a chip tag string split on Chr(3), a database row, a lookup of the
' Assets table by tag ID, or an XML node, and writes a tag string back out. The row and tag-ID
' constructors both go through SetValuesByDataRow, which fills defaults for empty columns and
' reports failure as False so that callers can throw. TagString writes seven fields in the order
' the tag-string constructor reads them. The tag-string and XML constructors do not throw: they
' swallow or log errors and keep whatever fields were already parsed.
Imports NapexCommon
Imports NorthernApex
Imports System.Data.SqlClient
Imports System.Xml

''' <summary>
''' A record of an asset in the Armory.  Its type, serial number, disposition, test fire dates etc.
''' </summary>
''' <remarks></remarks>
Public Class AssetRecord
    Public Type As String = ""
    Public Description As String = ""
    Public SerialNumber As String = ""
    Public Disposition As String = ""
    Public TagID As String = ""
    ''' <summary>
    ''' Filled from the _ID column, the second tag field, or the ASSETID node.
    ''' </summary>
    Public AssetID As Integer
    Public DateCheckedIn As DateTime
    Public DateCHeckedOut As DateTime
    Public CheckedOutLocation As String = ""
    Public CurrentUserID As Integer
    ''' <summary>
    ''' Only the parameterless constructor and SetValuesByDataRow create CurrentUser and LastUser.
    ''' Records built from a tag string, from XML, or from a tag ID with no matching row leave both
    ''' as Nothing.
    ''' </summary>
    Public CurrentUser As EmployeeRecord
    Public LastUser As EmployeeRecord
    Public CleaningDate As DateTime
    Public TestFireDate As DateTime
    Public InspectionDate As DateTime
    Public Misc As String = ""
    Public CheckedOutFor As String = ""
    Public Shift As String = ""
    Public Qualifications As List(Of AssetQualification)
    ''' <summary>
    ''' Has no initializer, so it stays Nothing unless a row supplies a non-empty AuthorizedBy.
    ''' </summary>
    Public AuthorizedBy As String

    Public Sub New()
        CurrentUser = New EmployeeRecord
        LastUser = New EmployeeRecord
    End Sub


    Public Sub New(ByVal DR As DataRow)
        ' SetValuesByDataRow logs the cause of any failure and reports it here only as False.
        If Not SetValuesByDataRow(DR) Then
            Throw New System.Exception("Error creating new asset record:  Unknown Error")
        End If
    End Sub
    ''' <summary>
    ''' Takes the Taggant string from the data chip and fills the asset variables.
    ''' Tag string should be:
    '''      asset serial # - the serial number of the specific asset
    '''      asset ID - the internal ID
    '''      cleaning date - date of last cleaning
    '''      test fire date - date of last test fire
    '''      instpection date - date of last inspection
    '''      current user ID 
    '''      misc Notes
    ''' </summary>
    ''' <param name="TagData">The information on the data chip.</param>
    ''' <param name="TagID">The Chip serial nummber.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal TagData As String, ByVal TagID As String)
        ' Split replaces this array with one sized to the input, holding one element per separator
        ' plus one.
        Dim Items(4) As String
        Me.TagID = TagID
        Try
            ' A string with fewer than seven fields raises an index error at the first missing
            ' position. The empty Catch then keeps the earlier fields and leaves the rest at their
            ' defaults. A field that fails CDate or the integer conversion stops parsing the same
            ' way.
            Items = TagData.Split(Chr(3))
            If Not Items(0) Is Nothing Then
                'asset serial number
                SerialNumber = Items(0)
            End If
            If Not Items(1) Is Nothing Then
                'asset ID
                AssetID = Items(1)
            End If
            If Not Items(2) Is Nothing Then
                'cleaning date
                CleaningDate = CDate(Items(2))
            End If
            If Not Items(3) Is Nothing Then
                'Test Fire Date:
                TestFireDate = CDate(Items(3))
            End If
            If Not Items(4) Is Nothing Then
                'Inspection Date:
                InspectionDate = CDate(Items(4))
            End If
            If Not Items(5) Is Nothing Then
                'User ID
                CurrentUserID = Items(5)
            End If
            If Not Items(6) Is Nothing Then
                'misc notes
                Misc = Items(6)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Load the asset record from the Asset ID # or the 
    ''' Tag Chip ID.  Get the latest information form the
    ''' server database.
    ''' </summary>
    ''' <param name="TagID"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal TagID As String)
        Try
            Dim oDA = New DataAccess(DataAccess.enumDBType.SQLDatabase, My.Settings.SQLConnectionString, False)
            ' Doubling quotes keeps the tag ID inside the SQL literal, for example O'Brien becomes
            ' O''Brien.
            Dim oResults As DataSet = oDA.ExecuteQuery("Select * from Assets where tagid = '" & Replace(TagID, "'", "''") & "'")
            If oResults IsNot Nothing Then
                ' When no row matches, no Case applies and the record keeps its default values
                ' without error.
                Select Case oResults.Tables(0).Rows.Count
                    Case 1
                        ' Exceptions thrown here and on the next Case are caught below, logged,
                        ' and rethrown wrapped. The caller therefore always sees the outer
                        ' exception, with the original as its inner exception.
                        If Not Me.SetValuesByDataRow(oResults.Tables(0).Rows(0)) Then Throw New System.Exception("Error creating new asset record:  Unknown Error")
                    Case Is > 1
                        Throw New System.Exception("More than one record found for TagID " & TagID & ".  There shouldn't be more than one record.")
                    Case 0

                End Select
            End If
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ErrorException, "Error creating new asset record by tag id:  {0}", Utilities.getFullErrorMessage(ex))
            ' The message names the current method as reported by a new stack frame.
            Throw New System.Exception("Error in " & New System.Diagnostics.StackFrame().GetMethod().Name & "().", ex)
        End Try
    End Sub

    Public Sub New(ByVal xNode As XmlNode)
        Dim oNode As XmlNode = Nothing
        Try
            For Each oNode In xNode.ChildNodes
                ' Node names are matched without regard to case. Unknown nodes are ignored.
                Select Case oNode.Name.ToUpper
                    Case "ASSETID"
                        Me.AssetID = CInt(oNode.InnerText)
                    Case "TAGID"
                        Me.TagID = oNode.InnerText
                    Case "ASSETTYPE"
                        Me.Type = oNode.InnerText
                    Case "SERIALNUMBER"
                        Me.SerialNumber = oNode.InnerText
                    Case "CLEANDATE"
                        Me.CleaningDate = CDate(oNode.InnerText)
                    Case "TESTFIREDATE"
                        Me.TestFireDate = CDate(oNode.InnerText)
                    Case "INSPECIONDATE"
                        Me.InspectionDate = CDate(oNode.InnerText)
                    Case "CURRENTUSERID"
                        Me.CurrentUserID = CInt(oNode.InnerText)
                    Case "SHIFT"
                        Me.Shift = oNode.InnerText
                    Case "CHECKEDOUTLOCATION"
                        Me.CheckedOutLocation = oNode.InnerText
                End Select
            Next
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.Error, "Error creating new asset record from XML node:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A missing column raises an exception, and an empty _ID raises one too. Both are logged and
    ''' turned into False, which is the signal the constructors turn into an exception.
    ''' </summary>
    Private Function SetValuesByDataRow(ByVal DR As DataRow) As Boolean
        Try
            If DR("_ID").ToString = "" Then
                Throw New System.Exception("Error getting Asset ID")
            Else
                AssetID = CInt(DR("_ID").ToString)
            End If
            ' A DBNull column converts to an empty string, so null and empty values both take the
            ' defaults below: "000000" for the serial number, "UnKnown" for the type, and 0 for
            ' the user ID.
            If DR("SerialNumber").ToString = "" Then
                SerialNumber = "000000"
            Else
                SerialNumber = DR("SerialNumber").ToString
            End If
            If DR("TagID").ToString = "" Then
                TagID = ""
            Else
                TagID = DR("TagID").ToString
            End If
            If DR("AssetType").ToString = "" Then
                Me.Type = "UnKnown"
            Else
                Me.Type = DR("AssetType").ToString
            End If
            If DR("Disposition").ToString = "" Then
                Disposition = ""
            Else
                Disposition = DR("Disposition").ToString
            End If
            If DR("DateIn").ToString = "" Then
                ' The fixed string 01/01/1900 reads the same whether the month or the day comes
                ' first, so this default date is the same under either culture order.
                DateCheckedIn = CDate("01/01/1900")
            Else
                DateCheckedIn = CDate(DR("DateIn").ToString)
            End If
            If DR("CurrentUserID").ToString = "" Then
                CurrentUserID = 0
            Else
                CurrentUserID = CInt(DR("CurrentUserID"))
            End If
            If DR("DateOut").ToString = "" Then
                DateCHeckedOut = CDate("01/01/1900")
            Else
                DateCHeckedOut = CDate(DR("DateOut").ToString)
            End If
            If DR("TestFireDate").ToString = "" Then
                TestFireDate = CDate("01/01/1900")
            Else
                TestFireDate = CDate(DR("TestFireDate").ToString)
            End If
            If DR("CleaningDate").ToString = "" Then
                CleaningDate = CDate("01/01/1900")
            Else
                CleaningDate = CDate(DR("CleaningDate").ToString)
            End If
            If DR("InspectionDate").ToString = "" Then
                InspectionDate = CDate("01/01/1900")
            Else
                InspectionDate = CDate(DR("InspectionDate").ToString)
            End If

            ' The five optional text fields below are only overwritten when the column is
            ' non-empty, so an empty column keeps the value the field already had.
            If DR("Misc").ToString <> "" Then
                Me.Misc = DR("Misc").ToString
            End If
            If DR("CheckedOutFor").ToString <> "" Then
                Me.CheckedOutFor = DR("CheckedOutfor").ToString
            End If
            If DR("Shift").ToString <> "" Then
                Me.Shift = DR("Shift").ToString
            End If
            If DR("CheckedOutLocation").ToString <> "" Then
                Me.CheckedOutLocation = DR("CheckedOutLocation").ToString
            End If
            If DR("AuthorizedBy").ToString <> "" Then
                Me.AuthorizedBy = DR("AuthorizedBy").ToString
            End If
            CurrentUser = New EmployeeRecord
            LastUser = New EmployeeRecord
            ' The CurrentUser column is split on spaces. "John Smith" gives first name John and
            ' last name Smith. For "Mary Ann Lee" the last name becomes Ann and Lee is dropped. An
            ' empty column gives one empty part, so FirstName becomes an empty string.
            Dim parts() As String = DR("CurrentUser").ToString.Split(" "c)
            If parts.Length > 0 Then
                CurrentUser.FirstName = parts(0)
            End If
            If parts.Length > 1 Then
                If Not parts(1) Is Nothing Then
                    CurrentUser.LastName = parts(1)
                End If
            End If
            Return True
        Catch ex As Exception
            Logger.AppLogger.LogMsgUncond(Logger.LogLevel.ErrorException, "Error setting asset record values:  {0}", Utilities.getFullErrorMessage(ex))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The Tagant is the Serial Number, Asset ID, cleaningdate, test fire date, inspection date, current user and local note
    ''' seperated by Chr(3) Ascii Character.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TagString() As String
        Get
            Dim Sep As String = Chr(3)
            ' The order matches the tag-string constructor: serial, asset ID, cleaning, test fire,
            ' inspection, user ID, misc. The cleaning and test-fire dates use the short date
            ' format. The inspection date uses the DateTime's default string form.
            Return SerialNumber & Sep & AssetID & Sep & CleaningDate.ToShortDateString & Sep & TestFireDate.ToShortDateString & Sep & InspectionDate & Sep & CurrentUserID & Sep & Misc
        End Get
    End Property
End Class
