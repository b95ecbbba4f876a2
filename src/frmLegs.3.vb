Imports System.Data.SqlServerCe
Partial Public Class frmLegs
    Inherits System.Windows.Forms.Form

#Region "private and public variables"

#End Region

#Region "Various POI related operations"

#End Region

#Region " POIsTAB"


    ' Validating the POI depth
    Private Function ValidatePOIDepth() As Boolean
        If cboPOIType.Text <> "Wreck/Danger" AndAlso txtPOIDepth.Text = "" Then
            errLeg.SetError(txtPOIDepth, "")
            ValidatePOIDepth = True
        ElseIf txtPOIDepth.Text = "" OrElse Not IsNumeric(txtPOIDepth.Text) Then
            errLeg.SetError(txtPOIDepth, "Enter a valid depth")
            ValidatePOIDepth = False
        Else
            errLeg.SetError(txtPOIDepth, "")
            ValidatePOIDepth = True
        End If
    End Function

    ' Validating the POI light characteristic
    Private Function ValidatePOILight() As Boolean
        If cboPOIType.Text <> "Nav Aid" AndAlso txtPOILight.Text = "" Then
            errLeg.SetError(txtPOILight, "")
            ValidatePOILight = True
        ElseIf txtPOILight.Text = "" Then
            ' For a Nav Aid an empty light is filled with "None" and still fails once, so the user
            ' sees the value before it is saved.
            txtPOILight.Text = "None"
            errLeg.SetError(txtPOILight, "Enter the Nav Aid light characteristics or 'None'")
            ValidatePOILight = False
        Else
            errLeg.SetError(txtPOILight, "")
            ValidatePOILight = True
        End If
    End Function

    ' Validating the POI light range
    Private Function ValidatePOIRange() As Boolean
        If cboPOIType.Text <> "Nav Aid" AndAlso txtPOIRange.Text = "" Then
            errLeg.SetError(txtPOIRange, "")
            ValidatePOIRange = True
        ElseIf txtPOIRange.Text = "" OrElse Not IsNumeric(txtPOIRange.Text) Then
            ' The placeholder is written but False is still returned, so the first confirm stops
            ' and shows it; the next one passes with "0".
            txtPOIRange.Text = "0"
            errLeg.SetError(txtPOIRange, "Enter the Nav Aid light range or '0' if unknown")
            ValidatePOIRange = False
        Else
            errLeg.SetError(txtPOIRange, "")
            ValidatePOIRange = True
        End If
    End Function

    ' Validating the POI Racon
    Private Function ValidatePOIRacon() As Boolean
        If cboPOIType.Text <> "Nav Aid" AndAlso txtPOIRacon.Text = "" Then
            errLeg.SetError(txtPOIRacon, "")
            ValidatePOIRacon = True
        ElseIf txtPOIRacon.Text = "" Then
            txtPOIRacon.Text = "None"
            errLeg.SetError(txtPOIRacon, "Enter the Nav Aid Racon or 'None'")
            ValidatePOIRacon = False
        Else
            errLeg.SetError(txtPOIRacon, "")
            ValidatePOIRacon = True
        End If
    End Function

    ' Validating the POI orientation
    Private Function ValidatePOIOrientation() As Boolean
        ' Types other than Leg Start default an empty orientation to "0" and pass; for Leg Start
        ' an empty box fails because IsNumeric("") is False.
        If cboPOIType.Text <> "Leg Start" AndAlso txtPOIOrientation.Text = "" Then
            txtPOIOrientation.Text = "0"
            errLeg.SetError(txtPOIOrientation, "")
            ValidatePOIOrientation = True
        ElseIf Not IsNumeric(txtPOIOrientation.Text) OrElse CInt(txtPOIOrientation.Text) > 360 OrElse CInt(txtPOIOrientation.Text) < 0 Then
            errLeg.SetError(txtPOIOrientation, "Enter the orientation between 0 and 360")
            ValidatePOIOrientation = False
        Else
            errLeg.SetError(txtPOIOrientation, "")
            ValidatePOIOrientation = True
        End If
    End Function

