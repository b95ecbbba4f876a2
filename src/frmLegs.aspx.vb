Imports VB = Microsoft.VisualBasic
Imports System.Globalization

Partial Public Class frmLegs
    Inherits System.Windows.Forms.Form

#Region "Routines for the Legs Details"

    Private Function FillObject() As Boolean
        'Reads the data from the form in screen and translates it
        'into the business object for insertion into the DB
        Try
            'Read from the screen into the object
            mobjBLLegs.LegDescription = txtDescription.Text
            mobjBLLegs.LegDistance = txtDistance.Text
            mobjBLLegs.LegDraught = txtDraught.Text
            mobjBLLegs.SectorNumber = txtSectorNumber.Text
            mobjBLLegs.SectorDescription = txtSectorDescription.Text
            mobjBLLegs.PrimaryFixing = txtPrimaryFixing.Text
            mobjBLLegs.CrossChecking = txtCrossChecking.Text
            mobjBLLegs.FixFrequency = txtFixFrequency.Text
            mobjBLLegs.BridgeManning = txtBridgeManning.Text
            mobjBLLegs.MaxSpeed = txtMaxSpeed.Text
            mobjBLLegs.EngineCondition = txtEngineCondition.Text

            'Returns the RTF content
            txRTFParallelIndexing.RTF_SaveAsRTF(mobjBLLegs.ParallelIndexing)
            txRTFPositioning.RTF_SaveAsRTF(mobjBLLegs.Positioning)
            txRTFTraffic.RTF_SaveAsRTF(mobjBLLegs.Traffic)
            txRTFReporting.RTF_SaveAsRTF(mobjBLLegs.Reporting)
            txRTFCurrent.RTF_SaveAsRTF(mobjBLLegs.Current)
            txRTFSecurity.RTF_SaveAsRTF(mobjBLLegs.Security)
            txRTFContingencies.RTF_SaveAsRTF(mobjBLLegs.Contingencies)
            txRTFOther.RTF_SaveAsRTF(mobjBLLegs.Other)

            ' Any exception while copying the values returns False, and the caller then skips the
            ' database update.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Private Function FillTabCombos() As Boolean
        '-------------------------------
        'All the lookup tables are at DB level. There is nothing to do now
        '-------------------------------
        Return True
    End Function

    Private Sub AskToConfirmLegDetailsEdit()
        If mbIsUpdatingFromDB = False Then
            ' Only the first edit arms the confirm button. Mode 2 is the only mode that
            ' cmdAllConfirm_Click saves.
            If miOperationToConfirmAllTabs = 0 Then
                cmdAllConfirm.Enabled = True
                cmdAllConfirm.BackColor = Drawing.Color.Yellow
                miOperationToConfirmAllTabs = 2  'For each tab False, for each row True
            End If
        End If
    End Sub

#End Region

