' Shows the legs of the current voyage in a grid and lets the user view and edit one leg's details
' and its points of interest (POIs) on a set of tabs. Selecting a grid row stores the leg ID in
' gsCurrentSelectedLegID. ClearForm then empties every tab, and FillForm reloads them through the
' clsLegs business object, whose POI list fills a second grid. Edits are never saved directly:
' change handlers set a pending-operation code and turn a confirm button yellow, and the confirm
' handlers validate, write through clsLegs and reload. The flag mbIsUpdatingFromDB must be True
' whenever code itself fills controls, so those handlers don't mistake loading for user edits.
Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinEditors

Imports PPMalaccaSingapore.clsConstants

Imports WSIL_UtilTx
Imports TXTextControl
Imports System.Drawing.Printing

Imports System.Data.SqlServerCe
Imports Infragistics.Win
Imports VB = Microsoft.VisualBasic
Imports System.Globalization

Partial Public Class frmLegs
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents splTopBottom As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlBottomTop As System.Windows.Forms.Panel
    Friend WithEvents splBottomFixed As System.Windows.Forms.Splitter
    Friend WithEvents pnlBottomBottom As System.Windows.Forms.Panel
    Friend WithEvents ugdLegs As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents utabLegs As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtPrimaryFixing As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl10 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl

#End Region


