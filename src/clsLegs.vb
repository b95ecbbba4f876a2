' Loads and saves one leg's planning details and manages the points of interest (POIs) tied to
' legs in a SQL Server Compact database. A caller runs LegDetailsRead with a leg ID to fill the
' private fields, changes them through the properties, then calls LegDetailsUpdate with the same
' ID to write every field back, so the instance carries that state between the two calls. The POI
' functions do not touch those fields: each builds its own connection from gsConnectionString,
' runs one statement and cleans up in Finally. Errors are not thrown to the caller; each function
' shows a message box and returns a fallback value instead. GetNextWaypoint and GetNextLeg derive
' the next number or letter from existing POI names within a voyage.
Imports System.Data.SqlServerCe
Imports System.Globalization
Public Class clsLegs
#Region "declarations"
    ''' <summary>
    ''' Only LegDetailsRead sets this, from the Number column, and the property exposes it
    ''' read-only, so it stays 0 until a read succeeds.
    ''' </summary>
    Private miLegNumber As Integer
    ''' <summary>
    ''' The remaining fields map one to one onto tbl_LEGS columns, are all held as text, and hold ""
    ''' rather than Nothing for NULL columns after a successful read.
    ''' </summary>
    Private msLegDescription As String
    Private msLegDistance As String
    Private msLegDraught As String
    Private msSectorNumber As String
    Private msSectorDescription As String
    Private msPrimaryFixing As String
    Private msCrossChecking As String
    Private msFixFrequency As String
    Private msBridgeManning As String
    Private msMaxSpeed As String
    Private msEngineCondition As String
    Private msParallelIndexing As String
    Private msPositioning As String
    Private msTraffic As String
    Private msReporting As String
    ''' <summary>
    ''' Stored in the column TheCurrent, not Current, in both the read and the update.
    ''' </summary>
    Private msCurrent As String
    Private msSecurity As String
    Private msContingencies As String
    Private msOther As String
#End Region
#Region "properties"
    Friend ReadOnly Property LegNumber() As Integer
        Get
            Return miLegNumber
        End Get
    End Property

    Friend Property LegDescription() As String
        Get
            Return msLegDescription
        End Get
        Set(ByVal Value As String)
            msLegDescription = Value
        End Set
    End Property

    Friend Property LegDistance() As String
        Get
            Return msLegDistance
        End Get
        Set(ByVal Value As String)
            msLegDistance = Value
        End Set
    End Property

    Friend Property LegDraught() As String
        Get
            Return msLegDraught
        End Get
        Set(ByVal Value As String)
            msLegDraught = Value
        End Set
    End Property

    Friend Property SectorNumber() As String
        Get
            Return msSectorNumber
        End Get
        Set(ByVal Value As String)
            msSectorNumber = Value
        End Set
    End Property

    Friend Property SectorDescription() As String
        Get
            Return msSectorDescription
        End Get
        Set(ByVal Value As String)
            msSectorDescription = Value
        End Set
    End Property

    Friend Property PrimaryFixing() As String
        Get
            Return msPrimaryFixing
        End Get
        Set(ByVal Value As String)
            msPrimaryFixing = Value
        End Set
    End Property

    Friend Property CrossChecking() As String
        Get
            Return msCrossChecking
        End Get
        Set(ByVal Value As String)
            msCrossChecking = Value
        End Set
    End Property

    Friend Property FixFrequency() As String
        Get
            Return msFixFrequency
        End Get
        Set(ByVal Value As String)
            msFixFrequency = Value
        End Set
    End Property

    Friend Property BridgeManning() As String
        Get
            Return msBridgeManning
        End Get
        Set(ByVal Value As String)
            msBridgeManning = Value
        End Set
    End Property

    Friend Property MaxSpeed() As String
        Get
            Return msMaxSpeed
        End Get
        Set(ByVal Value As String)
            msMaxSpeed = Value
        End Set
    End Property

    Friend Property EngineCondition() As String
        Get
            Return msEngineCondition
        End Get
        Set(ByVal Value As String)
            msEngineCondition = Value
        End Set
    End Property

    Friend Property ParallelIndexing() As String
        Get
            Return msParallelIndexing
        End Get
        Set(ByVal Value As String)
            msParallelIndexing = Value
        End Set
    End Property

    Friend Property Positioning() As String
        Get
            Return msPositioning
        End Get
        Set(ByVal Value As String)
            msPositioning = Value
        End Set
    End Property

    Friend Property Traffic() As String
        Get
            Return msTraffic
        End Get
        Set(ByVal Value As String)
            msTraffic = Value
        End Set
    End Property

    Friend Property Reporting() As String
        Get
            Return msReporting
        End Get
        Set(ByVal Value As String)
            msReporting = Value
        End Set
    End Property

    Friend Property Current() As String
        Get
            Return msCurrent
        End Get
        Set(ByVal Value As String)
            msCurrent = Value
        End Set
    End Property

    Friend Property Security() As String
        Get
            Return msSecurity
        End Get
        Set(ByVal Value As String)
            msSecurity = Value
        End Set
    End Property

    Friend Property Contingencies() As String
        Get
            Return msContingencies
        End Get
        Set(ByVal Value As String)
            msContingencies = Value
        End Set
    End Property

    Friend Property Other() As String
        Get
            Return msOther
        End Get
        Set(ByVal Value As String)
            msOther = Value
        End Set
    End Property
#End Region
#Region "functions"
    ''' <summary>
    ''' Returns True only when exactly one row has this ID; zero or several matches return False and
    ''' leave the fields as they were.
    ''' </summary>
    Friend Function LegDetailsRead(ByVal sLegID As String) As Boolean
        ' An empty ID never reaches the database.
        If sLegID = "" Then Return False
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim poDataAdapter As New SqlCeDataAdapter
        Dim poDataSet As New DataSet
        Dim oRow As DataRow
        Dim bDataPresent As Boolean
        bDataPresent = True
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT * FROM tbl_LEGS WHERE ID = " & Quote(sLegID) & ";"
            poCommand.Connection = poConnection
            poDataAdapter.SelectCommand = poCommand
            ' Fill opens and closes the closed connection by itself, so no Open call is needed
            ' here.
            poDataAdapter.Fill(poDataSet, "SelectedLeg")
            bDataPresent = poDataSet.Tables("SelectedLeg").Rows.Count = 1
            If bDataPresent Then
                oRow = poDataSet.Tables("SelectedLeg").Rows(0)
                ' Read first, so a NULL or non-numeric Number throws before any other field
                ' changes; a failure on a later column leaves the fields assigned before it
                ' holding new values.
                miLegNumber = CInt(oRow.Item("Number"))
                ' IIf evaluates both branches, so the column is always read; the DBNull test only
                ' picks which value is stored, and a NULL becomes "".
                msLegDescription = IIf(IsDBNull(oRow.Item("Description")), "", oRow.Item("Description"))
                msLegDistance = IIf(IsDBNull(oRow.Item("Distance")), "", oRow.Item("Distance"))
                msLegDraught = IIf(IsDBNull(oRow.Item("Draught")), "", oRow.Item("Draught"))
                msSectorNumber = IIf(IsDBNull(oRow.Item("SectorNr")), "", oRow.Item("SectorNr"))
                msSectorDescription = IIf(IsDBNull(oRow.Item("SectorDescr")), "", oRow.Item("SectorDescr"))
                msPrimaryFixing = IIf(IsDBNull(oRow.Item("PrimaryFixing")), "", oRow.Item("PrimaryFixing"))
                msCrossChecking = IIf(IsDBNull(oRow.Item("CrossChecking")), "", oRow.Item("CrossChecking"))
                msFixFrequency = IIf(IsDBNull(oRow.Item("FixFrequency")), "", oRow.Item("FixFrequency"))
                msBridgeManning = IIf(IsDBNull(oRow.Item("BridgeManning")), "", oRow.Item("BridgeManning"))
                msMaxSpeed = IIf(IsDBNull(oRow.Item("MaxSpeed")), "", oRow.Item("MaxSpeed"))
                msEngineCondition = IIf(IsDBNull(oRow.Item("EngineCondition")), "", oRow.Item("EngineCondition"))
                msParallelIndexing = IIf(IsDBNull(oRow.Item("ParallelIndexing")), "", oRow.Item("ParallelIndexing"))
                msPositioning = IIf(IsDBNull(oRow.Item("Positioning")), "", oRow.Item("Positioning"))
                msTraffic = IIf(IsDBNull(oRow.Item("Traffic")), "", oRow.Item("Traffic"))
                msReporting = IIf(IsDBNull(oRow.Item("Reporting")), "", oRow.Item("Reporting"))
                msCurrent = IIf(IsDBNull(oRow.Item("TheCurrent")), "", oRow.Item("TheCurrent"))
                msSecurity = IIf(IsDBNull(oRow.Item("Security")), "", oRow.Item("Security"))
                msContingencies = IIf(IsDBNull(oRow.Item("Contingencies")), "", oRow.Item("Contingencies"))
                msOther = IIf(IsDBNull(oRow.Item("Other")), "", oRow.Item("Other"))
                oRow = Nothing
            End If

        Catch poError As Exception
            ' The error is shown to the user and swallowed; callers see only the False result.
            MessageBox.Show("Error reading leg data for ID: " & sLegID & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bDataPresent = False
        Finally
            poDataAdapter.Dispose()
            ' Close is called whether or not the connection was ever opened, which ADO.NET
            ' connections allow.
            poConnection.Close()
            poConnection.Dispose()
            poDataAdapter = Nothing
            poCommand = Nothing
            poConnection = Nothing
        End Try
        Return bDataPresent
    End Function
    ''' <summary>
    ''' Writes every field back to the row with this ID. True means the statement ran without error,
    ''' not that a row matched, since the affected-row count from ExecuteNonQuery is ignored.
    ''' </summary>
    Friend Function LegDetailsUpdate(ByVal sLegID As String) As Boolean
        If sLegID = "" Then Return False
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim bAllWasWell As Boolean = False
        Try
            ' Only msOther is replaced with "" here when it is Nothing; the other fields go to
            ' Quote as they are.
            If msOther Is Nothing Then msOther = ""
            poConnection.ConnectionString = gsConnectionString
            poCommand.Connection = poConnection
            poCommand.CommandType = CommandType.Text
            ' Each field goes through Quote before being placed in the SQL text, and the column
            ' list must stay in step with the reads in LegDetailsRead, including TheCurrent for
            ' msCurrent.
            poCommand.CommandText = "UPDATE tbl_LEGS " & _
            "SET Description = " & Quote(msLegDescription) & _
            ", Distance = " & Quote(msLegDistance) & _
            ", Draught =" & Quote(msLegDraught) & _
            ", SectorNr =" & Quote(msSectorNumber) & _
            ", SectorDescr = " & Quote(msSectorDescription) & _
            ", PrimaryFixing = " & Quote(msPrimaryFixing) & _
            ", CrossChecking = " & Quote(msCrossChecking) & _
            ", FixFrequency = " & Quote(msFixFrequency) & _
            ", BridgeManning = " & Quote(msBridgeManning) & _
            ", MaxSpeed = " & Quote(msMaxSpeed) & _
            ", EngineCondition = " & Quote(msEngineCondition) & _
            ", ParallelIndexing = " & Quote(msParallelIndexing) & _
            ", Positioning = " & Quote(msPositioning) & _
            ", Traffic = " & Quote(msTraffic) & _
            ", Reporting = " & Quote(msReporting) & _
            ", TheCurrent = " & Quote(msCurrent) & _
            ", Security = " & Quote(msSecurity) & _
            ", Contingencies = " & Quote(msContingencies) & _
            ", Other = " & Quote(msOther) & _
            " WHERE ID = " & Quote(sLegID) & ";"
            ' Unlike the Fill-based readers, ExecuteNonQuery needs the connection opened
            ' explicitly.
            poConnection.Open()
            poCommand.ExecuteNonQuery()
            bAllWasWell = True
        Catch poError As Exception
            MessageBox.Show("Error updating leg data for ID: " & sLegID & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bAllWasWell = False
        Finally
            poConnection.Close()
            poConnection.Dispose()
            poCommand = Nothing
            poConnection = Nothing
        End Try
        Return bAllWasWell
    End Function

    ''' <summary>
    ''' Fills the caller's DataSet with every POI name, its leg ID and that leg's voyage ID. The
    ''' DataSet must already exist; if it is Nothing, Fill throws and the function returns False.
    ''' </summary>
    Friend Function ListOfAllPOI(ByRef dsList As DataSet) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim poDA As New SqlCeDataAdapter
        Dim bDataPresent As Boolean
        bDataPresent = True
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT tbl_POI.Name, tbl_POI.LegID, tbl_LEGS.VoyageID FROM tbl_POI INNER JOIN tbl_LEGS ON tbl_LEGS.ID = tbl_POI.LegID;"
            poCommand.Connection = poConnection
            poDA.SelectCommand = poCommand
            ' If the table "AllPOI" already exists in dsList, Fill adds rows to it, so the row
            ' count tested next includes any rows already there.
            poDA.Fill(dsList, "AllPOI")
            ' True means at least one row is in the table; an empty result returns False just like
            ' an error does.
            bDataPresent = dsList.Tables("AllPOI").Rows.Count > 0
        Catch poError As Exception
            MessageBox.Show("Error reading database of all POIs due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bDataPresent = False
        Finally
            poDA.Dispose()
            poConnection.Close()
            poConnection.Dispose()
            poDA = Nothing
            poCommand = Nothing
            poConnection = Nothing
        End Try
        Return bDataPresent
    End Function
    ''' <summary>
    ''' Returns True when another POI in the same voyage, on any of its legs, already uses this
    ''' name. Passing the edited POI's ID leaves that POI out of the count, so renaming POI 7 to a
    ''' name only POI 7 has gives a count of 0 and False; an empty ID counts every match, which
    ''' suits a new POI.
    ''' </summary>
    Friend Function CheckDuplicatePOIName(ByVal sNameToCheck As String, ByVal sCurrentSelectedPOI_ID As String, ByVal sVoyID As String) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim iCount As Integer
        CheckDuplicatePOIName = False
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT COUNT(Name) FROM tbl_POI " & _
                                    "INNER JOIN tbl_LEGS ON tbl_LEGS.ID = tbl_POI.LegID " & _
                                    "WHERE tbl_LEGS.VoyageID = " & Quote(sVoyID) & _
                                    " AND tbl_POI.Name = " & Quote(sNameToCheck) & _
                                    IIf(sCurrentSelectedPOI_ID = "", ";", " AND NOT (tbl_POI.ID = " & Quote(sCurrentSelectedPOI_ID) & ");")
            poCommand.Connection = poConnection
            poConnection.Open()
            ' ExecuteScalar returns the single COUNT value.
            iCount = CInt(poCommand.ExecuteScalar)
            CheckDuplicatePOIName = iCount > 0
        Catch poError As Exception
            MessageBox.Show("Error reading database of POIs due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On a database error the name is reported as not duplicate, so the caller goes ahead.
            CheckDuplicatePOIName = False
        Finally
            poConnection.Close()
            poConnection.Dispose()
            poCommand = Nothing
            poConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills table "POI" in the caller's DataSet with the POIs of one leg, sorted by Type and then
    ''' Name, with ID as the last column. Returns False when no rows are present or on error.
    ''' </summary>
    Friend Function ListOfPOI(ByRef dsList As DataSet, ByVal sLegID As String) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim poDA As New SqlCeDataAdapter
        Dim bDataPresent As Boolean
        bDataPresent = True
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, Orientation, ID FROM tbl_POI " & _
                "WHERE LegID = " & Quote(sLegID) & _
                           "ORDER BY Type, Name;"
            poCommand.Connection = poConnection
            poDA.SelectCommand = poCommand
            poDA.Fill(dsList, "POI")
            bDataPresent = dsList.Tables("POI").Rows.Count > 0
        Catch poError As Exception
            MessageBox.Show("Error reading database of POIs due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bDataPresent = False
        Finally
            poDA.Dispose()
            poConnection.Close()
            poConnection.Dispose()
            poDA = Nothing
            poCommand = Nothing
            poConnection = Nothing
        End Try
        Return bDataPresent
    End Function
    ''' <summary>
    ''' Inserts one POI under the given leg. Depth and range come in as text typed by the user,
    ''' while latitude, longitude and orientation come in as numbers.
    ''' </summary>
    Friend Function AddPOI(ByVal sType As String, ByVal sName As String, ByVal dLatitude As Double, ByVal dLongitude As Double, ByVal sDepth As String, ByVal sRacon As String, ByVal sLight As String, ByVal sRange As String, ByVal fOrientation As Single, ByVal sLegID As String) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim USFormat As IFormatProvider
        AddPOI = False
        Try
            ' An empty depth or range string is stored as NULL through the parameter rather than
            ' as 0.
            Dim oDepth As Object = DBNull.Value
            Dim oRange As Object = DBNull.Value
            If sDepth <> "" Then
                ' Parsed with the current culture, so under a culture using a comma separator
                ' "12,5" becomes 12.5. A bad string throws FormatException before the connection
                ' opens, and the function returns False.
                oDepth = Double.Parse(sDepth, NumberFormatInfo.CurrentInfo)
            End If
            If sRange <> "" Then
                oRange = Double.Parse(sRange, NumberFormatInfo.CurrentInfo)
            End If
            poConnection.ConnectionString = gsConnectionString
            poCommand.Connection = poConnection
            poCommand.CommandType = CommandType.Text
            ' Formatting numbers with en-US always gives a decimal point. For example, latitude
            ' 51.5 becomes "51.5", whereas a comma culture would write "51,5" and the comma would
            ' split it into two values in the VALUES list.
            USFormat = New CultureInfo("en-US")
            ' use this to always have decimal point
            poCommand.CommandText = "INSERT INTO tbl_POI (Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, LegID, Orientation) " & _
                            "VALUES (" & Quote(sType) & ", " & Quote(sName) & ", " & dLatitude.ToString(USFormat) & ", " & _
                            dLongitude.ToString(USFormat) & ", " & _
                            "@Depth, " & Quote(sRacon) & ", " & Quote(sLight) & ", @Range, " & Quote(sLegID) & ", " & fOrientation.ToString(USFormat) & ")"
            ' Depth and range are bound as float parameters so NULL and culture-free doubles reach
            ' the database without text formatting.
            poCommand.Parameters.Add("@Depth", SqlDbType.Float).Value = oDepth
            poCommand.Parameters.Add("@Range", SqlDbType.Float).Value = oRange
            poConnection.Open()
            poCommand.ExecuteNonQuery()
            AddPOI = True
        Catch poError As Exception
            MessageBox.Show("Error adding POI due to:" & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AddPOI = False
        Finally
            poConnection.Close()
            poConnection.Dispose()
            poCommand = Nothing
            poConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Deletes the POI with this ID. True means the statement ran; it is also True when no row had
    ''' that ID.
    ''' </summary>
    Friend Function DeletePOI(ByVal sPOI_ID As String) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        DeletePOI = False
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.Connection = poConnection
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "Delete FROM tbl_POI WHERE ID = " & Quote(sPOI_ID)
            poConnection.Open()
            poCommand.ExecuteNonQuery()
            DeletePOI = True
        Catch poError As Exception
            MessageBox.Show("Error deleting POI with ID '" & sPOI_ID & "' due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            DeletePOI = False
        Finally
            poConnection.Close()
            poConnection.Dispose()
            poCommand = Nothing
            poConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same parsing, NULL handling and en-US formatting as AddPOI, but rewrites every column of the
    ''' POI with this ID. The leg it belongs to is left unchanged.
    ''' </summary>
    Friend Function UpdatePOI(ByVal sType As String, ByVal sName As String, ByVal dLatitude As Double, ByVal dLongitude As Double, ByVal sDepth As String, ByVal sRacon As String, ByVal sLight As String, ByVal sRange As String, ByVal fOrientation As Single, ByVal sPOI_ID As String) As Boolean
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim USFormat As IFormatProvider
        UpdatePOI = False
        Try
            Dim oDepth As Object = DBNull.Value
            Dim oRange As Object = DBNull.Value
            If sDepth <> "" Then
                oDepth = Double.Parse(sDepth, NumberFormatInfo.CurrentInfo)
            End If
            If sRange <> "" Then
                oRange = Double.Parse(sRange, NumberFormatInfo.CurrentInfo)
            End If
            poConnection.ConnectionString = gsConnectionString
            poCommand.Connection = poConnection
            poCommand.CommandType = CommandType.Text
            USFormat = New CultureInfo("en-US")
            ' use this to always have decimal point
            poCommand.CommandText = "Update tbl_POI Set " & _
                "Type = " & Quote(sType) & ", " & _
                "Name = " & Quote(sName) & ", " & _
                "Latitude = " & dLatitude.ToString(USFormat) & ", " & _
                "Longitude = " & dLongitude.ToString(USFormat) & ", " & _
                "Depth = @Depth, " & _
                "Racon = " & Quote(sRacon) & ", " & _
                "Light = " & Quote(sLight) & ", " & _
                "Range = @Range, " & _
                 "Orientation = " & fOrientation.ToString(USFormat) & _
                 " WHERE ID = " & Quote(sPOI_ID)
            poCommand.Parameters.Add("@Depth", SqlDbType.Float).Value = oDepth
            poCommand.Parameters.Add("@Range", SqlDbType.Float).Value = oRange
            poConnection.Open()
            poCommand.ExecuteNonQuery()
            UpdatePOI = True
        Catch poError As Exception
            MessageBox.Show("Error updating POI with ID '" & sPOI_ID & "' due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            UpdatePOI = False
        Finally
            poConnection.Close()
            poConnection.Dispose()
            poCommand = Nothing
            poConnection = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the next waypoint number for a voyage, always within 1 to 999.
    ''' </summary>
    Friend Function GetNextWaypoint(ByVal sVoyID As String) As Integer
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim poDataAdapter As New SqlCeDataAdapter
        Dim poDataSet As New DataSet
        Dim sLast As String
        Dim iLastWP As Integer
        sLast = ""
        iLastWP = 0
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT tbl_POI.Name FROM tbl_POI INNER JOIN tbl_LEGS ON tbl_LEGS.ID = tbl_POI.LegID " & _
                                    "WHERE (tbl_LEGS.VoyageID = " & Quote(sVoyID) & ") " & _
                                    "AND (tbl_POI.Type = 'Waypoint') ORDER BY tbl_POI.Name DESC;"
            poCommand.Connection = poConnection
            poDataAdapter.SelectCommand = poCommand
            poDataAdapter.Fill(poDataSet, "POI")
            If poDataSet.Tables("POI").Rows.Count > 0 Then
                sLast = CStr(poDataSet.Tables("POI").Rows(0).Item("Name"))
                ' Takes the three characters just before the last one as the number. For a name
                ' ending in "012x" this gives 12, and the function returns 13. A name shorter than
                ' four characters, or non-digits in that place, throws, and the result falls back
                ' to 1.
                iLastWP = CInt(sLast.Substring(sLast.Length - 4, 3))
            Else
                iLastWP = 0
            End If

        Catch poError As Exception
            MessageBox.Show("Error reading database of POIs due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Reset so that the increment below gives 1 after any error.
            iLastWP = 0
        Finally
            poDataAdapter.Dispose()
            poConnection.Close()
            poConnection.Dispose()
            poDataAdapter = Nothing
            poCommand = Nothing
            poConnection = Nothing
        End Try
        ' The increment happens after Try, so the no-rows, error and normal paths all pass through
        ' the same clamping.
        iLastWP += 1
        If iLastWP < 1 Then iLastWP = 1
        ' A last number of 999 would give 1000, which is held at 999, so the top number can be
        ' returned again.
        If iLastWP > 999 Then iLastWP = 999
        Return iLastWP

    End Function
    ''' <summary>
    ''' Returns one letter for the next Leg Start POI of a given leg number in a voyage: "a" when
    ''' fewer than two such POIs exist or on error.
    ''' </summary>
    Friend Function GetNextLeg(ByVal sVoyID As String, ByVal iLegNr As Integer) As String
        Dim poConnection As New SqlCeConnection()
        Dim poCommand As New SqlCeCommand()
        Dim poDataAdapter As New SqlCeDataAdapter
        Dim poDataSet As New DataSet
        Dim sLast As String
        Dim sNext As String
        sLast = ""
        sNext = ""
        Try
            poConnection.ConnectionString = gsConnectionString
            poCommand.CommandType = CommandType.Text
            poCommand.CommandText = "SELECT tbl_POI.Name FROM tbl_POI INNER JOIN tbl_LEGS ON tbl_LEGS.ID = tbl_POI.LegID " & _
                                    "WHERE (tbl_LEGS.VoyageID = " & Quote(sVoyID) & " AND tbl_POI.Type = 'Leg Start' AND tbl_LEGS.Number = " & iLegNr.ToString & ") " & _
                                     "ORDER BY tbl_POI.Name DESC;"
            poCommand.Connection = poConnection
            poDataAdapter.SelectCommand = poCommand
            poDataAdapter.Fill(poDataSet, "POI")
            ' Uses the second row of the descending list, Rows(1), not the first, so at least two
            ' Leg Start names must exist before a letter is derived.
            If poDataSet.Tables("POI").Rows.Count > 1 Then
                sLast = CStr(poDataSet.Tables("POI").Rows(1).Item("Name"))
                ' Takes the second-to-last character of that name. For names sorted descending as
                ' "...c?" then "...b?", Rows(1) gives "b", and the next line turns it into "c".
                sNext = sLast.Substring(sLast.Length - 2, 1)
                ' Adds one to the character code; a name that is too short would throw in the line
                ' above and fall back to "a".
                sNext = Chr(Asc(sNext) + 1)
                ' "z" plus one is "{", which compares greater than "z" as text, so the result is
                ' held at "z".
                If sNext > "z" Then sNext = "z"
            Else
                sNext = "a"
            End If

        Catch poError As Exception
            MessageBox.Show("Error reading database of POIs due to: " & vbCrLf & poError.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            sNext = "a"
        Finally
            poDataAdapter.Dispose()
            poConnection.Close()
            poConnection.Dispose()
            poDataAdapter = Nothing
            poCommand = Nothing
            poConnection = Nothing
        End Try
        Return sNext

    End Function

#End Region

End Class