#Region "Routines for the PoIs"

    Private Function ClearPOIsTAB() As Boolean
        ' This flag makes the edit handlers skip the confirm prompt while the fields are blanked.
        ' It is reset at the end.
        mbIsUpdatingFromDB = True

        cboPOIType.Enabled = True
        txtPOIName.Enabled = True
        mtxtPOILatitude.Enabled = True
        mtxtPOILongitude.Enabled = True

        txtNumber.Text = ""
        cboPOIType.Text = ""
        txtPOIName.Text = ""
        mtxtPOILatitude.Text = ""
        mtxtPOILongitude.Text = ""
        txtPOIDepth.Text = ""
        txtPOIRacon.Text = ""
        txtPOILight.Text = ""
        txtPOIRange.Text = ""

        txtPOIOrientation.Text = "0"
        utbrPOIOrientation.Value = 0
        txtPOIDepth.Enabled = True
        txtPOIRacon.Enabled = True
        txtPOILight.Enabled = True
        txtPOIRacon.Enabled = True
        txtPOIRange.Enabled = True
        txtPOIOrientation.Enabled = True
        utbrPOIOrientation.Enabled = True

        udName.Visible = False
        udNameAZ.Visible = False
        txtNameAZ.Visible = False

        lblPOIEditing.Visible = False

        lblPOIRange.Text = "Range in nmiles"

        errLeg.SetError(cboPOIType, "")
        errLeg.SetError(txtPOIName, "")
        errLeg.SetError(mtxtPOILatitude, "")
        errLeg.SetError(mtxtPOILongitude, "")
        errLeg.SetError(txtPOIDepth, "")
        errLeg.SetError(txtPOILight, "")
        errLeg.SetError(txtPOIOrientation, "")
        errLeg.SetError(txtPOIRacon, "")
        errLeg.SetError(txtPOIRange, "")

        ' An empty ID is what the duplicate-name checks receive for a new POI.
        msCurrentSelectedPOI_ID = ""
        mbIsUpdatingFromDB = False
    End Function

    Friend Function FillPOIsTAB() As Boolean
        mbIsUpdatingFromDB = True

        ' The grid is detached before the dataset is cleared, then rebound only if the list loads.
        ' A failed load leaves the grid unbound and empty.
        ugdPOI.DataSource = Nothing

        'Clear the table
        If mdsPOIs Is Nothing Then
            mdsPOIs = New DataSet
        Else
            mdsPOIs.Clear()
        End If
        If mobjBLLegs.ListOfPOI(mdsPOIs, gsCurrentSelectedLegID) = True Then
            ugdPOI.DataSource = mdsPOIs

            'Format the columns:
            '   - hide the ID and orientation columns
            '   - captions
            '   - with
            With ugdPOI.DisplayLayout.Bands(0)
                .Columns("ID").Hidden = True
                .Columns("Orientation").Hidden = True

                .Columns("Type").Header.Caption = "Type of POI"
                .Columns("Type").Width = 45

                ' The two format sections show positive values with N and negative values with S.
                ' The backslash escapes the apostrophe, which .NET formats otherwise treat as a
                ' quote. Example: 112.5 shows as 01°12'.5N and -112.5 as 01°12'.5S.
                .Columns("Latitude").Format = "00" & VB.ChrW(176) & "00\'.0##N;00" & VB.ChrW(176) & "00\'.0##S"
                .Columns("Latitude").Width = 45
                ' Same scheme with three degree digits: positive values show E, negative show W.
                .Columns("Longitude").Format = "000" & VB.ChrW(176) & "00\'.0##E;000" & VB.ChrW(176) & "00\'.0##W"
                .Columns("Longitude").Width = 50

                .Columns("Depth").Header.Caption = "Depth [m]"
                .Columns("Depth").Width = 25
                .Columns("Depth").Format = "#0.0"

                .Columns("Racon").Header.Caption = "Racon"
                .Columns("Racon").Width = 22

                .Columns("Light").Width = 60

                .Columns("Range").Header.Caption = "Range [nm]"
                .Columns("Range").Format = "#0.0#"
                .Columns("Range").Width = 25
            End With

            'Select the 1st row in the grid
            'This forces the handler to show the info from the first row with a PoI ID
            ugdPOI.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        End If

        'Any rows to be filled to the POI details?
        If ugdPOI.Rows.Count > 0 Then
            ugdPOI.ActiveRow = ugdPOI.Rows(0)

            'Trouble will come if you add a leg before confirming a pending poi
            msCurrentSelectedPOI_ID = ugdPOI.ActiveRow.Cells("ID").Value.ToString()
            ClearPOIsTAB()
            FillPOIsFields()

            cmdConfirmPOI.Enabled = False
            cmdDeletePOI.Enabled = True
            cmdAddPOI.Enabled = True
        Else
            ClearPOIsTAB()
            cmdConfirmPOI.Enabled = False
            cmdDeletePOI.Enabled = False
            'Add leg has to be enabled so that everytime you can add a leg
            cmdAddPOI.Enabled = True    'First leg & nav aids. From 2nd time on all 3 mandatory are inserted with the leg
        End If
        cmdConfirmPOI.BackColor = UltraTabPageControl13.Tab.ClientAreaAppearance.BackColor

        ' Any pending POI edit state is dropped once the tab has been reloaded from the database.
        miOperationToConfirmPOIs = 0
        mbIsUpdatingFromDB = False
        Return True
    End Function

    Private Sub FillPOIsFields()
        Dim sPOIName As String
        Dim sPOIType As String

        ' This flag makes the edit handlers skip the confirm prompt while fields are filled from
        ' the grid.
        mbIsUpdatingFromDB = True

        cboPOIType.Enabled = True
        txtPOIName.Enabled = True
        mtxtPOILatitude.Enabled = True
        mtxtPOILongitude.Enabled = True

        cboPOIType.Text = ugdPOI.ActiveRow.Cells("Type").Text
        sPOIName = ugdPOI.ActiveRow.Cells("Name").Text
        txtPOIName.Text = sPOIName
        sPOIType = cboPOIType.Text.Trim()

        If sPOIType = "Leg Start" Then
            txtPOIName.Enabled = False
            udName.Visible = False
            ' A seven-character leg start name has no letter suffix, so its type is locked as
            ' well.
            If txtPOIName.Text.Length = 7 Then
                udNameAZ.Visible = False
                txtNameAZ.Visible = False
                cboPOIType.Enabled = False
            Else
                udNameAZ.Minimum = 1
                udNameAZ.Maximum = 26
                ' Minimum and Maximum are set before Value so the value is checked against the
                ' 1..26 range. The second-to-last character of the name is mapped a=1 to z=26,
                ' e.g. 'b' (97+1) gives 2. Any other character falls outside the range and the
                ' assignment throws.
                udNameAZ.Value = Asc(sPOIName.Substring(sPOIName.Length() - 2, 1)) - 96
                udNameAZ.Visible = True
                txtNameAZ.Visible = True
                cboPOIType.Enabled = True
            End If

            txtPOIDepth.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOILight.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOIRange.Enabled = False
            txtPOIOrientation.Enabled = True
            utbrPOIOrientation.Enabled = True
        ElseIf sPOIType = "Nav Aid" Then
            txtPOIName.Enabled = True
            udName.Visible = False
            udNameAZ.Visible = False
            txtNameAZ.Visible = False

            txtPOIDepth.Enabled = False
            txtPOIRacon.Enabled = True
            txtPOILight.Enabled = True
            txtPOIRacon.Enabled = True
            txtPOIRange.Enabled = True
            txtPOIOrientation.Enabled = False
            utbrPOIOrientation.Enabled = False
        ElseIf sPOIType = "Wreck/Danger" Then
            txtPOIName.Enabled = True
            udName.Visible = False
            udNameAZ.Visible = False
            txtNameAZ.Visible = False

            txtPOIDepth.Enabled = True
            txtPOIRacon.Enabled = False
            txtPOILight.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOIRange.Enabled = False
            txtPOIOrientation.Enabled = False
            utbrPOIOrientation.Enabled = False
        ElseIf sPOIType = "Waypoint" Then
            txtPOIName.Enabled = False
            udNameAZ.Visible = False
            txtNameAZ.Visible = False
            udName.Visible = True
            udName.Minimum = 1
            udName.Maximum = 999
            ' The three characters just before the last one must parse as an integer from 1 to
            ' 999, or CInt or the range check throws. Example: a name ending in "012)" gives 12.
            udName.Value = CInt(sPOIName.Substring(sPOIName.Length() - 4, 3))

            txtPOIDepth.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOILight.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOIRange.Enabled = False
            txtPOIOrientation.Enabled = False
            utbrPOIOrientation.Enabled = False
        ElseIf sPOIType = "Changed POI" Then
            txtPOIName.Enabled = True
            udName.Visible = False
            udNameAZ.Visible = False
            txtNameAZ.Visible = False

            txtPOIDepth.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOILight.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOIRange.Enabled = True
            txtPOIOrientation.Enabled = True
            utbrPOIOrientation.Enabled = True
        End If

        mtxtPOILatitude.Text = ugdPOI.ActiveRow.Cells("Latitude").Text
        mtxtPOILongitude.Text = ugdPOI.ActiveRow.Cells("Longitude").Text
        txtPOIDepth.Text = ugdPOI.ActiveRow.Cells("Depth").Text
        txtPOIRacon.Text = ugdPOI.ActiveRow.Cells("Racon").Text
        txtPOILight.Text = ugdPOI.ActiveRow.Cells("Light").Text
        txtPOIRange.Text = ugdPOI.ActiveRow.Cells("Range").Text
        txtPOIOrientation.Text = ugdPOI.ActiveRow.Cells("Orientation").Text
        ' An empty orientation becomes "0" because CInt cannot convert an empty string.
        If txtPOIOrientation.Text = "" Then
            txtPOIOrientation.Text = "0"
        End If
        utbrPOIOrientation.Value = CInt(txtPOIOrientation.Text)

        mbIsUpdatingFromDB = False
    End Sub

    Private Sub AskToConfirmPOIsEdit()
        If mbIsUpdatingFromDB = False Then
            ' Only the first edit after a load or confirm changes state. Mode 2 means a selected
            ' row is being edited, mode 1 means the grid was empty. Add and delete stay disabled
            ' until the edit is confirmed.
            If miOperationToConfirmPOIs = 0 Then
                cmdConfirmPOI.Enabled = True
                cmdConfirmPOI.BackColor = Drawing.Color.Yellow
                If ugdPOI.Rows.Count > 0 Then
                    miOperationToConfirmPOIs = 2
                    lblPOIEditing.Visible = True
                Else
                    miOperationToConfirmPOIs = 1
                    lblPOIEditing.Visible = False
                End If

                cmdAddPOI.Enabled = False
                cmdDeletePOI.Enabled = False
            End If
        End If
    End Sub

