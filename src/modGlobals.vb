''' <summary>
''' Values shared by every form and class of the program.
''' </summary>
Module modGlobals

    'Paths and database connection, set by clsMain
    Public gsPath As String = ""
    Public gsDBPath As String = ""
    Public gsConnectionString As String = ""
    'Hidden part of the database password
    Public gsString40 As String = "<DB-PASSWORD-PART3>"

    'Current selections; the program starts on the East-bound reference voyage
    Public gsCurrentSelectVoyageID As String = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36"
    Public gsCurrentSelectedLegID As String = ""
    Public gsCurrentSelectedMapObjectName As String = ""

    'Charts' bounds in degrees.minutes, two rows a chart: (N latitude, W longitude), (S latitude, E longitude)
    Public gdChartsLimits As Double(,) = { _
        {6.3, 95.3}, {0.5, 105.0}, _
        {1.3, 103.15}, {1.0, 104.15}, _
        {1.3, 104.15}, {1.0, 104.45}}

    'Text as a SQL literal, quotes doubled
    Public Function Quote(ByVal sText As String) As String
        Return "'" & Replace(sText, "'", "''") & "'"
    End Function

End Module