#Region " VARIABLE DECLARATIONS "

    ''' <summary>
    ''' Guard flag read by the change handlers. While it is True, control changes come from code
    ''' filling the form rather than from the user, so no pending edit is recorded. It starts True
    ''' so that events raised during form setup are ignored until SetupFormForVoyage finishes.
    ''' </summary>
    Private mbIsUpdatingFromDB As Boolean = True
    Private mbIsChangingDate As Boolean = False

    ''' <summary>
    ''' Pending save for the leg-detail tabs: 0 means nothing to save and 2 means an update is
    ''' pending. 2 is the only value cmdAllConfirm_Click acts on.
    ''' </summary>
    Private miOperationToConfirmAllTabs As Integer = 0

    ''' <summary>
    ''' Pending POI operation read by cmdConfirmPOI_Click: 0 none, 1 add to the current leg, 2
    ''' update of the active grid row, 3 delete of the active grid row. FillPOIsTAB resets it to 0.
    ''' </summary>
    Private miOperationToConfirmPOIs As Integer = 0

    Private mobjParentForm As frmMain
    ''' <summary>
    ''' Business object that holds the selected leg's details between LegDetailsRead and
    ''' LegDetailsUpdate, and that performs every POI list, add, update and delete call made here.
    ''' </summary>
    Private mobjBLLegs As clsLegs

    ''' <summary>
    ''' Dataset bound to the legs grid; FillMainGrid loads it into the VoyageLegs table.
    ''' </summary>
    Private mdsMainGrid As DataSet
    ''' <summary>
    ''' Shared by SelectPOI, which loads the POIs of every leg into it, and FillPOIsTAB, which
    ''' reloads it with the current leg's POIs for ugdPOI. Each of them clears it before refilling.
    ''' </summary>
    Private mdsPOIs As DataSet

    Private mdsExternalDocs As DataSet
    Private mdsExternalDocsDescription As DataSet

    ''' <summary>
    ''' ID of the POI shown in the fields, or empty when the fields have been cleared or a new POI
    ''' is being added; ValidatePOIName passes it to CheckDuplicatePOIName.
    ''' </summary>
    Private msCurrentSelectedPOI_ID As String

    ''' <summary>
    ''' Voyage direction read by ReadVoyageDetails. Its first letter ends every generated Leg Start
    ''' and Waypoint name, so it must not be empty when those names are built. The default "Unknown"
    ''' gives the suffix "U".
    ''' </summary>
    Private msDirection As String = "Unknown"

#End Region



#Region "Form Functions"

    Friend Sub SetParentForm(ByRef objParentForm As frmMain)
        mobjParentForm = objParentForm
    End Sub

    'Shows the tooltip label for a limited time
    Friend Sub StartTooltipTimer()
        ' The tooltip label is sized to the first grid row minus a small margin, never below 15
        ' pixels: a 30-pixel row gives 26, and a 17-pixel row gives 13, which is raised to 15.
        Dim iHeight As Integer = ugdLegs.Rows(0).Height

        iHeight = iHeight - 4
        If iHeight < 15 Then
            iHeight = 15
        End If
        lblTooltip.Height = iHeight
        lblTooltip.Visible = True

        ' Stopping before starting restarts the 10-second countdown if the label is already
        ' showing; tmrTooltipDisplay_Tick hides the label when the countdown elapses.
        tmrTooltipDisplay.Stop()
        tmrTooltipDisplay.Interval = 10000
        tmrTooltipDisplay.Start()
    End Sub

    'Selects the leg that holds the POI currently selected on the map
    Friend Sub SelectPOI()
        Dim drFound() As DataRow

        ' Works from the map selection held in gsCurrentSelectedMapObjectName; nothing happens
        ' when no map object is selected.
        If gsCurrentSelectedMapObjectName <> "" Then
            If mdsPOIs Is Nothing Then
                mdsPOIs = New DataSet
            Else
                mdsPOIs.Clear()
            End If

            ' ListOfAllPOI loads the POIs of all legs, so the match below narrows them by name and
            ' by the current voyage ID. Exactly one match is required; zero or several matches
            ' show the uniqueness message.
            If mobjBLLegs.ListOfAllPOI(mdsPOIs) Then
                drFound = mdsPOIs.Tables("AllPOI").Select("Name = " & Quote(gsCurrentSelectedMapObjectName) & " AND VoyageID = " & Quote(gsCurrentSelectVoyageID))
                If drFound.GetLength(0) = 1 Then
                    ' The leg that owns the POI becomes the current leg read by FillForm and
                    ' FillPOIsTAB.
                    gsCurrentSelectedLegID = CType(drFound(0)("LegID"), Guid).ToString

                    'Filter the grid on the leg of the POI
                    ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
                    ' Filtering on the leg ID leaves only that leg visible; ugdLegs_Click and
                    ' cmdShowAll_Click remove the filter again.
                    ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").FilterConditions.Add(FilterComparisionOperator.Equals, gsCurrentSelectedLegID)

                    ' Only when the filter leaves exactly one row are the tabs reloaded, the POI
                    ' tab brought forward and cmdShowAll offered to undo the filter.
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
        ' Returns True only when the voyage has at least one leg. It returns False when there are
        ' no rows, or after showing a message on a database error. Rows are appended to the
        ' VoyageLegs table of dsList, so callers clear or recreate the dataset first.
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
            ' The selected column names are the keys that SetupMainGrid and the ID filters look
            ' up, so they must change together. ID is hidden in the grid but is needed to find a
            ' leg's row.
            cmd.CommandText = "SELECT Area, Number, Description, Distance, Draught, SectorNr, SectorDescr, PrimaryFixing, CrossChecking, FixFrequency, BridgeManning, MaxSpeed, EngineCondition, ParallelIndexing, Positioning, Traffic, Reporting, TheCurrent, Security, Contingencies, Other, ID FROM tbl_LEGS WHERE VoyageID = @VoyageID ORDER BY Number;"
            cmd.Parameters.AddWithValue("@VoyageID", sVoyageID)
            cmd.Connection = cn
            da.SelectCommand = cmd
            ' Fill opens a closed connection itself and closes it again, so no explicit Open is
            ' needed.
            da.Fill(dsList, "VoyageLegs")

            bResult = dsList.Tables("VoyageLegs").Rows.Count > 0
            If bResult Then
                ' The eight activity columns hold RTF, and converting them in place makes the grid
                ' show readable text. Nothing in this form writes mdsMainGrid back to the
                ' database.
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
            ' On any failure the caller gets False after this message; the cleanup below runs in
            ' both cases.
            MessageBox.Show("Error reading database of legs for the voyage due to: " & vbCrLf & ex.Message, "Error accessing the database", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bResult = False
        Finally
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
        ' DBNull becomes an empty string. Text the converter control rejects as RTF also yields an
        ' empty string instead of an error, so a bad field shows blank in the grid.
        If IsDBNull(objDBFieldData) Then
            Return ""
        End If

        Try
            rtfConvertToText.Rtf = CStr(objDBFieldData)
            ConvertToText = rtfConvertToText.Text
        Catch ex As Exception
            ConvertToText = ""
        End Try
    End Function

    'Reads the direction of the voyage
    Private Function ReadVoyageDetails(ByVal sVoyageID As String, ByRef sVoyDirection As String) As Boolean
        ' An empty ID returns False without touching sVoyDirection, so the caller's value
        ' (msDirection, default "Unknown") stays as it was.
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

            ' sVoyDirection is written only when exactly one voyage matches; a null Direction
            ' becomes an empty string.
            bResult = dsVoyage.Tables("SelectedVoyage").Rows.Count = 1
            If bResult Then
                With dsVoyage.Tables("SelectedVoyage").Rows(0)
                    sVoyDirection = CStr(IIf(IsDBNull(.Item("Direction")), "", .Item("Direction")))
                End With
            End If

        Catch ex As Exception
            ' A database error is reported here and the caller gets False, leaving sVoyDirection
            ' unchanged.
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
        ' The column keys used below must match the names selected in FillMainGrid.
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

        ' Removes any leftover leg filter, such as the one SelectPOI sets, so the whole voyage
        ' shows.
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters.ClearAllFilters()

        ugdLegs.UpdateMode = UpdateMode.OnCellChangeOrLostFocus
        ugdLegs.DisplayLayout.Override.RowAlternateAppearance.BackColor = Color.FromArgb(255, 255, 156)
        ' Clicking a cell selects the whole row. Multi-line cells with synchronized sizing keep
        ' every row the same height, which StartTooltipTimer, frmLegs_Resize and
        ' ugdLegs_AfterRowResize rely on when they read the first row's height.
        ugdLegs.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
        ugdLegs.DisplayLayout.Override.CellMultiLine = DefaultableBoolean.True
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
        ' FillMainGrid's result is not checked, so the form assumes the voyage has at least one
        ' leg, since the Rows(0) access below needs a row. mdsMainGrid must already exist;
        ' frmLegs_Load creates it before calling here.
        FillMainGrid(mdsMainGrid, gsCurrentSelectVoyageID)

        SetupMainGrid()

        'Set the first row as active
        ugdLegs.ActiveRow = ugdLegs.Rows(0)
        ugdLegs.Rows(0).Selected = True
        ' The first leg becomes the current leg that the POI calls use.
        gsCurrentSelectedLegID = ugdLegs.ActiveRow.Cells("ID").Value.ToString

        'Allow editing capability only if the voyage is NOT a parent (such as the Sinope race) )
        If (gsCurrentSelectVoyageID = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36") OrElse (gsCurrentSelectVoyageID = "57b9dd38-59aa-4e7d-969e-26d229eb858f") Then
            ' For the two voyage IDs tested above, the POI add, delete and confirm buttons and the
            ' all-tabs confirm button are hidden, and lblCannotEdit is shown instead. Every other
            ' voyage gets the editing buttons.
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
        ' The result is ignored: on failure msDirection keeps its previous value.
        ReadVoyageDetails(gsCurrentSelectVoyageID, msDirection)
        txtDirectionForGrid.Text = msDirection
        txtDirection.Text = msDirection 'msDirection is also set within ReadVoyageDetails

        ' Handlers start recording user edits only once the voyage is fully loaded.
        mbIsUpdatingFromDB = False

    End Sub

    'Sets the font of the text boxes
    Private Sub SetupText_Boxes()
        ' Empties the hidden converter that ConvertToText uses.
        rtfConvertToText.Text = ""

        ' One shared font object for the eleven plain text boxes of the description section.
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
        ' The colour given to UltraTabPageControl13 here is also the idle background that
        ' cmdConfirmPOI returns to when no POI change is pending.
        UltraTabPageControl13.Tab.ClientAreaAppearance.BackColor = Color.LightSteelBlue
    End Sub

#End Region

#Region "TAB Operations"

    'Routine to clear the fields displayed on the three types of TABs
    Private Function ClearForm() As Boolean
        ' Read on every call so the coordinate masks below follow the current culture's decimal
        ' separator.
        Dim sDecimalSeparator As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        'Place holder flag
        mbIsUpdatingFromDB = True

        'Section A - Description
        txtNumber.Text = ""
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
        ' Each RTF editor is emptied, linked back to this form and shown without toolbars; the
        ' same three steps repeat for all eight activity editors.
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
        ' Discards any pending leg-detail edit: the confirm button returns to the panel colour and
        ' the pending code to 0, so clearing the form loses unsaved changes.
        cmdAllConfirm.Enabled = False
        cmdAllConfirm.BackColor = pnlBottomTop.BackColor
        cmdShowAll.Visible = False  'ONLY show this button in POIs (triggered there)
        miOperationToConfirmAllTabs = 0
        'Ensure that the line below is the same as Line 233 at frmInformation.vb in SMSLBL project

        'Set the masked editx
        mtxtPOILatitude.InputMask = "9#\°9#\'" & sDecimalSeparator & "999"
        mtxtPOILongitude.InputMask = "99#\°9#\'" & sDecimalSeparator & "999"
        ' This is the text of an empty coordinate: the degree and minute signs followed by the
        ' decimal separator, such as °'. with a period separator. ValidateLatitude and
        ' ValidateLongitude compare against exactly this string to detect a missing coordinate, so
        ' the masks and those checks must change together.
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
        ' LegDetailsRead loads the leg into mobjBLLegs' properties, which the tabs are then copied
        ' from. The tabs are enabled again because ugdLegs_AfterRowActivate disables them for the
        ' filter row.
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

        mbIsUpdatingFromDB = False

        FillForm = True

    End Function

#End Region

#Region " POIsTAB"


    ' Validating the POI depth
    Private Function ValidatePOIDepth() As Boolean
        ' Depth may be empty for every type except Wreck/Danger, but a non-empty depth that is not
        ' numeric fails for any type. Example: type Nav Aid with depth "abc" skips the first
        ' branch and fails the numeric test.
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
        ' Light is required only for Nav Aid. An empty light on a Nav Aid is filled with "None"
        ' and still fails this pass, so the user sees the suggested value and the next check
        ' succeeds.
        If cboPOIType.Text <> "Nav Aid" AndAlso txtPOILight.Text = "" Then
            errLeg.SetError(txtPOILight, "")
            ValidatePOILight = True
        ElseIf txtPOILight.Text = "" Then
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
        ' For a Nav Aid an empty range fails. For any type, a non-empty range that is not numeric
        ' fails. Both cases replace the text with "0" so the next check can pass. Example: a
        ' Wreck/Danger with range "x" becomes "0" and fails once.
        If cboPOIType.Text <> "Nav Aid" AndAlso txtPOIRange.Text = "" Then
            errLeg.SetError(txtPOIRange, "")
            ValidatePOIRange = True
        ElseIf txtPOIRange.Text = "" OrElse Not IsNumeric(txtPOIRange.Text) Then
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
        ' Only an empty racon on a Nav Aid fails, after being filled with "None"; any non-empty
        ' text passes for every type.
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
        ' Orientation is needed only for Leg Start; for other types an empty value becomes "0" and
        ' passes. Otherwise the text must be numeric and, after CInt rounding, lie between 0 and
        ' 360 inclusive: "360.4" rounds to 360 and passes, while "-1" or an empty Leg Start value
        ' fails.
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

        ' Add (1) and update (2) are validated first. Delete (3) skips validation because
        ' cmdDeletePOI_Click has cleared the fields, and 0 reaches the exit below.
        If miOperationToConfirmPOIs > 0 _
                AndAlso miOperationToConfirmPOIs < 3 _
                    AndAlso Not ValidatePOIs() Then Exit Sub

        ' Update and delete act on the active grid row. cmdDeletePOI_Click clears the fields but
        ' leaves that row active, so its ID is still available here.
        If miOperationToConfirmPOIs > 1 Then sPOIID = ugdPOI.ActiveRow.Cells("ID").Text

        Select Case miOperationToConfirmPOIs

            Case 0
                Exit Sub
            Case 1

                ' Both coordinates are parsed from the mask values with "N" and "E" appended and
                ' scaled by 100 before being passed on. The orientation text must convert to
                ' Single, and ValidatePOIOrientation has already required it to be numeric.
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
                ' After an update the editing notice is hidden; FillPOIsTAB below resets
                ' everything else.
                lblPOIEditing.Visible = False
            Case 3
                mobjBLLegs.DeletePOI(sPOIID)
        End Select

        ' Reloading the POI grid ends the edit: FillPOIsTAB resets the pending code to 0, restores
        ' the buttons and shows the first POI again.
        Call FillPOIsTAB()

    End Sub

    Private Sub cmdDeletePOI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeletePOI.Click
        ' The main leg start marker has exactly the generated name without a letter, such as "Leg
        ' 05U" for leg 5 with direction Unknown. Lettered markers such as "Leg 05bU" don't match
        ' and may be deleted.
        If cboPOIType.Text = "Leg Start" _
               AndAlso txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                & msDirection.Substring(0, 1) Then
            MessageBox.Show("Sorry, you cannot delete the POI marking the start of the leg." & vbCrLf _
                            & "You can however change the POI position or add a new POI.", _
                            "POI cannot be deleted", MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' The delete is only staged here: the fields are cleared, the confirm button turns yellow
        ' and the code becomes 3. cmdConfirmPOI_Click then deletes the POI of the active grid row.
        Call ClearPOIsTAB()

        cmdConfirmPOI.Enabled = True
        cmdConfirmPOI.BackColor = Color.Yellow
        miOperationToConfirmPOIs = 3

        cmdDeletePOI.Enabled = False
        cmdAddPOI.Enabled = False
        lblPOIEditing.Visible = False
    End Sub

    Private Sub cmdAddPOI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddPOI.Click
        ' Clearing under the guard keeps the emptied fields from counting as an edit. The staged
        ' code 1 then makes cmdConfirmPOI_Click add a new POI to the current leg.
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

        ' Skips activations made while the guard is set, such as by FillPOIsTAB, which fills the
        ' fields itself.
        If mbIsUpdatingFromDB Then Exit Sub

        ' Activating the grid's filter row shows empty, disabled fields, so nothing can be staged
        ' against it.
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
        Call ClearPOIsTAB()
        ' For a real row, its ID becomes the current POI for the duplicate-name check, the fields
        ' are filled and any staged operation is dropped.
        msCurrentSelectedPOI_ID = ugdPOI.ActiveRow.Cells("ID").Value.ToString()
        Call FillPOIsFields()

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
    Private Sub utbrPOIOrientation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles utbrPOIOrientation.ValueChanged
        ' Trackbar moves made by code under the guard, as in txtPOIOrientation_Validated, are not
        ' copied back. A user move sets the text, which then stages an edit through
        ' txtPOI_TextChanged.
        If mbIsUpdatingFromDB Then Exit Sub
        txtPOIOrientation.Text = utbrPOIOrientation.Value.ToString()
    End Sub

    Private Sub txtPOI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPOIName.TextChanged, _
            txtPOIRange.TextChanged, txtPOILight.TextChanged, _
            txtPOIRacon.TextChanged, txtPOIDepth.TextChanged, txtPOIOrientation.TextChanged

        ' Any change to these POI fields stages an edit unless the guard is set.
        Call AskToConfirmPOIsEdit()

    End Sub

    Private Sub mtxtPOI_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                            Handles mtxtPOILatitude.TextChanged, mtxtPOILongitude.TextChanged

        Call AskToConfirmPOIsEdit()
    End Sub

    Private Sub cboPOIType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles cboPOIType.SelectedIndexChanged
        ' Sets up the fields for the chosen type: which ones are enabled, which are cleared,
        ' default values and a generated name for the types that use one. The type change itself
        ' stages a POI edit at the end.
        Dim sPOIName As String = ""

        If mbIsUpdatingFromDB Then Exit Sub
        Select Case cboPOIType.Text
            Case "Leg Start"
                txtPOIName.Enabled = False

                udName.Visible = False
                udNameAZ.Minimum = 1
                udNameAZ.Maximum = 26
                ' GetNextLeg supplies the letter for a further start marker of this leg. With leg
                ' 5, letter "c" and direction Unknown, the name is "Leg 05cU", and the letter
                ' spinner is set to Asc("c") - Asc("a") + 1 = 3. When the spinner value changes,
                ' udNameAZ_ValueChanged rebuilds the same name.
                sPOIName = mobjBLLegs.GetNextLeg(gsCurrentSelectVoyageID, mobjBLLegs.LegNumber)
                txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                    & sPOIName & msDirection.Substring(0, 1)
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
                udName.Minimum = 1
                udName.Maximum = 999
                ' GetNextWaypoint seeds the number spinner, whose change handler also builds the
                ' name, and the name is set again here. With 12 and direction Unknown it becomes
                ' "Waypoint 012U".
                udName.Value = mobjBLLegs.GetNextWaypoint(gsCurrentSelectVoyageID)
                udNameAZ.Visible = False
                txtNameAZ.Visible = False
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
                ' Changed POI starts with a fixed name, a range of 0.6 relabelled as line size,
                ' and orientation 45. Because the guard is off here, setting the trackbar also
                ' writes "45" into the orientation box.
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
                txtPOIRange.Text = "0.6"
                lblPOIRange.Text = "Size of lines in nmiles"
                txtPOIOrientation.Enabled = True
                utbrPOIOrientation.Enabled = True
                utbrPOIOrientation.Value = 45
        End Select

        ' Reached for every type, including the blank entry, so changing the type alone stages an
        ' edit.
        Call AskToConfirmPOIsEdit()

    End Sub

    ''' <summary>
    ''' Each Validated handler runs the same check that ValidatePOIs repeats at confirm time, so
    ''' error icons appear as soon as focus leaves a field; the results are not used here.
    ''' </summary>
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
        ' The trackbar is moved under the guard so its ValueChanged handler doesn't write the text
        ' straight back.
        If ValidatePOIOrientation() Then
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

    ''' <summary>
    ''' This handler has no guard. When FillPOIsFields or cboPOIType_SelectedIndexChanged set the
    ''' spinner, it rebuilds the name from the number and the direction letter; 7 with direction
    ''' Unknown gives "Waypoint 007U".
    ''' </summary>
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
        ' A value of 0 only shows the base start name in the letter box and leaves txtPOIName
        ' alone. Values 1 to 26 map to "a" to "z" through Chr(96 + n): 3 gives "c" and, for leg 5
        ' with direction Unknown, "Leg 05cU".
        If udNameAZ.Value = 0 Then
            txtNameAZ.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") & msDirection.Substring(0, 1)
        Else
            txtNameAZ.Text = Chr(96 + System.Convert.ToInt32(udNameAZ.Value))
            txtPOIName.Text = "Leg " & Format(mobjBLLegs.LegNumber, "00") _
                & txtNameAZ.Text & msDirection.Substring(0, 1)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Rewrites the stored RTF of every leg in the table, not only this voyage's, adding a Heading
    ''' 2 style definition to each activity field that lacks one. All rows are loaded, changed in
    ''' memory by CheckOneString and written back with one adapter Update. Any error shows a single
    ''' message, and the form's grid and tabs are not reloaded afterwards.
    ''' </summary>
    Private Sub cmdAddHeading2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddHeading2.Click
        Dim bNoError As Boolean
        Dim SQLCECommand As SqlCeCommand
        Dim SQLCEConnexion As SqlCeConnection
        Dim SQLCEAdaptater As SqlCeDataAdapter
        Dim dsAllLegs As System.Data.DataSet
        Dim drLeg As DataRow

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
        dsAllLegs = New DataSet
        bNoError = True
        Try

            SQLCEConnexion.ConnectionString = gsConnectionString

            SQLCECommand.CommandType = CommandType.Text
            SQLCECommand.CommandText = "SELECT * FROM tbl_LEGS;"
            SQLCECommand.Connection = SQLCEConnexion
            SQLCEAdaptater.SelectCommand = SQLCECommand
            ' The command builder generates the write commands from the SELECT * query; Update
            ' below uses them for the modified rows.
            Dim inserter As New SqlCeCommandBuilder(SQLCEAdaptater)
            SQLCEAdaptater.InsertCommand = inserter.GetInsertCommand()

            SQLCEAdaptater.Fill(dsAllLegs, "AllLegs")
            ' With no legs at all, nothing is written and no message is shown.
            bNoError = dsAllLegs.Tables("AllLegs").Rows.Count >= 1

            If bNoError Then

                For Each drLeg In dsAllLegs.Tables("AllLegs").Rows

                    With drLeg

                        ' A null field is treated as empty text and, because CheckOneString then
                        ' returns True, is written back as an empty string. Fields that already
                        ' contain the style are left untouched, so a second run changes none of
                        ' them.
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
                Next drLeg

                ' Writes each modified row back through the generated commands.
                SQLCEAdaptater.Update(dsAllLegs, "AllLegs")
                dsAllLegs.AcceptChanges()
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
    ''' Returns False and leaves the string unchanged when it already mentions Heading 2. Otherwise
    ''' it inserts the style entry right after the default paragraph font entry of the RTF style
    ''' sheet and returns True. If that entry is absent, the string stays the same but True is still
    ''' returned.
    ''' </summary>
    Private Function CheckOneString(ByRef sRTFString As String) As Boolean

        If sRTFString.Contains("Heading 2") Then Return False

        sRTFString = sRTFString.Replace("{\*\cs10\additive Default Paragraph Font;}", "{\*\cs10\additive Default Paragraph Font;}" + _
                                        "{\s17\itap0\widctlpar\sb283\sa283\f0\fs24\b\ul\sbasedon0 Heading 2;}")

        Return True

    End Function



#Region "Routines for the Legs Details"

    ''' <summary>
    ''' Copies the edited tabs into mobjBLLegs before LegDetailsUpdate: the plain boxes map one to
    ''' one, the leg number is not copied, and each RTF editor saves into its matching field. Any
    ''' exception gives False, which makes cmdAllConfirm_Click skip the update.
    ''' </summary>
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
        ' Only the first user edit changes anything; later edits find the code already at 2.
        If mbIsUpdatingFromDB = False Then
            If miOperationToConfirmAllTabs = 0 Then
                cmdAllConfirm.Enabled = True
                cmdAllConfirm.BackColor = Drawing.Color.Yellow
                miOperationToConfirmAllTabs = 2  'For each tab False, for each row True
            End If
        End If
    End Sub