#End Region

#Region "Form and grid events"

    Private Sub frmLegs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            mobjBLLegs = New clsLegs()
            mdsMainGrid = New DataSet

            cboPOIType.Items.Clear()
            ' The blank first entry gives an empty selection, which ValidatePOIType rejects.
            cboPOIType.Items.Add("")
            cboPOIType.Items.Add("Leg Start")
            cboPOIType.Items.Add("Nav Aid")
            cboPOIType.Items.Add("Wreck/Danger")
            cboPOIType.Items.Add("Waypoint")
            cboPOIType.Items.Add("Changed POI")

            SetupFormForVoyage()
            SetupText_Boxes()
            SetupTABDesign()

            lblTooltip.Top = 25
            lblTooltip.Left = 50
        Catch ex As Exception
            MessageBox.Show("Unable to display the voyage legs due to:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub frmLegs_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If ugdLegs.Rows.Count >= 1 Then
            ' This puts the button two row heights below the grid top plus 30 pixels, e.g.
            ' 20-pixel rows give top + 70.
            cmdShowAll.Top = ugdLegs.Top + ugdLegs.Rows(0).Height * 2 + 30
        End If
    End Sub

    Private Sub tmrTooltipDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTooltipDisplay.Tick
        lblTooltip.Visible = False
        lblTooltip2.Visible = False
        lblTooltip3.Visible = False
        tmrTooltipDisplay.Stop()
    End Sub

    Private Sub lblTooltip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTooltip.MouseMove
        lblTooltip.Visible = False
    End Sub

    Private Sub ugdLegs_AfterRowResize(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles ugdLegs.AfterRowResize
        lblTooltip.Height = ugdLegs.Rows(0).Height
    End Sub

    Private Sub ugdLegs_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles ugdLegs.BeforeRowsDeleted
        ' Rows are never deleted from the legs grid.
        e.Cancel = True
    End Sub

    Private Sub ugdLegs_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdLegs.AfterRowActivate
        Try
            ' When the filter row is active there is no leg to show, so the detail tabs are
            ' cleared and disabled.
            If ugdLegs.Rows.FilterRow.Activated Then
                ClearForm()
                utabLegs.Enabled = False
                Exit Sub
            End If

            ' The leg ID is stored before the form is refilled, because the fill routines read the
            ' global ID.
            gsCurrentSelectedLegID = ugdLegs.ActiveRow.Cells("ID").Value.ToString()
            utabLegs.Enabled = True
            ClearForm()
            FillForm()
        Catch ex As Exception
            MessageBox.Show("Error in ugdLegs_AfterRowActivate due to:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ugdLegs_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugdLegs.InitializeLayout
        With ugdLegs.DisplayLayout
        End With
    End Sub

    Private Sub ugdLegs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdLegs.Click
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        cmdShowAll.Visible = False
    End Sub

    Private Sub utabLegs_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utabLegs.SelectedTabChanged
        ' Only one confirm button is usable at a time: the POI one on the poi tab, the leg details
        ' one elsewhere.
        cmdConfirmPOI.Enabled = (utabLegs.SelectedTab.Key = "poi")
        cmdAllConfirm.Enabled = Not (utabLegs.SelectedTab.Key = "poi")
        ' The label shows only on the poi tab, and only when no leg detail change is pending
        ' (shown by the yellow colour).
        lblCannotSave.Visible = Not cmdAllConfirm.Enabled And Not (cmdAllConfirm.BackColor = Drawing.Color.Yellow)
    End Sub

    Private Sub cmdAllConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAllConfirm.Click
        ' Mode 0 means nothing is pending, so nothing is saved or reloaded.
        Select Case miOperationToConfirmAllTabs
            Case 0
                Exit Sub
            Case 2
                ' If the form values cannot be copied into the object, the update is skipped, but
                ' the pending state is still reset below.
                If FillObject() Then
                    mobjBLLegs.LegDetailsUpdate(gsCurrentSelectedLegID)
                End If
        End Select

        cmdAllConfirm.Enabled = False
        cmdAllConfirm.BackColor = pnlBottomTop.BackColor
        miOperationToConfirmAllTabs = 0

        ' The main grid is rebuilt from the database so it shows the saved values.
        mdsMainGrid = Nothing
        mdsMainGrid = New DataSet
        FillMainGrid(mdsMainGrid, gsCurrentSelectVoyageID)
        ugdLegs.DataSource = mdsMainGrid

        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        ' A filter on the ID finds the saved leg's row again in the reloaded grid. The filter is
        ' then cleared in both branches so all legs show again.
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, gsCurrentSelectedLegID)
        If ugdLegs.Rows.FilteredInRowCount = 1 Then
            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow = ugdLegs.Rows.GetRowAtVisibleIndex(1)
            ugdLegs.ActiveRow = row
            ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        Else
            ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
            ugdLegs.ActiveRow = ugdLegs.Rows(0)
        End If

        ' The details are re-read for the current leg before the form is refilled.
        mobjBLLegs.LegDetailsRead(gsCurrentSelectedLegID)
        ClearForm()
        FillForm()
    End Sub

    Private Sub cmdShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowAll.Click
        cmdShowAll.Visible = False
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
    End Sub

    Private Sub txRTFFieldsLegDetails_TextHasChanged(ByRef sText As String) Handles txRTFParallelIndexing.TextHasChanged, txRTFPositioning.TextHasChanged, txRTFTraffic.TextHasChanged, txRTFReporting.TextHasChanged, txRTFCurrent.TextHasChanged, txRTFSecurity.TextHasChanged, txRTFContingencies.TextHasChanged, txRTFOther.TextHasChanged
        AskToConfirmLegDetailsEdit()
    End Sub

    Private Sub TextFieldsLegDetails_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrimaryFixing.TextChanged, txtSectorDescription.TextChanged, txtDraught.TextChanged, txtDistance.TextChanged, txtDescription.TextChanged, txtSectorNumber.TextChanged, txtFixFrequency.TextChanged, txtCrossChecking.TextChanged, txtEngineCondition.TextChanged, txtMaxSpeed.TextChanged, txtBridgeManning.TextChanged
        AskToConfirmLegDetailsEdit()
    End Sub

#End Region

#Region "Validation of the PoIs"

    Private Function ValidatePOIs() As Boolean
        ' And rather than AndAlso is used so that every validator runs and every field gets its
        ' error icon set or cleared, even after an earlier check has failed.
        Return ValidatePOIType() And _
                ValidatePOIName() And _
                ValidateLatitude() And _
                ValidateLongitude() And _
                ValidatePOIDepth() And _
                ValidatePOILight() And _
                ValidatePOIRange() And _
                ValidatePOIRacon() And _
                ValidatePOIOrientation()
    End Function

    Private Function ValidatePOIType() As Boolean
        If cboPOIType.Text = "" Then
            errLeg.SetError(cboPOIType, "Select the type of POI to display")
            Return False
        Else
            errLeg.SetError(cboPOIType, "")
            Return True
        End If
    End Function

    Private Function ValidatePOIName() As Boolean
        If txtPOIName.Text = "" Then
            errLeg.SetError(txtPOIName, "Enter a name for the POI")
            Return False
        End If
        ' Square brackets are turned into parentheses before the duplicate check, and the cleaned
        ' name is written back into the box. Whitespace-only names pass the empty test.
        txtPOIName.Text = txtPOIName.Text.Replace("[", "(").Replace("]", ")")
        If cboPOIType.Text = "Waypoint" Then
            ' Only waypoints and leg starts must have unique names. The current POI ID and the
            ' voyage ID are passed with the name.
            If mobjBLLegs.CheckDuplicatePOIName(txtPOIName.Text, msCurrentSelectedPOI_ID, gsCurrentSelectVoyageID) Then
                errLeg.SetError(txtPOIName, "There is another waypoint with the same name. Each waypoint name must be unique.")
                Return False
            Else
                errLeg.SetError(txtPOIName, "")
                Return True
            End If
        ElseIf cboPOIType.Text = "Leg Start" Then
            If mobjBLLegs.CheckDuplicatePOIName(txtPOIName.Text, msCurrentSelectedPOI_ID, gsCurrentSelectVoyageID) Then
                errLeg.SetError(txtPOIName, "There is another leg start marker with the same name. Each leg start name must be unique.")
                Return False
            Else
                errLeg.SetError(txtPOIName, "")
                Return True
            End If
        Else
            errLeg.SetError(txtPOIName, "")
            Return True
        End If
    End Function

    Private Function ValidateLatitude() As Boolean
        ' A text made only of the mask literals counts as empty.
        If mtxtPOILatitude.Text = "°'" & NumberFormatInfo.CurrentInfo.NumberDecimalSeparator Then
            errLeg.SetError(mtxtPOILatitude, "Enter a latitude for the POI")
            Return False
        Else
            Dim dLat, dLong As Double
            ' Both fields are parsed because the chart check needs the pair, so a bad longitude
            ' can also fail the latitude. That is why the message mentions the other coordinate.
            dLat = clsUI.Lat_InMask(mtxtPOILatitude.Text.Trim() & "N", False)
            dLong = clsUI.Long_InMask(mtxtPOILongitude.Text.Trim() & "E", False, False)
            ' 998 and 997 are the values this code treats as bad minutes and bad degrees. Any
            ' other value goes to the chart check.
            If dLat = 998 Then
                errLeg.SetError(mtxtPOILatitude, "Check minutes of latitude")
                Return False
            ElseIf dLat = 997 Then
                errLeg.SetError(mtxtPOILatitude, "Check degrees of latitude")
                Return False
            ElseIf ValidateLatitudeLongitude(dLat, dLong, gdChartsLimits) Then
                errLeg.SetError(mtxtPOILatitude, "")
                Return True
            Else
                errLeg.SetError(mtxtPOILatitude, "Latitude is outside the charts area (or longitude is incorrect)")
                Return False
            End If
        End If
    End Function

    Private Function ValidateLongitude() As Boolean
        If mtxtPOILongitude.Text = "°'" & NumberFormatInfo.CurrentInfo.NumberDecimalSeparator Then
            errLeg.SetError(mtxtPOILongitude, "Enter a longitude for the POI")
            Return False
        Else
            Dim dLat, dLong As Double
            dLat = clsUI.Lat_InMask(mtxtPOILatitude.Text.Trim() & "N", False)
            dLong = clsUI.Long_InMask(mtxtPOILongitude.Text.Trim() & "E", False, False)
            If dLong = 998 Then
                errLeg.SetError(mtxtPOILongitude, "Check minutes of longitude")
                Return False
            ElseIf dLong = 997 Then
                errLeg.SetError(mtxtPOILongitude, "Check degrees of longitude")
                Return False
            ElseIf ValidateLatitudeLongitude(dLat, dLong, gdChartsLimits) Then
                errLeg.SetError(mtxtPOILongitude, "")
                Return True
            Else
                errLeg.SetError(mtxtPOILongitude, "Longitude is outside the charts area (or latitude is incorrect)")
                Return False
            End If
        End If
    End Function

    Private Function ValidateLatitudeLongitude(ByVal dLat As Double, ByVal dLong As Double, ByRef dChartsLimits As Double(,)) As Boolean
        '------------------------------------------------------------
        'This routine: Check the latitude/longitude falls within any of the charts
        '              covered by the selected area
        '              The extremes of each chart are coded as to make is as easy
        '              as reading/comparing the coordinates (no memoisation)
        'Date: July 25th 2007
        '------------------------------------------------------------
        'Arguments: 1. dLat:double - the latitude to be checked
        '2. dLong:double - long to be checked
        '3. dChartsLimits:2-dm array - the limits of all the charts in current area
        '                format: dim first dimension, 1st row for the N latitude, 2nd for the S latitude
        '                dim second array 0 for the W longitude, 1 for the E longitude
        '------------------------------------------------------------
        'Returns:      1. correct_LatLong:boolean - yes, lat/long within charts, no, otherwise
        '------------------------------------------------------------
        Dim bFound As Boolean

        bFound = False
        ' Each chart takes two rows: row i holds the north latitude and west longitude, row i+1
        ' the south latitude and east longitude. All bounds are inclusive. The row count must be
        ' even, or i+1 runs past the array. An empty array skips the loop and returns False.
        ' Example: rows (1.5, 103.0) and (1.0, 104.0) accept lat 1.2, long 103.5.
        For i As Integer = 0 To dChartsLimits.GetUpperBound(0) Step 2
            bFound = bFound Or (dLat <= dChartsLimits(i, 0) _
                            And dLat >= dChartsLimits(i + 1, 0) _
                            And dLong >= dChartsLimits(i, 1) _
                            And dLong <= dChartsLimits(i + 1, 1))
            If bFound Then
                Return True
            End If
        Next

        Return False
    End Function

#End Region

End Class 'frmLegs
