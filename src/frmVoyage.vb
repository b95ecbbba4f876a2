' Manages the voyages stored in the SQL Server Compact database: the user picks the current
' voyage, edits its details, creates one by importing a file or copying an existing or reference
' voyage, exports one to a compressed file, or deletes one. ReadVoyage loads the voyage whose ID
' is in the global gsCurrentSelectVoyageID into the module fields, FillForm pushes those fields
' into the controls, and UpdateVoyage writes edits back. Import and copy both end in AddVoyage,
' which inserts a voyage with its legs and points of interest; export and copy read the same three
' tables into one DataSet. Every successful change repeats one refresh order: set the global ID,
' ReadVoyage, ClearForm, FillCombos, FillForm, then set up the legs form again. The flag
' mbIsUpdateFromDB is raised around each programmatic fill so the change handlers react only to
' the user's own edits.
Imports System.Data.SqlServerCe
Imports System.Transactions
Public Class frmVoyage

    ''' <summary>
    ''' Main form that FillForm and every refresh sequence call into, so it must be set through
    ''' SetParentForm before the form loads.
    ''' </summary>
    Private mobjParentForm As frmMain
    ''' <summary>
    ''' Guard raised while code, not the user, changes controls; the TextChanged, ValueChanged and
    ''' ExpandedStateChanged handlers exit at once while it is True, so a fill neither enables
    ''' Confirm nor shows the draught warning. It starts True so nothing reacts before Load has
    ''' finished.
    ''' </summary>
    Private mbIsUpdateFromDB As Boolean = True
    ''' <summary>
    ''' Cached copy of the current voyage row as read by ReadVoyage; FillForm shows these values,
    ''' and UpdateVoyage compares the draught with msVesselDraught to decide whether the legs need
    ''' the new draught too. Null text columns arrive as empty strings and null dates as today.
    ''' </summary>
    Private msVoyageDirection As String = ""
    Private msVesselName As String = ""
    Private msVoyageNumber As String = ""
    Private msVesselDraught As String = ""
    Private mdatVoyageStartDate As DateTime
    Private mdatVoyageEndDate As DateTime
    ''' <summary>
    ''' Holds the table "Voyages" from ListOfVoyages; all four voyage combos bind to this one table,
    ''' and FillCombos replaces it on every call.
    ''' </summary>
    Private mdsListOfVoyages As DataSet

    ''' <summary>
    ''' ReadVoyage must fill the fields before FillForm copies them, and FillCombos runs once the
    ''' global ID is known so each combo opens on the current voyage.
    ''' </summary>
    Private Sub frmVoyage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mbIsUpdateFromDB = True
        ReadVoyage(gsCurrentSelectVoyageID)
        ClearForm()
        FillCombos()
        FillForm()
        ' Each helper above lowers the flag on exit, so these lines run with it False; the two
        ' Expanded handlers then leave only the Select group open.
        cmdVoyageSelect.Enabled = False
        ugrpCreateVoyage.Expanded = False
        ugrpSelectVoyage.Expanded = True
        lblVoyageDraughtWarning.Visible = False
        mbIsUpdateFromDB = False
    End Sub

    ''' <summary>
    ''' Returns all five action buttons to the disabled, grey state and hides the draught warning.
    ''' The combo and option handlers call it first and then enable only their own button, so right
    ''' after a click that button is the only one lit.
    ''' </summary>
    Private Sub ClearForm()
        mbIsUpdateFromDB = True
        cmdVoyageSelect.Enabled = False
        cmdVoyageSelect.BackColor = Color.LightSteelBlue
        cmdVoyageConfirm.Enabled = False
        cmdVoyageConfirm.BackColor = Color.LightSteelBlue
        cmdVoyageDelete.Enabled = False
        cmdVoyageDelete.BackColor = Color.LightSteelBlue
        cmdVoyageExport.Enabled = False
        cmdVoyageExport.BackColor = Color.LightSteelBlue
        cmdVoyageCreate.Enabled = False
        cmdVoyageCreate.BackColor = Color.LightSteelBlue
        lblVoyageDraughtWarning.Visible = False
        mbIsUpdateFromDB = False
    End Sub
    ''' <summary>
    ''' Copies the cached fields into the inputs. For the two reference voyages (the IDs that
    ''' DeleteVoyage refuses to remove and that CopyVoyage uses for East and West), vessel name,
    ''' voyage number, draught and dates become read-only; any other voyage makes them editable
    ''' again.
    ''' </summary>
    Private Sub FillForm()

        mbIsUpdateFromDB = True
        txtDirection.Text = msVoyageDirection
        txtVesselName.Text = msVesselName
        txtVoyageNumber.Text = msVoyageNumber
        txtVesselDraught.Text = msVesselDraught

        ' Setting Value fires ValueChanged, which the raised flag turns into a no-op instead of
        ' enabling Confirm.
        udatStartVoyage.Value = mdatVoyageStartDate
        udatEndVoyage.Value = mdatVoyageEndDate
        ' Update the parent form
        mobjParentForm.UpdateCurrentVoyage(gsCurrentSelectVoyageID)
        If gsCurrentSelectVoyageID = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36" OrElse gsCurrentSelectVoyageID = "57b9dd38-59aa-4e7d-969e-26d229eb858f" Then
            txtVesselDraught.ReadOnly = True
            txtVesselName.ReadOnly = True
            txtVoyageNumber.ReadOnly = True
            udatStartVoyage.ReadOnly = True
            udatEndVoyage.ReadOnly = True
        Else
            txtVesselDraught.ReadOnly = False
            txtVesselName.ReadOnly = False
            txtVoyageNumber.ReadOnly = False
            udatStartVoyage.ReadOnly = False
            udatEndVoyage.ReadOnly = False
        End If
        mbIsUpdateFromDB = False
    End Sub

    ''' <summary>
    ''' Rebinds all four voyage combos to a fresh list. Controls on one form bound to the same
    ''' DataTable share a single CurrencyManager, so moving the position of one moves the others;
    ''' each SelectedIndex is set to the row of the current voyage. If ListOfVoyages fails or finds
    ''' no rows, the combos keep their earlier binding.
    ''' </summary>
    Private Sub FillCombos()
        mbIsUpdateFromDB = True
        ' Get the list of all voyages
        mdsListOfVoyages = New DataSet
        If ListOfVoyages(mdsListOfVoyages) Then
            cboSelectExisting.DataSource = mdsListOfVoyages.Tables("Voyages")
            cboSelectExisting.DisplayMember = "VoyageDescription"
            cboSelectExisting.ValueMember = "ID"
            cboSelectExisting.SelectedIndex = SelectComboIndexForValue(cboSelectExisting, gsCurrentSelectVoyageID)

            cboDeleteExisting.DataSource = mdsListOfVoyages.Tables("Voyages")
            cboDeleteExisting.DisplayMember = "VoyageDescription"
            cboDeleteExisting.ValueMember = "ID"
            cboDeleteExisting.SelectedIndex = SelectComboIndexForValue(cboDeleteExisting, gsCurrentSelectVoyageID)

            cboExportExisting.DataSource = mdsListOfVoyages.Tables("Voyages")
            cboExportExisting.DisplayMember = "VoyageDescription"
            cboExportExisting.ValueMember = "ID"
            cboExportExisting.SelectedIndex = SelectComboIndexForValue(cboExportExisting, gsCurrentSelectVoyageID)

            cboExistingVoyage.DataSource = mdsListOfVoyages.Tables("Voyages")
            cboExistingVoyage.DisplayMember = "VoyageDescription"
            cboExistingVoyage.ValueMember = "ID"
            cboExistingVoyage.SelectedIndex = SelectComboIndexForValue(cboExistingVoyage, gsCurrentSelectVoyageID)
        End If
        mbIsUpdateFromDB = False
    End Sub

    ''' <summary>
    ''' Returns the index of the first row whose ID, compared as a string, equals sValue, or -1 when
    ''' none does. It steps cboSelectExisting through each index so that SelectedValue reflects that
    ''' row. Example: with three voyages and the current ID in the second row, indexes 0 and 1 are
    ''' visited and 1 is returned.
    ''' </summary>
    Private Function SelectComboIndexForValue(ByVal objCombo As ComboBox, ByVal sValue As String) As Integer
        mbIsUpdateFromDB = True
        For ixCombo As Integer = 0 To cboSelectExisting.Items.Count - 1
            cboSelectExisting.SelectedIndex = ixCombo
            If cboSelectExisting.SelectedValue.ToString = sValue Then
                Return ixCombo
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A user edit of the draught enables Confirm and also shows lblVoyageDraughtWarning, because a
    ''' confirmed draught change is written to every leg of the voyage by UpdateVoyage.
    ''' </summary>
    Private Sub txtVesselDraught_TextChanged( _
    ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVesselDraught.TextChanged
        If mbIsUpdateFromDB Then Exit Sub
        cmdVoyageConfirm.Enabled = True
        cmdVoyageConfirm.BackColor = Color.Yellow
        lblVoyageDraughtWarning.Visible = True
    End Sub

    ''' <summary>
    ''' Name and number edits only enable Confirm; unlike the draught, they touch no leg rows.
    ''' </summary>
    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtVesselName.TextChanged, txtVoyageNumber.TextChanged
        If mbIsUpdateFromDB Then Exit Sub
        cmdVoyageConfirm.Enabled = True
        cmdVoyageConfirm.BackColor = Color.Yellow

    End Sub

    ''' <summary>
    ''' Shared by both date pickers, it keeps the end date from falling before the start: whenever
    ''' start is later than end, end is set to start. The flag is raised around that assignment so
    ''' the nested ValueChanged returns at once instead of re-entering. Example: end on day 10 and
    ''' start moved to day 12 makes end day 12, and Confirm lights up.
    ''' </summary>
    Private Sub udatStartVoyage_ValueChanged( _
    ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles udatStartVoyage.ValueChanged, udatEndVoyage.ValueChanged
        If mbIsUpdateFromDB Then Exit Sub
        If udatStartVoyage.Value > udatEndVoyage.Value Then
            mbIsUpdateFromDB = True
            udatEndVoyage.Value = udatStartVoyage.Value
            mbIsUpdateFromDB = False
        End If
        cmdVoyageConfirm.Enabled = True
        cmdVoyageConfirm.BackColor = Color.Yellow

    End Sub

    ''' <summary>
    ''' All three fields are checked before stopping, so every empty one gets its error icon in one
    ''' pass; an empty message clears an earlier icon, and whitespace-only input counts as empty.
    ''' </summary>
    Private Sub cmdVoyageConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoyageConfirm.Click
        ' Confirm the updates to the voyage's details
        Dim bHasError As Boolean = False
        ' Validate the input fields
        If txtVesselName.Text.Trim = "" Then
            errProvVoyage.SetError(txtVesselName, "Enter a vessel name")
            bHasError = True
        Else
            errProvVoyage.SetError(txtVesselName, "")
        End If

        If txtVoyageNumber.Text.Trim = "" Then
            errProvVoyage.SetError(txtVoyageNumber, "Enter a voyage number")
            bHasError = True
        Else
            errProvVoyage.SetError(txtVoyageNumber, "")
        End If

        If txtVesselDraught.Text.Trim = "" Then
            errProvVoyage.SetError(txtVesselDraught, "Enter the voyage mean draught")
            bHasError = True
        Else
            errProvVoyage.SetError(txtVesselDraught, "")
        End If

        If bHasError Then Exit Sub

        ' Update the voyage details
        Dim hasDraughtChanged As Boolean = False
        ' After a successful write the combos are refilled so their descriptions show the new
        ' name, number and start date. The legs form is set up again only when UpdateVoyage
        ' reports a draught change, since only then were leg rows rewritten.
        If UpdateVoyage(gsCurrentSelectVoyageID, hasDraughtChanged) Then
            ClearForm()
            FillCombos()
            mobjParentForm.UpdateCurrentVoyage(gsCurrentSelectVoyageID)
            If hasDraughtChanged Then mobjParentForm.mobjFormLegs.SetupFormForVoyage()
            MessageBox.Show("The voyage details have been updated.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    ''' <summary>
    ''' Creates a voyage by one of three routes chosen by the option buttons: import from a .dat
    ''' file, copy a reference voyage by direction, or copy the voyage chosen in cboExistingVoyage.
    ''' A route that succeeds makes the new voyage current and runs the standard refresh; on failure
    ''' the global current ID is left as it was.
    ''' </summary>
    Private Sub cmdVoyageCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoyageCreate.Click

        Dim sNewVoyID As String = ""

        ' Create or copy a voyage.
        If optImport.Checked Then

            Dim dsNewVoyageData As New DataSet

            mobjFileDialog.Filter = "Voyage Data File|*.dat"
            ' The My Documents default is applied only while the dialog has no folder, so later
            ' opens keep whatever folder the shared dialog already holds.
            If mobjFileDialog.InitialDirectory = "" Then _
            mobjFileDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            mobjFileDialog.Title = "Select the file with the voyage to import"

            Dim iResult As DialogResult = mobjFileDialog.ShowDialog(Me)
            If iResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' AndAlso stops at the first failure: the name must end in "dat", then ImportVoyage
            ' must read the file, then AddVoyage must insert it. Any failure shows this one
            ' "Unable to import" message, in addition to any message AddVoyage has already shown.
            If (mobjFileDialog.FileName.EndsWith("dat") AndAlso ImportVoyage(mobjFileDialog.FileName, dsNewVoyageData) AndAlso AddVoyage(dsNewVoyageData, sNewVoyID)) Then

                '  Reset the current Voyage
                gsCurrentSelectVoyageID = sNewVoyID
                ' The global ID must be set before FillCombos so the combos select the new voyage,
                ' and ReadVoyage must run before FillForm, which only copies the cached fields.
                ReadVoyage(gsCurrentSelectVoyageID)
                ClearForm()
                FillCombos()
                FillForm()
                mobjParentForm.mobjFormLegs.SetupFormForVoyage()
                MessageBox.Show("Your voyage has been imported successfully." & vbCrLf & _
                "Click on the Voyage Legs icon to view/edit your passage plan.", "Success", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Unable to import the file '" & mobjFileDialog.FileName & "'.", "Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        ElseIf optDefault.Checked Then

            ' For the default voyages, we just duplicate it
            Select Case cboDefaultDirection.Text
                ' The direction text chooses which reference voyage is copied; CopyVoyage gives
                ' the copy new IDs, a "Copy of" voyage number and today's dates. Any other text,
                ' including an empty one, only asks for a direction.
                Case "West"
                    If CopyVoyage("57b9dd38-59aa-4e7d-969e-26d229eb858f", sNewVoyID) Then
                        '  Reset the current Voyage
                        gsCurrentSelectVoyageID = sNewVoyID
                        ReadVoyage(gsCurrentSelectVoyageID)
                        ClearForm()
                        FillCombos()
                        FillForm()
                        mobjParentForm.mobjFormLegs.SetupFormForVoyage()
                        MessageBox.Show("The West-bound Reference voyage has been duplicated successfully." & vbCrLf & _
                        "Please update the voyage details (vessel name, voyage number, dates) immediately." & vbCrLf & _
                        "Then click on the Voyage Legs icon to view/edit your passage plan.", "Success", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        txtVesselName.Focus()

                    End If
                Case "East"
                    If CopyVoyage("4c4f3dae-3d47-4cae-9a85-fdce0797cc36", sNewVoyID) Then
                        '  Reset the current Voyage
                        gsCurrentSelectVoyageID = sNewVoyID
                        ReadVoyage(gsCurrentSelectVoyageID)
                        ClearForm()
                        FillCombos()
                        FillForm()
                        mobjParentForm.mobjFormLegs.SetupFormForVoyage()
                        MessageBox.Show("The East-bound Reference voyage has been duplicated successfully." _
                        & vbCrLf & "Please update the voyage details (vessel name, voyage number, dates) immediately." _
                        & vbCrLf & "Then click on the Voyage Legs icon to view/edit your passage plan.", "Success", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)

                        txtVesselName.Focus()

                    End If
                Case Else
                    MessageBox.Show("Please select the direction of the default voyage to duplicate.", "Direction?", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select


        ElseIf optExisting.Checked Then
            ' Empty text means no voyage is chosen; otherwise the bound ID in SelectedValue, not
            ' the displayed description, is passed to CopyVoyage.
            If cboExistingVoyage.Text = "" Then
                MessageBox.Show("Please select the voyage to duplicate.", "Voyage?", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If CopyVoyage(cboExistingVoyage.SelectedValue.ToString, sNewVoyID) Then
                    '  Reset the current Voyage
                    gsCurrentSelectVoyageID = sNewVoyID
                    ReadVoyage(gsCurrentSelectVoyageID)
                    ClearForm()
                    FillCombos()
                    FillForm()
                    mobjParentForm.mobjFormLegs.SetupFormForVoyage()
                    MessageBox.Show("The selected voyage has been duplicated successfully." & vbCrLf & _
                    "Please update the voyage details (voyage number, dates) immediately." & vbCrLf & _
                    "Then click on the Voyage Legs icon to view/edit your passage plan.", "Success", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)

                    txtVesselName.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a default file name from the chosen voyage's description, asks where to save, and
    ''' calls ExportVoyage with the ID bound to the export combo. Any exception in this sequence is
    ''' shown in a message rather than thrown.
    ''' </summary>
    Private Sub cmdVoyageExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoyageExport.Click

        Try
            Dim sExportFileName As String
            Dim fileNameInvalidChar As Char

            ' Generate the name of the file
            sExportFileName = cboExportExisting.Text
            ' Colons are swapped for ")" before the general clean-up, so "East: Ship - voy.7"
            ' becomes "East) Ship - voy.7.dat"; any character still listed by
            ' Path.GetInvalidFileNameChars is then removed.
            sExportFileName = sExportFileName.Replace(":", ")") & ".dat"
            ' Now replace any invalid character in a file name with an empty string
            If sExportFileName.IndexOfAny(IO.Path.GetInvalidFileNameChars) > -1 Then
                For Each fileNameInvalidChar In IO.Path.GetInvalidFileNameChars
                    If sExportFileName.IndexOf(fileNameInvalidChar) > -1 Then
                        sExportFileName = sExportFileName.Replace(fileNameInvalidChar, "")
                    End If
                Next
            End If
            mobjSaveDialog.AddExtension = True
            mobjSaveDialog.CreatePrompt = False
            mobjSaveDialog.DefaultExt = "dat"
            mobjSaveDialog.OverwritePrompt = True
            mobjSaveDialog.Title = "Select a folder to save the current voyage"
            mobjSaveDialog.FileName = sExportFileName
            mobjSaveDialog.Filter = "Voyage Data File|*.dat"
            ' The save dialog always opens in My Documents, unlike the import dialog, which keeps
            ' its previous folder.
            mobjSaveDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments

            Dim iResult As DialogResult = mobjSaveDialog.ShowDialog(Me)
            If iResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
            ' The name must still end in "dat" after the user has edited it; ExportVoyage runs
            ' only then.
            If (mobjSaveDialog.FileName.EndsWith("dat") AndAlso ExportVoyage(mobjSaveDialog.FileName, cboExportExisting.SelectedValue.ToString)) Then
                MessageBox.Show("Your voyage has been exported successfully." & vbCrLf & _
                "Other users can import this file in their Malacca/Singapore passage planning e-book." & vbCrLf & vbCrLf & _
                "If you wish to send this passage planning as a feedback to us," & vbCrLf & _
                "an e-mail to feedback@publisher.example will be much appreciated.", "Success", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Unable to export the file '" & mobjSaveDialog.FileName & "'.", "Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to export the file due to" & vbCrLf & ex.Message, "Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' ID and text are read before the question so the success message still names the deleted
    ''' voyage after FillCombos rebinds the combo. A successful delete makes the East-bound
    ''' reference voyage current, since the deleted one no longer has a row to read; DeleteVoyage
    ''' itself refuses both reference voyages.
    ''' </summary>
    Private Sub cmdVoyageDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoyageDelete.Click
        Dim sVoyID As String = cboDeleteExisting.SelectedValue.ToString
        Dim sVoyName As String = cboDeleteExisting.Text
        If MessageBox.Show("Do you really want to delete the voyage '" & cboDeleteExisting.Text & "'?", _
        "Delete?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

            If DeleteVoyage(sVoyID) Then
                gsCurrentSelectVoyageID = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36"
                ReadVoyage(gsCurrentSelectVoyageID)
                ClearForm()
                FillCombos()
                FillForm()
                mobjParentForm.mobjFormLegs.SetupFormForVoyage()
                MessageBox.Show("The voyage '" & sVoyName & "' has been deleted." & vbCrLf & _
                "The East-bound Reference Voyage is now selected by default.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two groups act as an accordion: expanding one collapses the other. Collapsing does
    ''' nothing, so both may end up collapsed at once.
    ''' </summary>
    Private Sub ugrpSelectVoyage_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugrpSelectVoyage.ExpandedStateChanged
        If mbIsUpdateFromDB Then Exit Sub
        If ugrpSelectVoyage.Expanded Then
            ugrpCreateVoyage.Expanded = False
        End If
    End Sub

    Private Sub ugrpCreateVoyage_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugrpCreateVoyage.ExpandedStateChanged
        If mbIsUpdateFromDB Then Exit Sub
        If ugrpCreateVoyage.Expanded Then
            ugrpSelectVoyage.Expanded = False
        End If
    End Sub

    ''' <summary>
    ''' Makes the chosen voyage current and reloads the inputs. The list is not refilled, since
    ''' selecting a voyage changes no rows.
    ''' </summary>
    Private Sub cmdVoyageSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdVoyageSelect.Click
        Dim sVoySelectedName As String = ""
        ' Select the voyage we are about to work on
        sVoySelectedName = cboSelectExisting.Text
        gsCurrentSelectVoyageID = _
        cboSelectExisting.SelectedValue.ToString
        ReadVoyage(gsCurrentSelectVoyageID)
        ClearForm()
        FillForm()
        mobjParentForm.mobjFormLegs.SetupFormForVoyage()
        MessageBox.Show("The voyage '" & sVoySelectedName & "' has been selected." & vbCrLf & _
        "Click on the Voyage Legs icon to view/edit your passage plan.", "Voyage Selected", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Clicking or opening the select combo greys every action button through ClearForm and then
    ''' enables only Select, so the button lights up as soon as the user starts choosing.
    ''' </summary>
    Private Sub cboSelectExisting_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelectExisting.MouseClick, cboSelectExisting.DropDown
        ClearForm()
        cmdVoyageSelect.Enabled = True
        cmdVoyageSelect.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Same pattern for the delete combo: Delete is left as the only enabled action.
    ''' </summary>
    Private Sub cboDeleteExisting_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDeleteExisting.MouseClick, cboDeleteExisting.DropDown
        ClearForm()
        cmdVoyageDelete.Enabled = True
        cmdVoyageDelete.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Same pattern for the export combo: Export is left as the only enabled action.
    ''' </summary>
    Private Sub cboExportExisting_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboExportExisting.MouseClick, cboExportExisting.DropDown
        ClearForm()
        cmdVoyageExport.Enabled = True
        cmdVoyageExport.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Touching either create combo enables only Create; which create route runs is still decided
    ''' by the option buttons.
    ''' </summary>
    Private Sub cboCreateGroup_MouseClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDefaultDirection.MouseClick, cboExistingVoyage.MouseClick, cboDefaultDirection.DropDown, cboExistingVoyage.DropDown
        ClearForm()
        cmdVoyageCreate.Enabled = True
        cmdVoyageCreate.BackColor = Color.Yellow
    End Sub


    ''' <summary>
    ''' CheckedChanged fires for the option being cleared as well as the one being set, so this runs
    ''' twice per switch; both runs leave Create as the only enabled action.
    ''' </summary>
    Private Sub optCreateGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDefault.CheckedChanged, optExisting.CheckedChanged, optImport.CheckedChanged
        ClearForm()
        cmdVoyageCreate.Enabled = True
        cmdVoyageCreate.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Stores the main form used by FillForm and the refresh sequences; it must be set before the
    ''' form is shown, because Load calls FillForm.
    ''' </summary>
    Friend Sub SetParentForm(ByRef objParentForm As frmMain)
        mobjParentForm = objParentForm
    End Sub


    ''' <summary>
    ''' Loads the voyage with the given ID into the module fields. An empty ID leaves the fields as
    ''' they were, and so does a query that finds no row or more than one. Null text columns become
    ''' empty strings and null dates become today, so FillForm never receives DBNull.
    ''' </summary>
    Private Function ReadVoyage(ByVal sVoyageID As String) As Boolean

        ' Reads a voyage from the database table
        '   tbl_VOYAGES and returns the values to display
        '   in the voyage form.

        If sVoyageID = "" Then Return False

        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdapt As New SqlCeDataAdapter
        Dim dsVoyage As New DataSet

        Try
            sqlConn.ConnectionString = gsConnectionString

            ' Define the recordset - we need to pass the voyage ID
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.CommandText = _
            "SELECT * FROM tbl_VOYAGES WHERE ID = @VoyageID;"
            sqlComm.Parameters.AddWithValue("@VoyageID", sVoyageID)
            sqlComm.Connection = sqlConn

            ' Set the data adapter
            sqlAdapt.SelectCommand = sqlComm
            ' Fill opens a closed connection itself and closes it again, so no explicit Open is
            ' needed here.
            sqlAdapt.Fill(dsVoyage, "SelectedVoyage")

            ' Update the information only if there is indeed a row to read.
            bResult = (dsVoyage.Tables("SelectedVoyage").Rows.Count = 1)
            If bResult Then
                Dim dtrVoyage As DataRow = dsVoyage.Tables("SelectedVoyage").Rows(0)
                msVoyageDirection = CType(IIf(IsDBNull(dtrVoyage("Direction")), "", dtrVoyage("Direction")), String)
                msVesselName = CType(IIf(IsDBNull(dtrVoyage("VesselName")), "", dtrVoyage("VesselName")), String)
                msVoyageNumber = CType(IIf(IsDBNull(dtrVoyage("VoyageNumber")), "", dtrVoyage("VoyageNumber")), String)
                msVesselDraught = CType(IIf(IsDBNull(dtrVoyage("VesselDraught")), "", dtrVoyage("VesselDraught")), String)
                mdatVoyageStartDate = CType(IIf(IsDBNull(dtrVoyage("VoyageStartDate")), Today, dtrVoyage("VoyageStartDate")), Date)
                mdatVoyageEndDate = CType(IIf(IsDBNull(dtrVoyage("VoyageEndDate")), Today, dtrVoyage("VoyageEndDate")), Date)
                dtrVoyage = Nothing
            End If

        Catch ex As Exception
            ' A database error is reported with the voyage ID and the fields keep their previous
            ' values.
            MessageBox.Show("Error reading voyage data for ID: " & sVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdapt.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdapt = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies the form's values into the cached fields, then updates the voyage row.
    ''' bDraughtHasChanged is set when the trimmed draught text differs from the cached one, and in
    ''' that case the same draught is written to every leg of the voyage. Example: cached "10.5" and
    ''' text " 11 " trim to "11", so the flag is True and each tbl_LEGS row with this VoyageID gets
    ''' "11".
    ''' </summary>
    Private Function UpdateVoyage(ByVal sVoyageID As String, ByRef bDraughtHasChanged As Boolean) As Boolean

        ' Updates a voyage in the database table
        '   tbl_VOYAGES 
        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sLastDraught As String = msVesselDraught

        bDraughtHasChanged = False
        Try
            ' Copy the values to update the database
            If msVesselDraught <> txtVesselDraught.Text.Trim Then
                bDraughtHasChanged = True
            End If
            msVesselName = txtVesselName.Text.Trim
            msVoyageNumber = txtVoyageNumber.Text.Trim
            msVesselDraught = txtVesselDraught.Text.Trim
            mdatVoyageStartDate = udatStartVoyage.Value
            mdatVoyageEndDate = udatEndVoyage.Value

            sqlConn.ConnectionString = gsConnectionString
            sqlComm.Connection = sqlConn
            sqlComm.CommandType = Data.CommandType.Text
            ' The dates are embedded as month/day/year text and turned back into datetime with
            ' style 101, which reads that form. The backslash makes each slash literal, so the
            ' culture's date separator cannot alter it: day 5 of month 3 gives "03/05/" followed
            ' by the four-digit year.
            sqlComm.CommandText = _
            "UPDATE tbl_VOYAGES SET VesselName = @VesselName" & _
            ", VoyageNumber = @VoyageNumber" & _
            ", VesselDraught = @VesselDraught" & _
            ", VoyageStartDate = Convert(datetime,'" & Format(mdatVoyageStartDate, "MM\/dd\/yyyy") & "',101)" & _
            ", VoyageEndDate = Convert(datetime,'" & Format(mdatVoyageEndDate, "MM\/dd\/yyyy") & "',101)" & _
            " WHERE ID = @VoyageID;"
            sqlComm.Parameters.AddWithValue("@VesselName", msVesselName)
            sqlComm.Parameters.AddWithValue("@VoyageNumber", msVoyageNumber)
            sqlComm.Parameters.AddWithValue("@VesselDraught", msVesselDraught)
            sqlComm.Parameters.AddWithValue("@VoyageID", sVoyageID)

            sqlConn.Open()
            sqlComm.ExecuteNonQuery()
            ' The second statement reuses the open connection and command; its parameters are
            ' cleared first so that only the two it names are bound.
            If bDraughtHasChanged Then
                sqlComm.CommandText = _
                "UPDATE tbl_LEGS SET Draught = @VesselDraught" & _
                " WHERE VoyageID = @VoyageID;"
                sqlComm.Parameters.Clear()
                sqlComm.Parameters.AddWithValue("@VesselDraught", msVesselDraught)
                sqlComm.Parameters.AddWithValue("@VoyageID", sVoyageID)
                sqlComm.ExecuteNonQuery()
            End If
            bResult = True

        Catch ex As Exception
            MessageBox.Show("Error updating voyage data for ID: " & sVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' The draught may not be written: the next Confirm compares with the one before
            msVesselDraught = sLastDraught
            bResult = False
        Finally
            sqlConn.Close()
            sqlConn.Dispose()
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Fills dsList with one row per voyage: its ID and a description built from direction, vessel
    ''' name, voyage number and start date (style 106, day, abbreviated month, year). Returns True
    ''' only when at least one row is found, and False with a message on error. Because the
    ''' description begins with the direction, sorting by it groups voyages by direction first, so
    ''' each "East: …" entry comes before any "West: …" one.
    ''' </summary>
    Friend Function ListOfVoyages(ByRef dsList As DataSet) As Boolean

        ' Get all the voyages defined in the database
        '   in table tb_voyages
        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdapt As New SqlCeDataAdapter

        Try
            sqlConn.ConnectionString = gsConnectionString

            ' Define the recordset
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.CommandText = _
            "SELECT ID, Direction + ': ' +  VesselName + ' - voy.' + VoyageNumber +" & _
            " ' on ' + convert(nVarChar,VoyageStartDate,106)" & _
            " AS VoyageDescription FROM tbl_VOYAGES" & _
            " ORDER BY VoyageDescription;"
            sqlComm.Connection = sqlConn

            ' Set the data adapter
            sqlAdapt.SelectCommand = sqlComm
            sqlAdapt.Fill(dsList, "Voyages")

            ' Update the information only if there is indeed more than 0 rows
            bResult = dsList.Tables("Voyages").Rows.Count > 0

        Catch ex As Exception
            MessageBox.Show("Error reading database of voyages due to: " & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdapt.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdapt = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Writes one voyage with its legs and points of interest to sFilePath as Deflate-compressed
    ''' XML that carries its schema, so ImportVoyage rebuilds the tables SelectedVoyage,
    ''' SelectedLegs and SelectedPOI under the names AddVoyage looks up. A missing voyage, or one
    ''' with no legs, is refused with a message; a voyage with legs but no points of interest is
    ''' still written.
    ''' </summary>
    Private Function ExportVoyage(ByVal sFilePath As String, ByVal sVoyageID As String) As Boolean

        ' An empty path or ID returns False at once, without a message.
        If sFilePath = "" OrElse sVoyageID = "" Then Return False

        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdapt As New SqlCeDataAdapter
        Dim dsVoyage As New DataSet

        Try
            ' Do not accept changes on the data set (i.e don't download the changes)
            sqlAdapt.AcceptChangesDuringFill = False

            sqlConn.ConnectionString = gsConnectionString

            ' Define the recordset - we need to pass the voyage ID
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.CommandText = _
            "SELECT * FROM tbl_VOYAGES WHERE ID = @VoyageID;"
            ' The single @VoyageID parameter stays on the command while its text changes for the
            ' legs and POI queries, so all three selects filter on the same voyage.
            sqlComm.Parameters.AddWithValue("@VoyageID", sVoyageID)
            sqlComm.Connection = sqlConn

            ' Set the data adapter
            sqlAdapt.SelectCommand = sqlComm
            sqlAdapt.Fill(dsVoyage, "SelectedVoyage")

            bResult = (dsVoyage.Tables("SelectedVoyage").Rows.Count = 1)
            If bResult Then

                ' Reads all legs for that voyage
                sqlComm.CommandText = _
                "SELECT * FROM tbl_LEGS WHERE VoyageID = @VoyageID;"
                sqlAdapt.SelectCommand = sqlComm
                ' Each Fill adds another table, named by its second argument, to the same DataSet.
                sqlAdapt.Fill(dsVoyage, "SelectedLegs")

                bResult = (dsVoyage.Tables("SelectedLegs").Rows.Count >= 1)
                If bResult Then

                    ' Reads all POI for the legs of that voyage.
                    sqlComm.CommandText = _
                    "SELECT * FROM tbl_POI WHERE LegID IN ( " & _
                    "SELECT ID FROM tbl_LEGS WHERE VoyageID = @VoyageID);"
                    sqlAdapt.SelectCommand = sqlComm
                    sqlAdapt.Fill(dsVoyage, "SelectedPOI")

                    ' Now that we have al the information in a dataset, write it away
                    ' as compressed XML in a file.
                    dsVoyage.RemotingFormat = SerializationFormat.Xml

                    ' The streams are closed even when the write fails
                    Using fs As New IO.FileStream(sFilePath, IO.FileMode.Create, IO.FileAccess.Write), _
                          df As New System.IO.Compression.DeflateStream(fs, IO.Compression.CompressionMode.Compress, False)
                        ' Writing through the DeflateStream compresses as it goes; the Using
                        ' disposes it before the file stream, which flushes the last compressed
                        ' block into the file.
                        dsVoyage.WriteXml(df, XmlWriteMode.WriteSchema)
                    End Using
                Else
                    MessageBox.Show("The selected voyage doesn't contain any leg information. It cannot be exported." & vbCrLf & "The Voyage ID is: " & sVoyageID, "Error exporting the voyage", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("The voyage cannot be found in the database for ID: " & sVoyageID, "Error exporting the voyage", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show("Error exporting voyage data for ID: " & sVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdapt.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdapt = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult

    End Function
    ''' <summary>
    ''' Rebuilds a DataSet from a file written by ExportVoyage: decompresses it, reads the XML with
    ''' its embedded schema, and marks each unchanged row as Added so an adapter's Update will
    ''' insert it. Any exception, such as from an unreadable or non-Deflate file, returns False
    ''' without a message, and the caller reports the failure.
    ''' </summary>
    Private Function ImportVoyage(ByVal sFilePath As String, ByRef dsVoyageImported As DataSet) As Boolean
        Try
            ' Read the compressed voyage data from the file; the streams are closed even when
            ' the file cannot be read.
            Using fs As New IO.FileStream(sFilePath, IO.FileMode.Open, IO.FileAccess.Read), _
                  df As New System.IO.Compression.DeflateStream(fs, IO.Compression.CompressionMode.Decompress, False)
                dsVoyageImported.RemotingFormat = SerializationFormat.Xml
                ' The new DataSet replaces the caller's one through ByRef, so the caller sees the
                ' tables read here.
                dsVoyageImported = New DataSet
                dsVoyageImported.ReadXml(df, XmlReadMode.ReadSchema)
            End Using
            ' The imported rows must be inserted as new rows
            For Each dtImported As DataTable In dsVoyageImported.Tables
                For Each dtrImported As DataRow In dtImported.Rows
                    If dtrImported.RowState = DataRowState.Unchanged Then dtrImported.SetAdded()
                Next
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts the rows of SelectedVoyage, SelectedLegs and SelectedPOI into the database inside
    ''' one TransactionScope. For each table a SELECT loads rows and a SqlCeCommandBuilder derives
    ''' the INSERT from it; rows filled from the database stay Unchanged, so Update sends only the
    ''' imported rows, which must arrive in the Added state, as ImportVoyage and CopyVoyage both
    ''' arrange. sNewVoyID receives the incoming ID even when the insert is then refused.
    ''' </summary>
    Private Function AddVoyage(ByRef dsVoyageToAdd As DataSet, ByRef sNewVoyID As String) As Boolean

        ' Adds all data into the Voyage/Legs/POI tables using the 
        '   top information in the relevant table in the given dataset.
        '   Note that this procedure only not support addition of 
        '   more than one Voyage.
        Dim bResult As Boolean = True

        ' Date and items used for the database
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdaptVoyage, sqlAdaptLegs, sqlAdaptPOI As New SqlCeDataAdapter
        Dim sqlCommBuilder, sqlLegBuilder, sqlPOIBuilder As SqlCeCommandBuilder
        Dim dsVoyage As New DataSet

        Dim sVoyID As String = ""
        Try
            ' Get the existing data for the voyage only.
            sqlConn.ConnectionString = gsConnectionString
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.Connection = sqlConn

            Using scope As New TransactionScope
                ' Opened inside the scope, so the connection takes part in its transaction: the
                ' rows written are rolled back unless the scope completes.
                sqlConn.Open()

                ' Get the voyages and prepare the builder & table adapter.
                sqlComm.CommandText = _
                "SELECT Direction, VesselName, VoyageNumber, VoyageStartDate, VoyageEndDate, ID, VesselDraught FROM tbl_VOYAGES"
                sqlAdaptVoyage.SelectCommand = sqlComm
                sqlAdaptVoyage.Fill(dsVoyage, "Voyages")
                sqlCommBuilder = New SqlCeCommandBuilder(sqlAdaptVoyage)
                sqlAdaptVoyage.InsertCommand = sqlCommBuilder.GetInsertCommand()

                ' Check first that the voyage is not in the database
                sVoyID = dsVoyageToAdd.Tables("SelectedVoyage").Rows(0).Item("ID").ToString
                sNewVoyID = sVoyID
                ' Looks for the incoming ID among all stored voyages, so importing the same
                ' exported file twice is refused the second time; Exit Try leaves the scope
                ' without Complete, so nothing is written and False is returned.
                Dim dtr() As DataRow = dsVoyage.Tables("Voyages").Select("ID = " & Quote(sVoyID))
                If dtr.GetLength(0) > 0 Then
                    MessageBox.Show("The voyage is already in the database.", _
                    "Error during import", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    bResult = False
                    Exit Try
                End If

                ' Here over simplify the matter
                CopyRows(dsVoyageToAdd.Tables("SelectedVoyage"), dsVoyage.Tables("Voyages"))


                ' Get the legs and prepare the builder & table adapter.
                sqlComm.CommandText = _
                "SELECT ID, Number, Description, Distance, Draught, SectorNr, " & _
                "SectorDescr, PrimaryFixing, CrossChecking, FixFrequency, " & _
                "BridgeManning , MaxSpeed, EngineCondition, ParallelIndexing, " & _
                "Positioning, Traffic, Reporting, Security, Contingencies, Other, " & _
                "VoyageID, Area, TheCurrent FROM tbl_LEGS WHERE Number = 1"
                ' The WHERE clause only limits which stored legs are loaded; the INSERT built from
                ' this SELECT covers just the columns it lists.
                sqlAdaptLegs.SelectCommand = sqlComm
                sqlAdaptLegs.Fill(dsVoyage, "Legs")
                sqlLegBuilder = New SqlCeCommandBuilder(sqlAdaptLegs)
                sqlAdaptLegs.InsertCommand = sqlLegBuilder.GetInsertCommand()

                ' Here over simplify the matter
                CopyRows(dsVoyageToAdd.Tables("SelectedLegs"), dsVoyage.Tables("Legs"))

                ' Get the POI and prepare the builder & table adapter. 
                sqlComm.CommandText = _
                "SELECT ID, Type, Name, Latitude, Longitude, Depth, Racon, Light, " & _
                "Range, LegID, Orientation FROM tbl_POI WHERE Name = 'Leg 01E'"
                ' Same pattern for points of interest: the filter limits the loaded rows, and the
                ' INSERT covers just the listed columns.
                sqlAdaptPOI.SelectCommand = sqlComm
                sqlAdaptPOI.Fill(dsVoyage, "POI")
                sqlPOIBuilder = New SqlCeCommandBuilder(sqlAdaptPOI)
                sqlAdaptPOI.InsertCommand = sqlPOIBuilder.GetInsertCommand()

                ' Here over simplify the matter
                CopyRows(dsVoyageToAdd.Tables("SelectedPOI"), dsVoyage.Tables("POI"))

                ' Save the Voy first
                If Not (dsVoyage.Tables("Voyages").GetChanges Is Nothing) Then
                    ' Saving runs parent before child, voyage then legs then points of interest,
                    ' so every VoyageID or LegID a child row refers to has already been inserted.
                    ' Each step runs only when its table holds pending changes.
                    sqlAdaptVoyage.Update(dsVoyage.Tables("Voyages"))

                    ' Save the Leg
                    If Not (dsVoyage.Tables("Legs").GetChanges Is Nothing) Then
                        sqlAdaptLegs.Update(dsVoyage, "Legs")

                        ' Save the POI information
                        If Not (dsVoyage.Tables("POI").GetChanges Is Nothing) Then
                            sqlAdaptPOI.Update(dsVoyage, "POI")
                            ' Complete is reached only when all three tables had rows to insert;
                            ' AcceptChanges then marks the inserted rows as saved in the local
                            ' DataSet.
                            scope.Complete()
                            dsVoyage.AcceptChanges()
                            bResult = True
                        End If
                    End If
                End If
            End Using

        Catch ex As Exception
            MessageBox.Show( _
            "Error adding voyage data for ID: " & sVoyID & vbCrLf & ex.Message, _
            "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdaptVoyage.Dispose()
            sqlAdaptLegs.Dispose()
            sqlAdaptPOI.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdaptVoyage = Nothing
            sqlAdaptLegs = Nothing
            sqlAdaptPOI = Nothing
            sqlCommBuilder = Nothing
            sqlLegBuilder = Nothing
            sqlPOIBuilder = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Duplicates a voyage within the database by reading it as ExportVoyage does and handing the
    ''' DataSet straight to AddVoyage, with fresh GUIDs for the voyage, each leg and each point of
    ''' interest so none clashes with the source. AcceptChangesDuringFill is off so every filled row
    ''' stays Added, which is what makes AddVoyage insert it. On success
    ''' sDestinationVoyageGeneratedID holds the new voyage ID.
    ''' </summary>
    Private Function CopyVoyage( _
    ByVal sSourceVoyageID As String, _
    ByRef sDestinationVoyageGeneratedID As String) As Boolean

        ' Makes a copy of the voyage, legs and POI for the given voyage,
        '   using the same approach as the export-import pair.

        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdapt As New SqlCeDataAdapter
        Dim dsVoyage As New DataSet

        Try
            ' Do not accept changes on the data set (i.e don't download the changes)
            sqlAdapt.AcceptChangesDuringFill = False

            sqlConn.ConnectionString = gsConnectionString

            ' Define the recordset - we need to pass the voyage ID
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.CommandText = _
            "SELECT * FROM tbl_VOYAGES WHERE ID = @VoyageID;"
            sqlComm.Parameters.AddWithValue("@VoyageID", sSourceVoyageID)
            sqlComm.Connection = sqlConn

            ' Set the data adapter
            sqlAdapt.SelectCommand = sqlComm
            sqlAdapt.Fill(dsVoyage, "SelectedVoyage")

            ' Exactly one voyage row is required, and below at least one leg; a voyage with no
            ' points of interest is still copied.
            bResult = (dsVoyage.Tables("SelectedVoyage").Rows.Count = 1)
            If bResult Then

                ' Reads all legs for that voyage
                sqlComm.CommandText = _
                "SELECT * FROM tbl_LEGS WHERE VoyageID = @VoyageID;"
                sqlAdapt.SelectCommand = sqlComm
                sqlAdapt.Fill(dsVoyage, "SelectedLegs")

                bResult = (dsVoyage.Tables("SelectedLegs").Rows.Count >= 1)
                If bResult Then

                    ' Reads all POI for the legs of that voyage.
                    sqlComm.CommandText = _
                    "SELECT * FROM tbl_POI WHERE LegID IN ( " & _
                    "SELECT ID FROM tbl_LEGS WHERE VoyageID = @VoyageID);"
                    sqlAdapt.SelectCommand = sqlComm
                    sqlAdapt.Fill(dsVoyage, "SelectedPOI")

                    ' Generate the voyage ID
                    Dim gID As Guid = Guid.NewGuid
                    ' Relinking example: a leg with ID A and two POIs whose LegID is A gets new ID
                    ' B; both POIs get LegID B and new IDs of their own, and the leg's VoyageID
                    ' becomes the new voyage GUID.
                    dsVoyage.Tables("SelectedVoyage").Rows(0).Item("ID") = gID

                    ' Now assign the same ID for all legs
                    For Each dtrLegs As DataRow In dsVoyage.Tables("SelectedLegs").Rows
                        dtrLegs("VoyageID") = gID

                        ' Now update the POI link to the leg
                        Dim gLegID As Guid = Guid.NewGuid
                        ' POIs are found by the leg's old ID, so this lookup must run before the
                        ' leg's ID is overwritten below.
                        Dim dtrPOI() As DataRow = dsVoyage.Tables("SelectedPOI").Select( _
                        "LegID = " & Quote(dtrLegs("ID").ToString))
                        For Each rowPOI As DataRow In dtrPOI
                            rowPOI("LegID") = gLegID
                            rowPOI("ID") = Guid.NewGuid
                        Next
                        dtrLegs("ID") = gLegID
                    Next

                    ' Change the voyage name and dates to be today's date.
                    Dim sVoyageNr As String
                    Dim sVesselName As String
                    Dim dtrVoyage As DataRow = dsVoyage.Tables("SelectedVoyage").Rows(0)
                    sVoyageNr = CType(IIf(IsDBNull(dtrVoyage("VoyageNumber")), "", dtrVoyage("VoyageNumber")), String)
                    sVesselName = CType(IIf(IsDBNull(dtrVoyage("VesselName")), "", dtrVoyage("VesselName")), String)
                    ' A source whose vessel name is exactly "Reference" gets a placeholder vessel
                    ' name and a number naming its direction, for example "Copy of reference voy.
                    ' (East)". Any other source keeps its vessel name and gets "Copy of voy. "
                    ' before its number, cut to 32 characters: a 25-character number makes 38, so
                    ' the last 6 are dropped.
                    If sVesselName = "Reference" Then
                        sVoyageNr = "Copy of reference voy. (" & CType(IIf(IsDBNull(dtrVoyage("Direction")), "", dtrVoyage("Direction")), String) & ")"
                        sVesselName = "Enter your vessel name here..."
                    Else
                        sVoyageNr = "Copy of voy. " & sVoyageNr
                        If sVoyageNr.Length > 32 Then _
                        sVoyageNr = sVoyageNr.Substring(0, 32)
                    End If
                    dtrVoyage("VesselName") = sVesselName
                    dtrVoyage("VoyageNumber") = sVoyageNr
                    ' Both dates become today, so the copy starts as a zero-length voyage whose
                    ' dates the success message asks the user to edit.
                    dtrVoyage("VoyageStartDate") = Today
                    dtrVoyage("VoyageEndDate") = Today
                    dtrVoyage = Nothing

                    ' Use the external function to add the voyage, legs & POI
                    bResult = AddVoyage(dsVoyage, sDestinationVoyageGeneratedID)
                Else
                    MessageBox.Show("The selected voyage doesn't contain any leg information. It cannot be copied.", "The passage plan for the voyage is empty", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("The voyage cannot be found in the database for ID: " & sSourceVoyageID, "Error copying the voyage", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show("Error copying voyage data for ID: " & sSourceVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdapt.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdapt = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult

    End Function

    ''' <summary>
    ''' Imports each row of one table into another with DataTable.ImportRow, which keeps the row's
    ''' state, so Added rows stay Added and are inserted by the target adapter. Returns True, or
    ''' False if any import throws; rows imported before the failure remain.
    ''' </summary>
    Private Function CopyRows( _
    ByRef objTableToImport As DataTable, _
    ByRef objOriginalTable As DataTable)
        ' Copies the data from a datatable onto the other one.
        Try
            Dim dtrToImport As DataRow
            For Each dtrToImport In objTableToImport.Rows
                objOriginalTable.ImportRow(dtrToImport)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, for an array of rows such as the result of DataTable.Select.
    ''' </summary>
    Private Function CopyRows( _
    ByRef objRowsToImport() As DataRow, _
    ByRef objOriginalTable As DataTable)
        ' Copies the data from an array of rows onto a datatable.
        Try
            Dim dtrToImport As DataRow
            For Each dtrToImport In objRowsToImport
                objOriginalTable.ImportRow(dtrToImport)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes a voyage with its legs and points of interest inside one SqlCeTransaction, so a
    ''' failure at any step rolls back the whole delete. An empty ID and the two reference voyage
    ''' IDs are refused with a message before the database is touched.
    ''' </summary>
    Private Function DeleteVoyage(ByVal sVoyageID As String) As Boolean

        ' Delete a given voyage
        If sVoyageID = "" Then
            MessageBox.Show("Error deleting voyage: no voyage ID.", "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        ElseIf sVoyageID = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36" OrElse sVoyageID = "57b9dd38-59aa-4e7d-969e-26d229eb858f" Then
            MessageBox.Show("You cannot delete the reference East-bound or West-bound voyage.", "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim bResult As Boolean = True
        Dim sqlConn As New SqlCeConnection
        Dim sqlComm As New SqlCeCommand
        Dim sqlAdapt As New SqlCeDataAdapter
        Dim dsVoyage As New DataSet
        Dim sqlTran As SqlCeTransaction

        Try
            sqlConn.ConnectionString = gsConnectionString
            sqlConn.Open()
            ' The command joins this transaction below, so each delete commits or rolls back
            ' together with the others.
            sqlTran = sqlConn.BeginTransaction

            ' Define the transaction
            sqlComm.CommandType = Data.CommandType.Text
            sqlComm.Connection = sqlConn
            sqlComm.Transaction = sqlTran

            ' First before deleting the voyage, delete the leg and POI information.
            ' Reads all legs for that voyage
            sqlComm.CommandText = _
            "SELECT * FROM tbl_LEGS WHERE VoyageID = @VoyageID;"
            sqlComm.Parameters.AddWithValue("@VoyageID", sVoyageID)
            sqlAdapt.SelectCommand = sqlComm
            sqlAdapt.Fill(dsVoyage, "SelectedLegs")

            ' Remove all legs and POI data
            If dsVoyage.Tables("SelectedLegs").Rows.Count >= 1 Then

                ' Execute the delete code for POI
                sqlComm.CommandText = _
                "DELETE FROM tbl_POI WHERE LegID IN ( " & _
                "SELECT ID FROM tbl_LEGS WHERE VoyageID = @VoyageID);"
                sqlComm.ExecuteNonQuery()

                ' Execute the delete code for the legs
                sqlComm.CommandText = _
                "DELETE FROM tbl_LEGS WHERE VoyageID = @VoyageID;"
                sqlComm.ExecuteNonQuery()
            End If

            ' Now execute the delete code for the voyage
            sqlComm.CommandText = _
            "DELETE FROM tbl_VOYAGES WHERE ID = @VoyageID;"
            sqlAdapt.SelectCommand = sqlComm
            sqlComm.ExecuteNonQuery()

            sqlTran.Commit()
            bResult = True

        Catch ex As Exception
            ' The transaction is assigned only after Open succeeds, so a failed Open leaves it
            ' Nothing and there is nothing to roll back.
            If Not (sqlTran Is Nothing) Then sqlTran.Rollback()
            MessageBox.Show("Error deleting voyage data for ID: " & sVoyageID & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            bResult = False
        Finally
            sqlAdapt.Dispose()
            sqlConn.Close()
            sqlConn.Dispose()
            sqlAdapt = Nothing
            sqlTran = Nothing
            sqlComm = Nothing
            sqlConn = Nothing
        End Try

        Return bResult

    End Function


End Class
