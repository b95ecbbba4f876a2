Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class frmLegs
    Inherits System.Windows.Forms.Form

#Region "Form Functions"

    Friend Sub SetParentForm(ByRef objParentForm As frmMain)
        mobjParentForm = objParentForm
    End Sub

    'Shows the tooltip label for a limited time
    Friend Sub StartTooltipTimer()
        ' The label is sized from the first grid row, so the grid must hold at least one row. It
        ' is 4 px shorter than that row but never under 15 px: a 30 px row gives 26, a 17 px row
        ' gives 15.
        Dim iHeight As Integer = ugdLegs.Rows(0).Height

        iHeight = iHeight - 4
        If iHeight < 15 Then
            iHeight = 15
        End If
        lblTooltip.Height = iHeight
        lblTooltip.Visible = True

        ' Stopping before restarting resets the 10 second countdown, so a repeated call extends
        ' the display instead of being cut short by the earlier timer's tick.
        tmrTooltipDisplay.Stop()
        tmrTooltipDisplay.Interval = 10000
        tmrTooltipDisplay.Start()
    End Sub

    'Selects the leg that holds the POI currently selected on the map
    Friend Sub SelectPOI()
        Dim drFound() As DataRow
        Dim gLegID As Guid

        If gsCurrentSelectedMapObjectName <> "" Then
            If mdsPOIs Is Nothing Then
                mdsPOIs = New DataSet
            Else
                ' Clearing keeps the tables but drops rows from earlier calls, so a POI read
                ' before cannot count twice in the single-match test below.
                mdsPOIs.Clear()
            End If

            If mobjBLLegs.ListOfAllPOI(mdsPOIs) Then
                drFound = mdsPOIs.Tables("AllPOI").Select("Name = " & Quote(gsCurrentSelectedMapObjectName) & " AND VoyageID = " & Quote(gsCurrentSelectVoyageID))
                ' Exactly one match is required: a name missing from this voyage and a name used
                ' twice in it both end in the message below.
                If drFound.GetLength(0) = 1 Then
                    gLegID = CType(drFound(0)("LegID"), Guid)
                    gsCurrentSelectedLegID = gLegID.ToString

                    'Filter the grid on the leg of the POI
                    ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
                    ' The filter compares the hidden ID column with the leg's GUID text, leaving
                    ' only that leg visible; SetupMainGrid clears it again.
                    ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").FilterConditions.Add(FilterComparisionOperator.Equals, gsCurrentSelectedLegID)

                    ' The detail tabs are refreshed only when the filter leaves exactly one row;
                    ' otherwise they keep what they showed before.
                    If ugdLegs.Rows.FilteredInRowCount = 1 Then
                        ClearForm()
                        FillForm()
                        utabLegs.Tabs("poi").Selected = True
                        cmdShowAll.Visible = True
                    End If
                Else
                    MessageBox.Show("Unable to identify the POI. Please make sure that each name is UNIQUE", "POI not found", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Grid Functions"

    'Fills the dataset with the legs of the voyage, converting the RTF fields to plain text
    Private Function FillMainGrid(ByRef dsList As DataSet, ByVal sVoyageID As String) As Boolean
        Dim bResult As Boolean
        Dim cmd As SqlCeCommand
        Dim cn As New SqlCeConnection
        cmd = New SqlCeCommand
        Dim da As New SqlCeDataAdapter

        bResult = True
        Try
            Dim dr As DataRow

            cn.ConnectionString = gsConnectionString
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT Area, Number, Description, Distance, Draught, SectorNr, SectorDescr, PrimaryFixing, CrossChecking, FixFrequency, BridgeManning, MaxSpeed, EngineCondition, ParallelIndexing, Positioning, Traffic, Reporting, TheCurrent, Security, Contingencies, Other, ID FROM tbl_LEGS WHERE VoyageID = @VoyageID ORDER BY Number;"
            cmd.Parameters.AddWithValue("@VoyageID", sVoyageID)
            cmd.Connection = cn
            da.SelectCommand = cmd
            ' Fill adds to any rows already in VoyageLegs, and the count below includes them, so
            ' the caller must clear the dataset first.
            da.Fill(dsList, "VoyageLegs")

            bResult = dsList.Tables("VoyageLegs").Rows.Count > 0
            If bResult Then
                ' The RTF columns are overwritten in place with plain text for grid display. Null
                ' and unreadable RTF both become an empty cell.
                For Each dr In dsList.Tables("VoyageLegs").Rows
                    dr("ParallelIndexing") = ConvertToText(dr("ParallelIndexing"))
                    dr("Traffic") = ConvertToText(dr("Traffic"))
                    dr("Reporting") = ConvertToText(dr("Reporting"))
                    dr("Positioning") = ConvertToText(dr("Positioning"))
                    dr("TheCurrent") = ConvertToText(dr("TheCurrent"))
                    dr("Security") = ConvertToText(dr("Security"))
                    dr("Contingencies") = ConvertToText(dr("Contingencies"))
                    dr("Other") = ConvertToText(dr("Other"))
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("Error reading database of legs for the voyage due to: " & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bResult = False
        Finally
            ' Fill opens and closes the connection itself; this cleanup runs on success and on
            ' failure alike.
            da.Dispose()
            cn.Close()
            cn.Dispose()
            da = Nothing
            cmd = Nothing
            cn = Nothing
        End Try

        Return bResult

    End Function

    'Converts an RTF database field to plain text
    Private Function ConvertToText(ByRef objDBFieldData As Object) As String
        ' DBNull is returned as an empty string before CStr, which would throw on it.
        If IsDBNull(objDBFieldData) Then
            Return ""
        End If

        Try
            ' One hidden control is reused for every conversion. If setting Rtf fails, an empty
            ' string is returned rather than raw RTF codes.
            rtfConvertToText.Rtf = CStr(objDBFieldData)
            ConvertToText = rtfConvertToText.Text
        Catch ex As Exception
            ConvertToText = ""
        End Try
    End Function

    'Reads the direction of the voyage
    Private Function ReadVoyageDetails(ByVal sVoyageID As String, ByRef sVoyDirection As String) As Boolean
        ' An empty ID returns before the database is read, leaving sVoyDirection as the caller
        ' passed it.
        If sVoyageID = "" Then
            Return False
        End If

        Dim bResult As Boolean
        Dim cmd As SqlCeCommand
        Dim cn As New SqlCeConnection
        cmd = New SqlCeCommand
        Dim da As New SqlCeDataAdapter
        Dim dsVoyage As New DataSet

        bResult = True
        Try
            cn.ConnectionString = gsConnectionString
            cmd.CommandType = CommandType.Text
            cmd.CommandText = "SELECT * FROM tbl_VOYAGES WHERE ID = @ID;"
            cmd.Parameters.AddWithValue("@ID", sVoyageID)
            cmd.Connection = cn
            da.SelectCommand = cmd
            da.Fill(dsVoyage, "SelectedVoyage")

            ' Direction is assigned only when exactly one voyage row matches.
            bResult = dsVoyage.Tables("SelectedVoyage").Rows.Count = 1
            If bResult Then
                With dsVoyage.Tables("SelectedVoyage").Rows(0)
                    ' A null Direction becomes an empty string.
                    sVoyDirection = CStr(IIf(IsDBNull(.Item("Direction")), "", .Item("Direction")))
                End With
            End If

        Catch ex As Exception
            MessageBox.Show("Error reading voyage data for ID: " & sVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bResult = False
        Finally
            da.Dispose()
            cn.Close()
            cn.Dispose()
            da = Nothing
            cmd = Nothing
            cn = Nothing
        End Try

        ReadVoyageDetails = bResult

    End Function

    'Links the grid to the dataset and sets up its columns and behaviour
    Private Sub SetupMainGrid()
        ' The grid is bound first because its columns come from the bound table. Every column key
        ' below must appear in the SELECT in FillMainGrid.
        ugdLegs.DataSource = mdsMainGrid

        ugdLegs.DisplayLayout.Bands(0).Columns("ID").Hidden = True
        ugdLegs.DisplayLayout.Bands(0).Columns("Area").Width = 97
        ugdLegs.DisplayLayout.Bands(0).Columns("Number").Header.Caption = "Leg Nr"
        ugdLegs.DisplayLayout.Bands(0).Columns("Number").Width = 25
        ugdLegs.DisplayLayout.Bands(0).Columns("Description").Header.Caption = "Leg Description"
        ugdLegs.DisplayLayout.Bands(0).Columns("Description").Width = 300
        ugdLegs.DisplayLayout.Bands(0).Columns("Distance").Header.Caption = "Distance"
        ugdLegs.DisplayLayout.Bands(0).Columns("Distance").Width = 75
        ugdLegs.DisplayLayout.Bands(0).Columns("Draught").Header.Caption = "Draught"
        ugdLegs.DisplayLayout.Bands(0).Columns("Draught").Width = 82
        ugdLegs.DisplayLayout.Bands(0).Columns("SectorNr").Header.Caption = "Sector Nr"
        ugdLegs.DisplayLayout.Bands(0).Columns("SectorNr").Width = 30
        ugdLegs.DisplayLayout.Bands(0).Columns("SectorDescr").Header.Caption = "Sector Description"
        ugdLegs.DisplayLayout.Bands(0).Columns("PrimaryFixing").Header.Caption = "Primary Fixing"
        ugdLegs.DisplayLayout.Bands(0).Columns("CrossChecking").Header.Caption = "Cross-Checking"
        ugdLegs.DisplayLayout.Bands(0).Columns("FixFrequency").Header.Caption = "Fix Frequency"
        ugdLegs.DisplayLayout.Bands(0).Columns("BridgeManning").Header.Caption = "Bridge Manning"
        ugdLegs.DisplayLayout.Bands(0).Columns("MaxSpeed").Header.Caption = "Max. Speed"
        ugdLegs.DisplayLayout.Bands(0).Columns("EngineCondition").Header.Caption = "Engine Condition"
        ugdLegs.DisplayLayout.Bands(0).Columns("ParallelIndexing").Header.Caption = "Parallel Indexing"
        ugdLegs.DisplayLayout.Bands(0).Columns("Positioning").Header.Caption = "Positioning"
        ugdLegs.DisplayLayout.Bands(0).Columns("Traffic").Header.Caption = "Traffic"
        ugdLegs.DisplayLayout.Bands(0).Columns("TheCurrent").Header.Caption = "Current"
        ugdLegs.DisplayLayout.Bands(0).Columns("Security").Header.Caption = "Security"
        ugdLegs.DisplayLayout.Bands(0).Columns("Contingencies").Header.Caption = "Contingencies"
        ugdLegs.DisplayLayout.Bands(0).Columns("Other").Header.Caption = "Other"

        ' This removes the ID filter that SelectPOI sets, so loading a voyage always shows all of
        ' its legs.
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()

        ugdLegs.UpdateMode = UpdateMode.OnCellChangeOrLostFocus
        ugdLegs.DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.FromArgb(255, 255, 156)
        ugdLegs.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
        ugdLegs.DisplayLayout.Override.CellMultiLine = DefaultableBoolean.True
        ' Synchronized sizing means resizing one row resizes every row, so all rows keep one
        ' height. StartTooltipTimer relies on this when it reads the first row.
        ugdLegs.DisplayLayout.Override.RowSizing = RowSizing.Sychronized
        ugdLegs.DisplayLayout.Override.DefaultRowHeight = 30
        ugdLegs.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select
    End Sub

    'Sets up the main grid which shows all of the legs for this voyage.
    Friend Sub SetupFormForVoyage()
        '*******************************************************************************
        'Purpose:   Sets up the form
        '
        'Inputs:    gsCurrentSelectVoyageID
        'Returns:   Nothing
        'Modifies:  Nothing
        '*******************************************************************************
        Dim bDisableAddDeletePOI As Boolean

        'This prevents SetupFormForLeg from executing...
        mbIsUpdatingFromDB = True

        'Fill table for the selected voyage
        mdsMainGrid.Clear()
        ' Rows come back ordered by Number, so row 0 below is the lowest-numbered leg.
        FillMainGrid(mdsMainGrid, gsCurrentSelectVoyageID)

        SetupMainGrid()

        'Set the first row as active
        ugdLegs.ActiveRow = ugdLegs.Rows(0)
        ugdLegs.Rows(0).Selected = True
        ' The current leg is set without going through the row-selection path, which the flag
        ' above holds off.
        gsCurrentSelectedLegID = ugdLegs.ActiveRow.Cells("ID").Value.ToString

        'Allow editing capability only if the voyage is NOT a parent (such as the Sinope race) )
        If (gsCurrentSelectVoyageID = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36") OrElse (gsCurrentSelectVoyageID = "57b9dd38-59aa-4e7d-969e-26d229eb858f") Then
            ' Voyages in this fixed list are view-only: the POI add, delete and confirm buttons
            ' are hidden and lblCannotEdit is shown. Any other voyage that must be view-only has
            ' to be added here.
            bDisableAddDeletePOI = True
        Else
            bDisableAddDeletePOI = False
        End If
        'POIs
        cmdDeletePOI.Visible = Not bDisableAddDeletePOI
        cmdAddPOI.Visible = Not bDisableAddDeletePOI
        cmdAllConfirm.Visible = Not bDisableAddDeletePOI
        lblCannotEdit.Visible = bDisableAddDeletePOI
        cmdConfirmPOI.Visible = Not bDisableAddDeletePOI

        lblPOIEditing.Visible = False
        ' msDirection is passed by reference. When the read fails it keeps the previous voyage's
        ' direction, which is then shown in both boxes.
        ReadVoyageDetails(gsCurrentSelectVoyageID, msDirection)
        txtDirectionForGrid.Text = msDirection
        txtDirection.Text = msDirection 'msDirection is also set within ReadVoyageDetails

        ' Reset only after every control above has been filled, so change handlers that check the
        ' flag ignore the programmatic updates.
        mbIsUpdatingFromDB = False

    End Sub

    'Sets the font of the text boxes
    Private Sub SetupText_Boxes()
        rtfConvertToText.Text = ""

        Dim fntText As New Font("Arial", 10.0!, FontStyle.Regular, GraphicsUnit.Point)
        txtDistance.Font = fntText
        txtDraught.Font = fntText
        txtDescription.Font = fntText
        txtSectorNumber.Font = fntText
        txtSectorDescription.Font = fntText
        txtPrimaryFixing.Font = fntText
        txtCrossChecking.Font = fntText
        txtFixFrequency.Font = fntText
        txtBridgeManning.Font = fntText
        txtMaxSpeed.Font = fntText
        txtEngineCondition.Font = fntText
    End Sub

    'Sets the background colour of the TABs
    Private Sub SetupTABDesign()
        UltraTabPageControl1.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl2.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl3.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl4.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl5.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl6.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl7.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl9.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl10.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl11.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl12.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
        UltraTabPageControl13.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
    End Sub

#End Region

#Region "TAB Operations"

    'Routine to clear the fields displayed on the three types of TABs
    Private Function ClearForm() As Boolean
        ' Taken from the current culture so the lat/long masks use the separator the user types.
        ' With "," the latitude mask becomes 9#\°9#\',999.
        Dim sDecimalSeparator As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        'Place holder flag
        mbIsUpdatingFromDB = True

        'Section A - Description
        txtDistance.Text = ""
        txtDraught.Text = ""
        txtDescription.Text = ""
        txtSectorNumber.Text = ""
        txtSectorDescription.Text = ""
        txtPrimaryFixing.Text = ""
        txtCrossChecking.Text = ""
        txtFixFrequency.Text = ""
        txtBridgeManning.Text = ""
        txtMaxSpeed.Text = ""
        txtEngineCondition.Text = ""

        'Section B - Activities
        txRTFParallelIndexing.RTF_TextOnly = ""
        txRTFParallelIndexing.RTF_ParentForm(Me)
        txRTFParallelIndexing.RTF_IsShowingToolbars = False

        txRTFPositioning.RTF_TextOnly = ""
        txRTFPositioning.RTF_ParentForm(Me)
        txRTFPositioning.RTF_IsShowingToolbars = False

        txRTFTraffic.RTF_TextOnly = ""
        txRTFTraffic.RTF_ParentForm(Me)
        txRTFTraffic.RTF_IsShowingToolbars = False

        txRTFReporting.RTF_TextOnly = ""
        txRTFReporting.RTF_ParentForm(Me)
        txRTFReporting.RTF_IsShowingToolbars = False

        txRTFCurrent.RTF_TextOnly = ""
        txRTFCurrent.RTF_ParentForm(Me)
        txRTFCurrent.RTF_IsShowingToolbars = False

        txRTFSecurity.RTF_TextOnly = ""
        txRTFSecurity.RTF_ParentForm(Me)
        txRTFSecurity.RTF_IsShowingToolbars = False

        txRTFContingencies.RTF_TextOnly = ""
        txRTFContingencies.RTF_ParentForm(Me)
        txRTFContingencies.RTF_IsShowingToolbars = False

        txRTFOther.RTF_TextOnly = ""
        txRTFOther.RTF_ParentForm(Me)
        txRTFOther.RTF_IsShowingToolbars = False

        'Clear older contents of the POIs TAB
        ClearPOIsTAB()
        ugdPOI.DataSource = Nothing  'Only option... a.ClearItems and a.Clear generate and unable to release COM error.

        'Reset colour
        mtxtPOILatitude.PromptCharacterAppearance.ForeColor = Color.Silver
        mtxtPOILongitude.PromptCharacterAppearance.ForeColor = Color.Silver

        'Reset the title
        lblSelected.Text = "No leg selected - please click on a row of the table below"
        cmdAllConfirm.Enabled = False
        cmdAllConfirm.BackColor = pnlBottomTop.BackColor
        cmdShowAll.Visible = False  'ONLY show this button in POIs (triggered there)
        ' Reset together with disabling cmdAllConfirm, so no pending confirm-all operation carries
        ' over to the next leg.
        miOperationToConfirmAllTabs = 0
        'Ensure that the line below is the same as Line 233 at frmInformation.vb in SMSLBL project

        'Set the masked editx
        mtxtPOILatitude.InputMask = "9#\°9#\'" & sDecimalSeparator & "999"
        ' Longitude has three degree positions against two for latitude, since longitude runs to
        ' 180 degrees and latitude only to 90.
        mtxtPOILongitude.InputMask = "99#\°9#\'" & sDecimalSeparator & "999"
        ' Only the literal characters are set, so the fields start empty with the separators
        ' already in place.
        mtxtPOILatitude.Text = "°'" & sDecimalSeparator
        mtxtPOILongitude.Text = "°'" & sDecimalSeparator

        'Place holder flag
        mbIsUpdatingFromDB = False

    End Function

    'When the grid for the active row is clicked, the details of the selected Leg is displayed on ALL six TABs.
    Private Function FillForm() As Boolean

        'Place holder flag
        mbIsUpdatingFromDB = True

        'Read the details of the Leg from the database
        mobjBLLegs.LegDetailsRead(gsCurrentSelectedLegID)
        ' The tabs are enabled only once a leg has been read.
        utabLegs.Enabled = True

        'Section A - Description
        txtNumber.Text = mobjBLLegs.LegNumber.ToString
        txtDescription.Text = mobjBLLegs.LegDescription
        txtDistance.Text = mobjBLLegs.LegDistance
        txtDraught.Text = mobjBLLegs.LegDraught
        txtSectorNumber.Text = mobjBLLegs.SectorNumber
        txtSectorDescription.Text = mobjBLLegs.SectorDescription
        txtPrimaryFixing.Text = mobjBLLegs.PrimaryFixing
        txtCrossChecking.Text = mobjBLLegs.CrossChecking
        txtFixFrequency.Text = mobjBLLegs.FixFrequency
        txtBridgeManning.Text = mobjBLLegs.BridgeManning
        txtMaxSpeed.Text = mobjBLLegs.MaxSpeed
        txtEngineCondition.Text = mobjBLLegs.EngineCondition

        'Section B - Activities
        'If there are any errors loading the RTF information, the routine will clear the contents
        txRTFParallelIndexing.RTF_LoadAsRTF((mobjBLLegs.ParallelIndexing))
        txRTFPositioning.RTF_LoadAsRTF((mobjBLLegs.Positioning))
        txRTFTraffic.RTF_LoadAsRTF((mobjBLLegs.Traffic))
        txRTFReporting.RTF_LoadAsRTF((mobjBLLegs.Reporting))
        txRTFCurrent.RTF_LoadAsRTF((mobjBLLegs.Current))
        txRTFSecurity.RTF_LoadAsRTF((mobjBLLegs.Security))
        txRTFContingencies.RTF_LoadAsRTF((mobjBLLegs.Contingencies))
        txRTFOther.RTF_LoadAsRTF((mobjBLLegs.Other))

        'CHART OBJECTS TAB - Fills contents of grid.
        FillPOIsTAB()

        'Alter header to reflect the current leg displayed
        lblSelected.Text = "Leg " & mobjBLLegs.LegNumber.ToString & " - " & mobjBLLegs.LegDescription.Replace(Chr(13) & Chr(10), " ")

        ' The flag is a plain Boolean, not a counter, so it is set to False here regardless of its
        ' earlier value. A caller that needs it held across this call must set it again
        ' afterwards.
        mbIsUpdatingFromDB = False

        FillForm = True

    End Function

#End Region

End Class