#End Region

#Region "Routines for the PoIs"

    ''' <summary>
    ''' Empties and re-enables every POI field, hides the name spinners, clears all error icons and
    ''' forgets the current POI ID. It always ends with the guard False, whatever the caller had
    ''' set.
    ''' </summary>
    Private Function ClearPOIsTAB() As Boolean
        mbIsUpdatingFromDB = True

        cboPOIType.Enabled = True
        txtPOIName.Enabled = True
        mtxtPOILatitude.Enabled = True
        mtxtPOILongitude.Enabled = True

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

        msCurrentSelectedPOI_ID = ""
        mbIsUpdatingFromDB = False
    End Function

    ''' <summary>
    ''' Rebinds ugdPOI to the current leg's POIs and shows the first one in the fields, or empty
    ''' fields when the leg has none. Either way the pending POI code returns to 0 and the confirm
    ''' button to its idle colour.
    ''' </summary>
    Friend Function FillPOIsTAB() As Boolean
        mbIsUpdatingFromDB = True

        ugdPOI.DataSource = Nothing

        'Clear the table
        If mdsPOIs Is Nothing Then
            mdsPOIs = New DataSet
        Else
            mdsPOIs.Clear()
        End If
        ' Formatting is applied only when ListOfPOI succeeds; otherwise the grid stays unbound and
        ' the row check below takes the empty branch.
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

                ' These are two-section numeric formats: positive values end in N or E, negative
                ' ones in S or W without a minus sign. With a period separator, 1234.5 shows as
                ' 12°34'.5N and -1234.5 as 12°34'.5S. Longitude uses three degree digits, so 10345
                ' shows as 103°45'.0E.
                .Columns("Latitude").Format = "00" & VB.ChrW(176) & "00\'.0##N;00" & VB.ChrW(176) & "00\'.0##S"
                .Columns("Latitude").Width = 45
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
            ' The first POI is activated while the guard is True, so ugdPOI_AfterRowActivate
            ' returns at once and the fields are filled here instead.
            ugdPOI.ActiveRow = ugdPOI.Rows(0)

            'Trouble will come if you add a leg before confirming a pending poi
            ClearPOIsTAB()
            ' ClearPOIsTAB, just above, resets the current POI ID and the guard, so the ID is set
            ' again after it.
            msCurrentSelectedPOI_ID = ugdPOI.ActiveRow.Cells("ID").Value.ToString()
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
        ' The confirm button's idle colour is the POI tab page colour set in SetupTABDesign.
        cmdConfirmPOI.BackColor = UltraTabPageControl13.Tab.ClientAreaAppearance.BackColor

        miOperationToConfirmPOIs = 0
        mbIsUpdatingFromDB = False
        Return True
    End Function

    Private Sub FillPOIsFields()
        Dim sPOIName As String
        Dim sPOIType As String

        ' Fills the fields from the active POI row under the guard. Setting the type combo raises
        ' cboPOIType_SelectedIndexChanged, which exits because of the guard, so the type-specific
        ' layout is set here instead.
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
            ' A 7-character Leg Start name such as "Leg 05U" is the main marker, and its type is
            ' locked so it can't be changed into another kind of POI. A longer name has a letter
            ' before the direction letter: "Leg 05cU" gives Asc("c") - 96 = 3 for the letter
            ' spinner.
            If txtPOIName.Text.Length = 7 Then
                udNameAZ.Visible = False
                txtNameAZ.Visible = False
                cboPOIType.Enabled = False
            Else
                udNameAZ.Minimum = 1
                udNameAZ.Maximum = 26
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
            ' The three characters before the direction letter are the number: "Waypoint 012U" has
            ' length 13, so Substring(9, 3) is "012" and the spinner gets 12. Waypoint names must
            ' end in three digits and one letter for this to work.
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

        ' Coordinates come from the grid's displayed text, so they follow the Latitude and
        ' Longitude formats set in FillPOIsTAB.
        mtxtPOILatitude.Text = ugdPOI.ActiveRow.Cells("Latitude").Text
        mtxtPOILongitude.Text = ugdPOI.ActiveRow.Cells("Longitude").Text
        txtPOIDepth.Text = ugdPOI.ActiveRow.Cells("Depth").Text
        txtPOIRacon.Text = ugdPOI.ActiveRow.Cells("Racon").Text
        txtPOILight.Text = ugdPOI.ActiveRow.Cells("Light").Text
        txtPOIRange.Text = ugdPOI.ActiveRow.Cells("Range").Text
        txtPOIOrientation.Text = ugdPOI.ActiveRow.Cells("Orientation").Text
        ' An empty orientation cell becomes "0" so the trackbar gets a valid integer.
        If txtPOIOrientation.Text = "" Then
            txtPOIOrientation.Text = "0"
        End If
        utbrPOIOrientation.Value = CInt(txtPOIOrientation.Text)

        mbIsUpdatingFromDB = False
    End Sub

    ''' <summary>
    ''' The first user edit after a load stages an update of the active POI when the grid has rows,
    ''' or an add when the leg has no POIs. Further edits, and edits made after Add or Delete have
    ''' staged 1 or 3, leave the code alone. Add and Delete stay disabled until the change is
    ''' confirmed or the grid is reloaded.
    ''' </summary>
    Private Sub AskToConfirmPOIsEdit()
        If mbIsUpdatingFromDB = False Then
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
            ' The business object and grid dataset are created before SetupFormForVoyage, which
            ' uses both. Any failure during setup is reported in one message, and the remaining
            ' setup steps are skipped.
            mobjBLLegs = New clsLegs()
            mdsMainGrid = New DataSet

            cboPOIType.Items.Clear()
            ' The blank first entry is the empty type that ValidatePOIType rejects.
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
            ' Places cmdShowAll below the second grid row: a grid at top 0 with 30-pixel rows puts
            ' it at 0 + 60 + 30 = 90.
            cmdShowAll.Top = ugdLegs.Top + ugdLegs.Rows(0).Height * 2 + 30
        End If
    End Sub

    Private Sub tmrTooltipDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTooltipDisplay.Tick
        ' One timer hides all three tooltip labels, whichever was shown.
        lblTooltip.Visible = False
        lblTooltip2.Visible = False
        lblTooltip3.Visible = False
        tmrTooltipDisplay.Stop()
    End Sub

    Private Sub lblTooltip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTooltip.MouseMove
        ' Moving the mouse over the label dismisses it before the timer does.
        lblTooltip.Visible = False
    End Sub

    Private Sub ugdLegs_AfterRowResize(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles ugdLegs.AfterRowResize
        ' Keeps the tooltip label as tall as the rows when the user resizes them; with
        ' synchronized sizing, one row's height is every row's height.
        lblTooltip.Height = ugdLegs.Rows(0).Height
    End Sub

    Private Sub ugdLegs_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles ugdLegs.BeforeRowsDeleted
        ' Legs can't be deleted from the grid; every delete request is cancelled.
        e.Cancel = True
    End Sub

    Private Sub ugdLegs_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdLegs.AfterRowActivate
        Try
            ' The filter row is not a leg, so the tabs are cleared and disabled.
            If ugdLegs.Rows.FilterRow.Activated Then
                ClearForm()
                utabLegs.Enabled = False
                Exit Sub
            End If

            ' The leg ID goes into the global first because FillForm and the POI calls read it
            ' from there. ClearForm then drops any unsaved edits of the previous leg.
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
        ' Any click on the grid removes the single-leg filter that SelectPOI sets.
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        cmdShowAll.Visible = False
    End Sub

    Private Sub utabLegs_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utabLegs.SelectedTabChanged
        ' On the POI tab only the POI confirm button is enabled, and on the other tabs only the
        ' leg-detail one. Each is enabled even when nothing is pending; its click handler then
        ' does nothing because the code is 0. lblCannotSave shows when the all-tabs button is
        ' disabled and not yellow.
        cmdConfirmPOI.Enabled = (utabLegs.SelectedTab.Key = "poi")
        cmdAllConfirm.Enabled = Not (utabLegs.SelectedTab.Key = "poi")
        lblCannotSave.Visible = Not cmdAllConfirm.Enabled And Not (cmdAllConfirm.BackColor = Drawing.Color.Yellow)
    End Sub

    Private Sub cmdAllConfirm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAllConfirm.Click
        Select Case miOperationToConfirmAllTabs
            Case 0
                Exit Sub
            Case 2
                ' Saves only when FillObject succeeds. Either way, the pending state is cleared
                ' below and the tabs are reloaded from the database, so a failed copy discards the
                ' edits.
                If FillObject() Then
                    mobjBLLegs.LegDetailsUpdate(gsCurrentSelectedLegID)
                End If
        End Select

        cmdAllConfirm.Enabled = False
        cmdAllConfirm.BackColor = pnlBottomTop.BackColor
        miOperationToConfirmAllTabs = 0

        ' A fresh dataset replaces the old one so the grid shows the saved values, with the RTF
        ' fields converted again by FillMainGrid.
        mdsMainGrid = Nothing
        mdsMainGrid = New DataSet
        FillMainGrid(mdsMainGrid, gsCurrentSelectVoyageID)
        ugdLegs.DataSource = mdsMainGrid

        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        ' Filtering on the saved leg's ID is used to find its row again; when it isn't found, the
        ' first leg is activated instead. The filter is removed in both cases.
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, gsCurrentSelectedLegID)
        If ugdLegs.Rows.FilteredInRowCount = 1 Then
            ugdLegs.ActiveRow = ugdLegs.Rows.GetRowAtVisibleIndex(1)
            ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
        Else
            ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
            ugdLegs.ActiveRow = ugdLegs.Rows(0)
        End If

        ' The leg is read again and the tabs are refilled from the saved data.
        mobjBLLegs.LegDetailsRead(gsCurrentSelectedLegID)
        ClearForm()
        FillForm()
    End Sub

    Private Sub cmdShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowAll.Click
        cmdShowAll.Visible = False
        ugdLegs.DisplayLayout.Bands(0).ColumnFilters("ID").ClearFilterConditions()
    End Sub

    Private Sub txRTFFieldsLegDetails_TextHasChanged(ByRef sText As String) Handles txRTFParallelIndexing.TextHasChanged, txRTFPositioning.TextHasChanged, txRTFTraffic.TextHasChanged, txRTFReporting.TextHasChanged, txRTFCurrent.TextHasChanged, txRTFSecurity.TextHasChanged, txRTFContingencies.TextHasChanged, txRTFOther.TextHasChanged
        ' A change in any of the eight RTF editors counts as a leg-detail edit, except while
        ' FillForm loads them under the guard.
        AskToConfirmLegDetailsEdit()
    End Sub

    Private Sub TextFieldsLegDetails_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrimaryFixing.TextChanged, txtSectorDescription.TextChanged, txtDraught.TextChanged, txtDistance.TextChanged, txtDescription.TextChanged, txtSectorNumber.TextChanged, txtFixFrequency.TextChanged, txtCrossChecking.TextChanged, txtEngineCondition.TextChanged, txtMaxSpeed.TextChanged, txtBridgeManning.TextChanged
        ' The same applies to the eleven plain text boxes of the description section. txtNumber is
        ' not among them, so editing the leg number stages nothing.
        AskToConfirmLegDetailsEdit()
    End Sub