#End Region

#Region "EditsUI of the Leg Start TAB"

    ' Writes the pending POI add, update or delete to the database
    Private Sub cmdConfirmPOI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirmPOI.Click

        Dim sPOIID As String = ""

        ' Operation codes: 0 nothing pending, 1 add, 2 update, 3 delete. Only add and update are
        ' validated; a delete is written without checking the fields.
        If miOperationToConfirmPOIs > 0 _
                AndAlso miOperationToConfirmPOIs < 3 _
                    AndAlso Not ValidatePOIs() Then Exit Sub

        ' Update and delete take the ID from the grid's active row, so a row must be active when
        ' they are confirmed.
        If miOperationToConfirmPOIs > 1 Then sPOIID = ugdPOI.ActiveRow.Cells("ID").Text

        Select Case miOperationToConfirmPOIs

            Case 0
                Exit Sub
            Case 1

                ' The hemisphere letters appended are always "N" and "E", and both coordinates are
                ' scaled by 100 before storing.
                mobjBLLegs.AddPOI(cboPOIType.Text.Trim, txtPOIName.Text.Trim, _
                            100 * clsUI.Lat_InMask(Me.mtxtPOILatitude.Value.ToString().Trim & "N", True), _
                            100 * clsUI.Long_InMask(Me.mtxtPOILongitude.Value.ToString().Trim & "E", False, True), _
                            txtPOIDepth.Text.Trim, txtPOIRacon.Text.Trim, txtPOILight.Text.Trim, _
                            txtPOIRange.Text.Trim, CSng(txtPOIOrientation.Text.Trim), gsCurrentSelectedLegID)

            Case 2
                mobjBLLegs.UpdatePOI(cboPOIType.Text.Trim, txtPOIName.Text.Trim, _
                            100 * clsUI.Lat_InMask(Me.mtxtPOILatitude.Value.ToString().Trim & "N", True), _
                            100 * clsUI.Long_InMask(Me.mtxtPOILongitude.Value.ToString().Trim & "E", False, True), _
                            txtPOIDepth.Text.Trim, txtPOIRacon.Text.Trim, _
                            txtPOILight.Text.Trim, txtPOIRange.Text.Trim, _
                            CSng(txtPOIOrientation.Text.Trim), sPOIID)
                lblPOIEditing.Visible = False
            Case 3
                mobjBLLegs.DeletePOI(sPOIID)
        End Select

        ' Reloads the grid and fields from the database after the write.
        Call FillPOIsTAB()

    End Sub

    Private Sub cmdDeletePOI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeletePOI.Click
        ' Only a Leg Start named exactly "Leg", the two-digit leg number and the first character
        ' of msDirection is protected, e.g. "Leg 03S" for leg 3. Names carrying a letter suffix do
        ' not match.
        If cboPOIType.Text = "Leg Start" _
               AndAlso txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                & msDirection.Substring(0, 1) Then
            MessageBox.Show("Sorry, you cannot delete the POI marking the start of the leg." & vbCrLf _
                            & "You can however change the POI position or add a new POI.", _
                            "POI cannot be deleted", MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Call ClearPOIsTAB()

        cmdConfirmPOI.Enabled = True
        cmdConfirmPOI.BackColor = Color.Yellow
        miOperationToConfirmPOIs = 3

        cmdDeletePOI.Enabled = False
        cmdAddPOI.Enabled = False
        lblPOIEditing.Visible = False
    End Sub

    Private Sub cmdAddPOI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddPOI.Click
        ' The flag makes the handlers that check it (type change, trackbar, grid row activation)
        ' ignore the changes made while the fields are cleared.
        mbIsUpdatingFromDB = True
        Call ClearPOIsTAB()

        mbIsUpdatingFromDB = False

        cmdConfirmPOI.Enabled = True
        cmdConfirmPOI.BackColor = Color.Yellow
        miOperationToConfirmPOIs = 1

        cmdDeletePOI.Enabled = False
        cmdAddPOI.Enabled = False
        lblPOIEditing.Visible = False
    End Sub

    Private Sub ugdPOI_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdPOI.AfterRowActivate

        If mbIsUpdatingFromDB Then Exit Sub

        ' Activating the filter row clears and locks the editor, since no POI is selected.
        If ugdPOI.Rows.FilterRow.Activated Then
            Call ClearPOIsTAB()

            cboPOIType.Enabled = False
            txtPOIName.Enabled = False
            Me.mtxtPOILatitude.Enabled = False
            Me.mtxtPOILongitude.Enabled = False
            txtPOIDepth.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOILight.Enabled = False
            txtPOIRacon.Enabled = False
            txtPOIRange.Enabled = False
            txtPOIOrientation.Enabled = False
            utbrPOIOrientation.Enabled = False
            cmdDeletePOI.Enabled = False
            Exit Sub
        End If
        msCurrentSelectedPOI_ID = ugdPOI.ActiveRow.Cells("ID").Value.ToString()
        Call ClearPOIsTAB()
        Call FillPOIsFields()

        ' Selecting a row discards any pending operation, so the confirm button is greyed back to
        ' the tab colour and disabled.
        cmdConfirmPOI.BackColor = UltraTabPageControl13.Tab.ClientAreaAppearance.BackColor
        miOperationToConfirmPOIs = 0
        cmdConfirmPOI.Enabled = False
        cmdDeletePOI.Enabled = True
        cmdAddPOI.Enabled = True

    End Sub

    ' Deleting a row from the grid leads to an error... cancel it! 
    ' You must use the dedicated delete button
    Private Sub ugdPOI_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles ugdPOI.BeforeRowsDeleted
        e.Cancel = True
    End Sub

    ' Updating the POI orientation
    Private Sub utbrOrientationPOI_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles utbrPOIOrientation.ValueChanged
        If mbIsUpdatingFromDB Then Exit Sub
        txtPOIOrientation.Text = utbrPOIOrientation.Value.ToString()
    End Sub

    Private Sub txtPOI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPOIName.TextChanged, _
            txtPOIRange.TextChanged, txtPOILight.TextChanged, _
            txtPOIRacon.TextChanged, txtPOIDepth.TextChanged, txtPOIOrientation.TextChanged

        Call AskToConfirmPOIsEdit()

    End Sub

    Private Sub mtxtPOI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles mtxtPOILatitude.TextChanged, mtxtPOILongitude.TextChanged

        Call AskToConfirmPOIsEdit()
    End Sub

    Private Sub cboPOIType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles cboPOIType.TextChanged
        Dim sPOIName As String = ""

        If mbIsUpdatingFromDB Then Exit Sub
        Select Case cboPOIType.Text
            Case "Leg Start"
                txtPOIName.Enabled = False

                udName.Visible = False
                ' Minimum and Maximum are set before Value so the computed value is accepted.
                udNameAZ.Minimum = 1
                udNameAZ.Maximum = 26
                sPOIName = mobjBLLegs.GetNextLeg(gsCurrentSelectVoyageID, mobjBLLegs.LegNumber)
                txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                    & sPOIName & msDirection.Substring(0, 1)
                ' Maps the first letter of the next leg suffix to 1..26, e.g. "c" gives 99 - 97 +
                ' 1 = 3. GetNextLeg must return a string starting with a lowercase letter; any
                ' other value falls outside 1..26 and setting Value throws. Setting Value raises
                ' udNameAZ_ValueChanged, which rebuilds the same name from Chr(96 + 3) = "c".
                udNameAZ.Value = Asc(sPOIName) - AscW("a") + 1
                udNameAZ.Visible = True
                txtNameAZ.Visible = True

                txtPOIDepth.Text = ""
                txtPOIRacon.Text = ""
                txtPOILight.Text = ""
                txtPOIRange.Text = ""
                txtPOIDepth.Enabled = False
                errLeg.SetError(txtPOIDepth, "")
                txtPOIRacon.Enabled = False
                errLeg.SetError(txtPOIRacon, "")
                txtPOILight.Enabled = False
                errLeg.SetError(txtPOILight, "")
                txtPOIRange.Enabled = False
                lblPOIRange.Text = "Range in nmiles"
                errLeg.SetError(txtPOIRange, "")
                txtPOIOrientation.Enabled = True
                utbrPOIOrientation.Enabled = True
            Case "Nav Aid"
                ' Light, Racon and Range are not cleared, so values already in them stay when
                ' switching to Nav Aid.
                txtPOIName.Enabled = True
                udName.Visible = False
                udNameAZ.Visible = False
                txtNameAZ.Visible = False

                txtPOIDepth.Text = ""
                txtPOIOrientation.Text = "0"
                utbrPOIOrientation.Value = 0
                txtPOIDepth.Enabled = False
                errLeg.SetError(txtPOIDepth, "")
                txtPOILight.Enabled = True
                txtPOIRacon.Enabled = True
                txtPOIRange.Enabled = True
                lblPOIRange.Text = "Range in nmiles"
                txtPOIOrientation.Enabled = False
                utbrPOIOrientation.Enabled = False
            Case "Wreck/Danger"
                txtPOIName.Enabled = True

                udName.Visible = False
                udNameAZ.Visible = False
                txtNameAZ.Visible = False

                txtPOIRacon.Text = ""
                txtPOILight.Text = ""
                txtPOIRange.Text = ""
                txtPOIOrientation.Text = "0"
                utbrPOIOrientation.Value = 0
                txtPOIDepth.Enabled = True
                txtPOIRacon.Enabled = False
                errLeg.SetError(txtPOIRacon, "")
                txtPOILight.Enabled = False
                errLeg.SetError(txtPOILight, "")
                txtPOIRange.Enabled = False
                lblPOIRange.Text = "Range in nmiles"
                errLeg.SetError(txtPOIRange, "")
                txtPOIOrientation.Enabled = False
                utbrPOIOrientation.Enabled = False
            Case "Waypoint"
                txtPOIName.Enabled = False

                udName.Visible = True
                ' GetNextWaypoint must return a value within 1..999, or setting Value throws.
                udName.Minimum = 1
                udName.Maximum = 999
                udName.Value = mobjBLLegs.GetNextWaypoint(gsCurrentSelectVoyageID)
                udNameAZ.Visible = False
                txtNameAZ.Visible = False
                ' E.g. waypoint 7 gives "Waypoint 007" followed by the first character of
                ' msDirection; three digits cover the 999 maximum.
                txtPOIName.Text = "Waypoint " & udName.Value.ToString("000") _
                                & msDirection.Substring(0, 1)
                txtPOIDepth.Text = ""
                txtPOIRacon.Text = ""
                txtPOILight.Text = ""
                txtPOIRange.Text = ""
                txtPOIOrientation.Text = "0"
                utbrPOIOrientation.Value = 0
                txtPOIDepth.Enabled = False
                errLeg.SetError(txtPOIDepth, "")
                txtPOIRacon.Enabled = False
                errLeg.SetError(txtPOIRacon, "")
                txtPOILight.Enabled = False
                errLeg.SetError(txtPOILight, "")
                txtPOIRange.Enabled = False
                lblPOIRange.Text = "Range in nmiles"
                errLeg.SetError(txtPOIRange, "")
                txtPOIOrientation.Enabled = False
                utbrPOIOrientation.Enabled = False
            Case "Changed POI"
                txtPOIName.Enabled = True

                udName.Visible = False
                udNameAZ.Visible = False
                txtNameAZ.Visible = False
                txtPOIName.Text = "Chart Correction - deletion"

                txtPOIDepth.Text = ""
                txtPOIRacon.Text = ""
                txtPOILight.Text = ""
                txtPOIRange.Text = ""
                txtPOIDepth.Enabled = False
                errLeg.SetError(txtPOIDepth, "")
                txtPOIRacon.Enabled = False
                errLeg.SetError(txtPOIRacon, "")
                txtPOILight.Enabled = False
                errLeg.SetError(txtPOILight, "")
                txtPOIRange.Enabled = True
                ' For chart corrections the range box holds the size of the drawn lines,
                ' defaulting to 0.6 nmiles.
                txtPOIRange.Text = "0.6"
                lblPOIRange.Text = "Size of lines in nmiles"
                txtPOIOrientation.Enabled = True
                utbrPOIOrientation.Enabled = True
                ' The flag is off here, so the trackbar's ValueChanged copies 45 into the
                ' orientation box.
                utbrPOIOrientation.Value = 45
        End Select

        Call AskToConfirmPOIsEdit()

    End Sub

    Private Sub txtPOIName_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPOIName.Validated
        Call ValidatePOIName()
    End Sub

    Private Sub txtPOIDepth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPOIDepth.Validated
        Call ValidatePOIDepth()
    End Sub

    Private Sub txtPOILight_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPOILight.Validated
        Call ValidatePOILight()
    End Sub

    Private Sub txtPOIRacon_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPOIRacon.Validated
        Call ValidatePOIRacon()
    End Sub

    Private Sub txtPOIRange_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPOIRange.Validated
        Call ValidatePOIRange()
    End Sub


    'If the entered orientation is valid, update the trackbar
    Private Sub txtPOIOrientation_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPOIOrientation.Validated
        If ValidatePOIOrientation() Then
            ' The flag keeps the trackbar's ValueChanged from writing its value back into the text
            ' box being validated.
            mbIsUpdatingFromDB = True
            utbrPOIOrientation.Value = CInt(txtPOIOrientation.Text)
            mbIsUpdatingFromDB = False
        End If
    End Sub

    Private Sub mtxtPOILatitude_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mtxtPOILatitude.Validated
        Call ValidateLatitude()
    End Sub

    Private Sub mtxtPOILongitude_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mtxtPOILongitude.Validated
        Call ValidateLongitude()
    End Sub

    Private Sub udName_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udName.ValueChanged
        Select Case cboPOIType.Text
            Case "Leg Start"
                txtPOIName.Text = "Leg " & udName.Value.ToString("00") & msDirection.Substring(0, 1)
            Case "Waypoint"
                txtPOIName.Text = "Waypoint " & udName.Value.ToString("000") _
                                           & msDirection.Substring(0, 1)
        End Select
    End Sub

    Private Sub udNameAZ_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udNameAZ.ValueChanged
        ' With 0 only txtNameAZ is set, to the plain leg name; txtPOIName keeps its current text.
        If udNameAZ.Value = 0 Then
            txtNameAZ.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") & msDirection.Substring(0, 1)
        Else
            ' 96 is one before the code of "a", so 1..26 maps to "a".."z".
            txtNameAZ.Text = Chr(96 + System.Convert.ToInt32(udNameAZ.Value))
            txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                & txtNameAZ.Text & msDirection.Substring(0, 1)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Adds the Heading 2 style to the eight rich-text note columns of every leg and saves all rows
    ''' in one Update.
    ''' </summary>
    Private Sub cmdAddHeading2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddHeading2.Click
        Dim bNoError As Boolean
        Dim SQLCECommand As SqlCeCommand
        Dim SQLCEConnexion As SqlCeConnection
        Dim SQLCEAdaptater As SqlCeDataAdapter
        Dim dtClone As System.Data.DataSet
        Dim drPortal As DataRow

        Dim sParallel As String
        Dim sPositioning As String
        Dim sTraffic As String
        Dim sCurrent As String
        Dim sSecurity As String
        Dim sReporting As String
        Dim sContingencies As String
        Dim sOther As String


        SQLCEConnexion = New SqlCeConnection
        SQLCECommand = New SqlCeCommand()
        SQLCEAdaptater = New SqlCeDataAdapter()
        dtClone = New DataSet
        bNoError = True
        Try

            SQLCEConnexion.ConnectionString = gsConnectionString

            SQLCECommand.CommandType = CommandType.Text
            SQLCECommand.CommandText = "SELECT * FROM tbl_LEGS;"
            SQLCECommand.Connection = SQLCEConnexion
            SQLCEAdaptater.SelectCommand = SQLCECommand
            ' When Update runs, the builder also generates the UPDATE command for the modified
            ' rows; this needs tbl_LEGS to have a primary key.
            Dim inserter As New SqlCeCommandBuilder(SQLCEAdaptater)
            SQLCEAdaptater.InsertCommand = inserter.GetInsertCommand()

            SQLCEAdaptater.Fill(dtClone, "AllLegs")
            ' An empty table writes nothing and shows no message.
            bNoError = dtClone.Tables("AllLegs").Rows.Count >= 1

            If bNoError Then

                For Each drPortal In dtClone.Tables("AllLegs").Rows

                    With drPortal

                        ' A null column is read as "" and CheckOneString returns True for it, so
                        ' it is written back as an empty string rather than staying null.
                        sParallel = IIf(IsDBNull(.Item("ParallelIndexing")), "", .Item("ParallelIndexing"))
                        If CheckOneString(sParallel) Then .Item("ParallelIndexing") = sParallel

                        sPositioning = IIf(IsDBNull(.Item("Positioning")), "", .Item("Positioning"))
                        If CheckOneString(sPositioning) Then .Item("Positioning") = sPositioning

                        sTraffic = IIf(IsDBNull(.Item("Traffic")), "", .Item("Traffic"))
                        If CheckOneString(sTraffic) Then .Item("Traffic") = sTraffic

                        sReporting = IIf(IsDBNull(.Item("Reporting")), "", .Item("Reporting"))
                        If CheckOneString(sReporting) Then .Item("Reporting") = sReporting

                        sCurrent = IIf(IsDBNull(.Item("TheCurrent")), "", .Item("TheCurrent"))
                        If CheckOneString(sCurrent) Then .Item("TheCurrent") = sCurrent

                        sSecurity = IIf(IsDBNull(.Item("Security")), "", .Item("Security"))
                        If CheckOneString(sSecurity) Then .Item("Security") = sSecurity

                        sContingencies = IIf(IsDBNull(.Item("Contingencies")), "", .Item("Contingencies"))
                        If CheckOneString(sContingencies) Then .Item("Contingencies") = sContingencies

                        sOther = IIf(IsDBNull(.Item("Other")), "", .Item("Other"))
                        If CheckOneString(sOther) Then .Item("Other") = sOther

                    End With
                Next drPortal

                ' Fill and Update open and close the connection themselves, because it is never
                ' opened here.
                SQLCEAdaptater.Update(dtClone, "AllLegs")
                dtClone.AcceptChanges()
            End If

        Catch ex As System.Exception
            MessageBox.Show("Error updating styles", "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bNoError = False
        Finally
            SQLCEAdaptater.Dispose()
            SQLCEConnexion.Close()
            SQLCEConnexion.Dispose()
            SQLCEAdaptater = Nothing
            SQLCECommand = Nothing
            SQLCEConnexion = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds a "Heading 2" paragraph style to an RTF stylesheet in place; returns True when the
    ''' row's column should be written back.
    ''' </summary>
    Private Function CheckOneString(ByRef sRTFString As String) As Boolean

        ' Any text already containing "Heading 2", including body text, is left alone and its
        ' column is not touched, so running the action again changes nothing.
        If sRTFString.Contains("Heading 2") Then Return False

        ' Only inserts when the stylesheet holds this exact Default Paragraph Font entry;
        ' otherwise the text is unchanged but True is still returned, so the column is rewritten
        ' with its old value. The added style is number 17 based on style 0, with 283 twips (about
        ' 0.5 cm) space before and after, \fs24 giving 12 pt, bold and underlined. Style number 17
        ' must not already be used in the document's stylesheet.
        sRTFString = sRTFString.Replace("{\*\cs10\additive Default Paragraph Font;}", "{\*\cs10\additive Default Paragraph Font;}" + _
                                        "{\s17\itap0\widctlpar\sb283\sa283\f0\fs24\b\ul\sbasedon0 Heading 2;}")

        Return True

    End Function

End Class