#End Region

#Region "Validation of the PoIs"

    Private Function ValidatePOIs() As Boolean
        ' Uses And rather than AndAlso, so every check runs and every invalid field gets its error
        ' icon in one pass, even after an earlier check has failed. Some checks also write default
        ' values into fields as they run.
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
        ' Square brackets become parentheses, so "Buoy [A]" is saved as "Buoy (A)". Only Waypoint
        ' and Leg Start names are checked against the voyage; the current POI ID, which is empty
        ' when adding, is passed along, and a True result is reported as a duplicate.
        txtPOIName.Text = txtPOIName.Text.Replace("[", "(").Replace("]", ")")
        If cboPOIType.Text = "Waypoint" Then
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
        ' An empty mask reads as the degree and minute signs plus the decimal separator, the text
        ' that ClearForm sets up.
        If mtxtPOILatitude.Text = "°'" & NumberFormatInfo.CurrentInfo.NumberDecimalSeparator Then
            errLeg.SetError(mtxtPOILatitude, "Enter a latitude for the POI")
            Return False
        Else
            Dim dLat, dLong As Double
            ' Both coordinates are parsed because the chart check needs the pair, which is why a
            ' bad longitude can also fail the latitude. A result of 998 is reported as bad minutes
            ' and 997 as bad degrees; any other value goes to the chart-area check against
            ' gdChartsLimits.
            dLat = clsUI.Lat_InMask(mtxtPOILatitude.Text.Trim() & "N", False)
            dLong = clsUI.Long_InMask(mtxtPOILongitude.Text.Trim() & "E", False, False)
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
            ' Mirrors ValidateLatitude with the roles swapped: only the longitude's own 998 and
            ' 997 codes are checked, then the same chart-area test runs on the pair.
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
        ' Charts are stored as pairs of rows. Row i holds the upper latitude in column 0 and the
        ' lower longitude in column 1; row i + 1 holds the lower latitude and the upper longitude.
        ' A point passes if it lies inside any pair, edges included. Example: rows (2, 103) and
        ' (1, 104) accept latitude 1.5, longitude 103.5 and reject latitude 2.5. An array with no
        ' rows returns False.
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


End Class
