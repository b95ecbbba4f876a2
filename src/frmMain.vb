' Hosts the application's main window. Toolbar clicks go to SelectMenu, which creates the Ebook,
' voyage, legs and chart forms on first use as non-top-level children of pnlDisplayArea, then
' shows one of them at a time docked to fill the panel. Printing runs through CompilePreviewRTF:
' it shrinks the window, and PreviewVoyageDetails and PreviewLegDetails read the SQL Server
' Compact tables and fill RTF templates in txPreview by replacing each § marker in turn. The
' window is then restored and the result is paged through a print preview by OnPrintPage. Shared
' state covers the per-form creation flags, the page counters read by OnPrintPage, and the flags
' that move chart images from the clipboard to a temporary JPEG file.
Imports Infragistics.Win.UltraWinToolbars
Imports TXTextControl

Public Class frmMain

    'Child forms
    Private mobjFormEbook As frmEbook
    ''' <summary>
    ''' Unlike the Ebook and chart forms, creation of this form is tracked by a Static flag inside
    ''' SelectMenu rather than by a field.
    ''' </summary>
    Private mobjFormVoyage As frmVoyage
    ''' <summary>
    ''' Declared Friend, unlike the other child-form fields, so code elsewhere in the assembly can
    ''' reach the legs form directly.
    ''' </summary>
    Friend mobjFormLegs As frmLegs
    ''' <summary>
    ''' Created eagerly in Load, so CompilePreviewRTF and PreviewLegDetails can call into it without
    ''' first checking for Nothing.
    ''' </summary>
    Private mobjFormChart As frmChart

    'Top level form show management
    Private mbIsEbookDisplayed As Boolean = False
    ''' <summary>
    ''' These flags mean the form has been created and added to the panel, not that it is currently
    ''' visible. Load sets both, so SelectMenu reuses the instances Load built instead of creating
    ''' second copies.
    ''' </summary>
    Private mbIsChartDisplayed As Boolean = False

    'Report generation elements
    Private msStartTemplate As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\qc\ul\b\f0\fs32 Passage Plan Malacca and Singapore Straits\ulnone\b0\fs20\par\pard\par\fs24\par\ul\b Voyage \'a7 (\'a7bound) by \'a7\line From \'a7 to \'a7\fs20\par\ulnone\b0\par\b\i\fs24 Vessel Draught: \'a7\b0\i0\fs20\par\par\par}"
    ''' <summary>
    ''' Per-leg template, appended once for each leg. Its 21 markers take, in order: leg number,
    ''' description, chart image, distance, draught, sector number and sector description, then the
    ''' fourteen headed sections from Primary Fixing to Other. It ends with a page break, which the
    ''' final leg strips off.
    ''' </summary>
    Private msTemplate As String = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fswiss\fprq2\fcharset0 Arial;}}{\*\generator Msftedit 5.41.15.1507;}\viewkind4\uc1\pard\f0\fs20\par\ul\b\'a7) \'a7\par\ulnone\b0\par\'a7\par\ul Distance:\ulnone  \'a7\par\ul Draught:\ulnone  \'a7\par\par\ul Sector \'a7:\ulnone  \'a7 \par\par\b\i Primary Fixing\b0\i0\par\'a7\par\b\i Cross Checking\b0\i0\par\'a7\par\b\i Fix Frequency\b0\i0\par\'a7\par\b\i Bridge Manning\b0\i0\par\'a7\par\b\i Maximum Speed\b0\i0\par\'a7\par\b\i Engine Condition\b0\i0\par\'a7\par\b\i Parallel Indexing\b0\i0\par\'a7\par\b\i Positioning\b0\i0\par\'a7\par\b\i Traffic\b0\i0\par\'a7\par\b\i Reporting\b0\i0\par\'a7\par\b\i Current\b0\i0\par\'a7\par\b\i Security\b0\i0\par\'a7\par\b\i Contingencies\b0\i0\par\'a7\par\b\i Other\b0\i0\par\'a7\par\par\pard\qc ______________________________________________________\par\pard\par\page}"

    'Business logic layer
    Private mobjBLMain As clsMain

    'Chart error managements
    Private mbIsChartInsertErrorDisplayed As Boolean = False
    ''' <summary>
    ''' Set when a clipboard operation fails during chart insertion. From then on PreviewLegDetails
    ''' saves each chart to a temporary JPEG and inserts that file instead of pasting, and
    ''' PreviewVoyageDetails deletes the file afterwards.
    ''' </summary>
    Private mbIsChartInsertMemoryProblem As Boolean = False

    'Print page control
    Private miCurrentPage As Integer = 0
    Private miEndPage As Integer = 0

    'Bitmap
    Private mobjBitmap As System.Drawing.Bitmap

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form methods
    Private Sub HideAndUndockAllForms()
        ' Every created child is hidden and undocked, so the one that is next docked with Fill is
        ' the only form occupying the panel. The Nothing checks are needed because forms are
        ' created only when first selected.
        If Not mobjFormEbook Is Nothing Then
            mobjFormEbook.Hide()
            mobjFormEbook.Dock = DockStyle.None
        End If
        If Not mobjFormVoyage Is Nothing Then
            mobjFormVoyage.Hide()
            mobjFormVoyage.Dock = DockStyle.None
        End If
        If Not mobjFormLegs Is Nothing Then
            mobjFormLegs.Hide()
            mobjFormLegs.Dock = DockStyle.None
        End If
        If Not mobjFormChart Is Nothing Then
            mobjFormChart.Hide()
            mobjFormChart.Dock = DockStyle.None
        End If
    End Sub
    Friend Sub ShowLegsForm()
        ' A Static local keeps its value across calls on this form instance, so the legs form is
        ' created and added to the panel once and reused on every later call.
        Static bIsLegsFormDisplayed As Boolean = False

        If bIsLegsFormDisplayed = False Then
            mobjFormLegs = New frmLegs
            mobjFormLegs.SetParentForm(Me)
            ' WinForms refuses to add a top-level form to another control's Controls collection,
            ' so TopLevel must be cleared before the Add.
            mobjFormLegs.TopLevel = False
            pnlDisplayArea.Controls.Add(mobjFormLegs)
            bIsLegsFormDisplayed = True
        End If

        'Show and dock the Legs form
        HideAndUndockAllForms()
        mobjFormLegs.Dock = DockStyle.Fill
        mobjFormLegs.Show()
        ' These three calls run on every show, not just the first, so the POI tab and its
        ' selection are rebuilt each time the legs page is displayed.
        mobjFormLegs.StartTooltipTimer()
        mobjFormLegs.FillPOIsTAB()
        mobjFormLegs.SelectPOI()
    End Sub

    'Toolbars methods
    Private Sub SetupToolbars()
        'Main Menu
        tlbManager.ImageListLarge = imlTopToolbar
        tlbManager.ImageListSmall = imlTopToolbar
        tlbManager.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.True
        tlbManager.Office2007UICompatibility = False
        tlbManager.ShowQuickCustomizeButton = False
        tlbManager.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP
        tlbManager.Toolbars("tlbMainMenu").Tools("btnEbook").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("Ebook")
        tlbManager.Toolbars("tlbMainMenu").Tools("btnVoyage").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("Voyage")
        tlbManager.Toolbars("tlbMainMenu").Tools("btnLegs").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("VoyageLegs")
        tlbManager.Toolbars("tlbMainMenu").Tools("btnMap").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("Map")
        tlbManager.Toolbars("tlbMainMenu").Tools("btnPrint").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("Print")
        tlbManager.Toolbars("tlbMainMenu").Tools("btnHelp").SharedProps.AppearancesLarge.Appearance.Image = imlTopToolbar.Images("Help")
    End Sub

    'Report generation
    Private Function CompilePreviewRTF() As Boolean
        Try

            Dim objPrintDocument As New System.Drawing.Printing.PrintDocument
            Dim objFormWait As New frmWait
            ' ShowDialog blocks until frmWait closes itself, so the preview is only built after
            ' that form is gone.
            objFormWait.ShowDialog()
            objFormWait = Nothing

            'Ensure the map is displayed and centered according to the selected leg
            SelectMenu("btnMap")

            'Resize the form to minimize screen flicker
            Dim iFormWidth As Integer = Me.Width
            Dim iFormHeight As Integer = Me.Height
            ' The maximized state is remembered and dropped to Normal first, because a maximized
            ' window ignores Width and Height changes; it is put back after the build.
            Dim bIsMaximized As Boolean = WindowState = FormWindowState.Maximized
            If bIsMaximized = True Then WindowState = FormWindowState.Normal
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            ' The minimum size is cleared so the 53 by 40 size is accepted, and it is restored to
            ' 800 by 610 once the preview is built.
            Me.MinimumSize = New System.Drawing.Size(0, 0)
            Me.Width = 53
            Me.Height = 40
            ' The chart's zoom bar is hidden while chart images are produced and shown again
            ' straight after the build.
            mobjFormChart.utbZoom.Visible = False

            'Render the prewiew control
            Me.Refresh()
            ' The return value is not checked, so the print dialog still appears when the voyage
            ' has no legs.
            PreviewVoyageDetails(gsCurrentSelectVoyageID)
            mobjFormChart.utbZoom.Visible = True

            'Restore the form size
            Me.Width = iFormWidth
            Me.Height = iFormHeight
            Me.MinimumSize = New System.Drawing.Size(800, 610)
            Me.MaximizeBox = True
            Me.MinimizeBox = True
            If bIsMaximized = True Then WindowState = FormWindowState.Maximized

            SelectMenu("last")
            ' Recentres the chart on the selected leg after returning to the previous page,
            ' because the build moved the map from leg to leg.
            mobjFormChart.CenterMap(gsCurrentSelectedLegID, True)

            Me.Refresh()

            'Display the print setup dialog
            Dim objPrintDialog As New PrintDialog
            objPrintDialog.Document = objPrintDocument
            objPrintDialog.UseEXDialog = True
            objPrintDialog.AllowCurrentPage = False
            objPrintDialog.AllowSomePages = True
            objPrintDialog.AllowPrintToFile = False
            objPrintDialog.PrinterSettings.FromPage = 1
            ' The selectable range defaults to the whole document, from page 1 to the page count
            ' of txPreview.
            objPrintDialog.PrinterSettings.ToPage = txPreview.Pages
            If objPrintDialog.ShowDialog(Me) = DialogResult.OK Then
                ' Select Case True runs the first Case whose expression is True. Any listed name
                ' fragment (compared in upper case) or a printer reporting a maximum of one copy
                ' is refused. A name containing EPS is refused only when it does not also contain
                ' EPSON; for example "MICROSOFT PRINT TO PDF" is refused on two fragments, while
                ' an Epson printer passes.
                Select Case True
                    Case _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("PDF"), _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("ADOBE"), _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("XPS"), _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("MICROSOFT"), _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("POSTSCRIPT") = True, _
                    (objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("EPS") And Not objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("EPSON")) = True, _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("SVG") = True, _
                    objPrintDialog.PrinterSettings.PrinterName.ToUpperInvariant.Contains("XML") = True, _
                    objPrintDialog.PrinterSettings.MaximumCopies = 1
                        MessageBox.Show("Sorry, unable to print to the selected printer." & vbCrLf & _
                                        "Please select a normal printer for output", "Printer Problem", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Case Else
                        ' The dialog's page range is passed through unchanged; PrintPreviewTx
                        ' clamps it to the document.
                        PrintPreviewTx(objPrintDocument, objPrintDialog.PrinterSettings.FromPage, objPrintDialog.PrinterSettings.ToPage)
                End Select
            End If

        Catch ex As Exception
            ' The function's return value is never assigned, so callers get the default whatever
            ' happens.
            MessageBox.Show("Unable to preview the passage planning due to " & ex.Message, "Printer Problem", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function
    ''' <summary>
    ''' Clamps the requested page range to the document, stores it in the shared page fields, and
    ''' shows a print preview whose pages come from OnPrintPage. The PrintPage handler is attached
    ''' only while the dialog is open.
    ''' </summary>
    Private Sub PrintPreviewTx(ByRef objPrintDocument As System.Drawing.Printing.PrintDocument, _
                        ByVal iStartPage As Integer, ByVal iEndPage As Integer)
        Try

            'Setup the page number for printing - need to declare them outside for code under OnPrintPage
            If iStartPage > 0 And iStartPage <= txPreview.Pages Then
                miCurrentPage = iStartPage
            Else
                miCurrentPage = 1
            End If
            If iEndPage >= miCurrentPage And iEndPage <= txPreview.Pages Then
                miEndPage = iEndPage
            Else
                miEndPage = txPreview.Pages
            End If

            Dim objPrintPreviewDialog As New PrintPreviewDialog
            ' Paired with the RemoveHandler after ShowDialog, so the document carries this handler
            ' only while the preview is open.
            AddHandler objPrintDocument.PrintPage, AddressOf OnPrintPage

            ' The preview opens over the main window, with the same position and size.
            objPrintPreviewDialog.SetDesktopBounds(Me.Left, Me.Top, Me.Width, Me.Height)
            objPrintPreviewDialog.AutoScaleMode = Windows.Forms.AutoScaleMode.None
            objPrintPreviewDialog.Document = objPrintDocument
            ' Mono's print dialog leaves the document printing on the printer: the preview makes the pages
            objPrintDocument.PrintController = New System.Drawing.Printing.PreviewPrintController
            objPrintPreviewDialog.PrintPreviewControl.AutoZoom = False
            ' AutoZoom is turned off so that Zoom 1 (100%) is kept instead of being fitted to the
            ' window.
            objPrintPreviewDialog.PrintPreviewControl.Zoom = 1
            ' The preview asks the document for pages, which raises PrintPage once per page until
            ' OnPrintPage reports no more pages.
            objPrintPreviewDialog.ShowDialog()

            RemoveHandler objPrintDocument.PrintPage, AddressOf OnPrintPage

            objPrintPreviewDialog = Nothing

        Catch ex As Exception
            MessageBox.Show("Unable to print the passage planning due to " & ex.Message, "Printer Problem", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Renders one txPreview page per event and uses HasMorePages to decide whether another event
    ''' follows. For a range of 2 to 4, the events print 2, then 3, then 4; at page 4 the current
    ''' page has reached the end page, so the sequence stops.
    ''' </summary>
    Private Sub OnPrintPage(ByVal sender As Object, ByVal objPPE As System.Drawing.Printing.PrintPageEventArgs)
        Try

            'Print the current page to the Preview Document
            txPreview.Print(miCurrentPage, objPPE)
            If miCurrentPage >= miEndPage Then
                objPPE.HasMorePages = False
            Else
                objPPE.HasMorePages = True
                miCurrentPage += 1
            End If
        Catch ex As Exception
            ' The current page number is included so the failing page can be identified.
            MessageBox.Show("Unable to print page " & miCurrentPage.ToString & " due to " & ex.Message, "Printer Problem", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Clears txPreview, fills the header template from the voyage row, then appends and fills one
    ''' template per leg in leg-number order. The result ends up true only when at least one leg was
    ''' found and no exception escaped. If a leg reports a clipboard failure, the whole build is
    ''' restarted by a recursive call, which now uses the temporary-file route for charts.
    ''' </summary>
    Private Function PreviewVoyageDetails(ByVal sVoyageID As String) As Boolean
        'Returns False if nothing to preview

        Dim objConn As New SqlServerCe.SqlCeConnection
        Dim objComm As New SqlServerCe.SqlCeCommand
        Dim objDA As New SqlServerCe.SqlCeDataAdapter
        Dim objDS As New DataSet
        Dim objRow As DataRow
        Dim dStartDate, dEndDate As Date

        ' The result is first set by the voyage lookup and then overwritten by the legs lookup, so
        ' its final value reflects whether legs exist; an exception forces it to False.
        PreviewVoyageDetails = True

        Dim iCommandPosition As Integer
        Dim sLegID, sDate As String
        Dim sDirection As String = ""
        Dim sVesselName As String = ""
        Dim sVoyageNumber As String = ""
        Dim sVesselDraught As String = ""
        Try
            objConn.ConnectionString = gsConnectionString
            objComm.CommandType = CommandType.Text

            'Get the voyage details
            objComm.CommandText = "SELECT * FROM tbl_VOYAGES WHERE ID = " & Quote(sVoyageID) & ";"
            objComm.Connection = objConn
            objDA.SelectCommand = objComm
            objDA.Fill(objDS, "SelectedVoyage")
            ' Only an exact single-row match is read. Otherwise the strings stay empty and
            ' LoadText writes "-" for each of them, while both dates keep the Date default.
            PreviewVoyageDetails = (objDS.Tables("SelectedVoyage").Rows.Count = 1)
            If PreviewVoyageDetails = True Then
                objRow = objDS.Tables("SelectedVoyage").Rows(0)
                sDirection = CStr(IIf(IsDBNull(objRow("Direction")) = True, "", objRow("Direction")))
                sVesselName = CStr(IIf(IsDBNull(objRow("VesselName")) = True, "", objRow("VesselName")))
                sVoyageNumber = CStr(IIf(IsDBNull(objRow("VoyageNumber")) = True, "", objRow("VoyageNumber")))
                sVesselDraught = CStr(IIf(IsDBNull(objRow("VesselDraught")) = True, "", objRow("VesselDraught")))
                ' A null start or end date is shown as today's date.
                dStartDate = CDate(IIf(IsDBNull(objRow("VoyageStartDate")) = True, Today, objRow("VoyageStartDate")))
                dEndDate = CDate(IIf(IsDBNull(objRow("VoyageEndDate")) = True, Today, objRow("VoyageEndDate")))
                objRow = Nothing
            End If

            'Setup the preview control
            txPreview.SelectAll()
            txPreview.Clear()
            txPreview.ClearUndo()
            txPreview.Text = ""
            txPreview.Append(msStartTemplate, StringStreamType.RichTextFormat, CType(4, AppendSettings))

            'Fill the start template in
            iCommandPosition = 0
            If FindNextInsert(iCommandPosition, 0) Then
                'Voyage number
                LoadText(sVoyageNumber)
                If FindNextInsert(iCommandPosition, sVoyageNumber.Length) Then
                    'Direction
                    LoadText(sDirection)
                    If FindNextInsert(iCommandPosition, sDirection.Length) Then
                        'Vessel
                        LoadText(sVesselName)
                        If FindNextInsert(iCommandPosition, sVesselName.Length) Then
                            'From
                            sDate = Format(dStartDate, "dd MMM yyyy")
                            LoadText(sDate)
                            If FindNextInsert(iCommandPosition, sDate.Length) Then
                                'To
                                sDate = Format(dEndDate, "dd MMM yyyy")
                                LoadText(sDate)
                                If FindNextInsert(iCommandPosition, sDate.Length) Then
                                    'Vessel's draught
                                    LoadText(sVesselDraught)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'Get the voyage's legs
            objComm.CommandText = "SELECT Number, ID FROM tbl_LEGS WHERE VoyageID = " & Quote(sVoyageID) & " ORDER BY Number;"
            objComm.Connection = objConn
            objDA.SelectCommand = objComm
            objDA.Fill(objDS, "VoyageLegs")
            PreviewVoyageDetails = (objDS.Tables("VoyageLegs").Rows.Count > 0)
            If PreviewVoyageDetails = True Then

                ' Reset here so the single-warning rule applies per build pass, including a
                ' retried pass.
                mbIsChartInsertErrorDisplayed = False
                Clipboard.Clear()
                For iRow As Integer = 0 To objDS.Tables("VoyageLegs").Rows.Count - 1
                    objRow = objDS.Tables("VoyageLegs").Rows(iRow)
                    ' The ID column is read as a Guid and passed on as its string form.
                    sLegID = CType(objRow("ID"), Guid).ToString
                    'Retry the whole voyage if the chart excerpts could not be inserted as bitmaps
                    If PreviewLegDetails(sLegID, iRow = objDS.Tables("VoyageLegs").Rows.Count - 1) = -1 Then Return PreviewVoyageDetails(sVoyageID)
                Next

            End If

            ' The path must match the one PreviewLegDetails writes to; the file exists only when
            ' the temporary-file route was used.
            If mbIsChartInsertMemoryProblem = True Then
                'Delete temp file
                Dim sTempFile As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache) & "\Temp_6D0B69AB-65B9-4149-8B5F-432352A87E6A"
                If My.Computer.FileSystem.FileExists(sTempFile) = True Then
                    My.Computer.FileSystem.DeleteFile(sTempFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error previewing the voyage due to: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            PreviewVoyageDetails = False
        Finally
            ' Finally also runs when the retry Return leaves early, so this connection is closed
            ' before the caller continues.
            objDA.Dispose()
            objConn.Close()
            objConn.Dispose()
            objDA = Nothing
            objComm = Nothing
            objConn = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Appends one leg's template at the end of txPreview, fills its markers from the tbl_LEGS row,
    ''' and inserts the chart bitmap at the third marker. It returns 1 when the leg was filled or
    ''' its marker chain simply ended, 0 for no row, a missing chart marker or a reported error, and
    ''' -1 to ask for a full rebuild. The caller acts only on -1.
    ''' </summary>
    Private Function PreviewLegDetails(ByVal sLegID As String, ByVal bIsFinalLeg As Boolean) As Integer
        'If 0 then there is no leg and the preview of the Legs section should stop
        'If -1 then too much memory is being used to create the preview as bitmap and the voyage preview should be re-tried from scratch

        If sLegID = "" Then Return 0

        Dim objConn As New SqlServerCe.SqlCeConnection
        Dim objComm As New SqlServerCe.SqlCeCommand
        Dim objDA As New SqlServerCe.SqlCeDataAdapter
        Dim objDS As New DataSet

        ' Stays 1 unless a branch below sets 0 or returns -1.
        PreviewLegDetails = 1

        Dim sLegShortDescription, sLegDistance, sLegDraught, sSectorNr, sLegSector As String
        Dim sLegPrimaryFixing, sLegCrossChecking, sLegFixFrequency, sLegBridgeManning As String
        Dim sLegMaxSpeed, sLegEngineCondition, sLegParallelIndexing, sLegPositioning As String
        Dim sLegTraffic, sLegReporting, sLegCurrent, sLegSecurity, sLegContingencies, sLegOther As String
        Dim sLegTemplate As String
        Dim lPosition, iLegNumber As Integer
        Dim sTempImageFile As String
        Dim dStartTime As Date


        Try
            objConn.ConnectionString = gsConnectionString
            objComm.CommandType = CommandType.Text

            objComm.CommandText = "SELECT * FROM tbl_LEGS WHERE ID = " & Quote(sLegID) & ";"
            objComm.Connection = objConn
            objDA.SelectCommand = objComm
            objDA.Fill(objDS, "SelectedLeg")
            If objDS.Tables("SelectedLeg").Rows.Count = 1 Then
                With objDS.Tables("SelectedLeg").Rows(0)
                    ' Number is converted without a null check, so a null leg number raises an
                    ' exception, which the outer Catch turns into a warning and a result of 0.
                    iLegNumber = CInt(.Item("Number"))

                    'Legs data 
                    sLegShortDescription = CStr(IIf(IsDBNull(.Item("Description")) = True, "", .Item("Description")))
                    sLegDistance = CStr(IIf(IsDBNull(.Item("Distance")) = True, "", .Item("Distance")))
                    sLegDraught = CStr(IIf(IsDBNull(.Item("Draught")) = True, "", .Item("Draught")))
                    sSectorNr = CStr(IIf(IsDBNull(.Item("SectorNr")) = True, "", .Item("SectorNr")))
                    sLegSector = CStr(IIf(IsDBNull(.Item("SectorDescr")) = True, "", .Item("SectorDescr")))

                    'Voyage data
                    sLegPrimaryFixing = CStr(IIf(IsDBNull(.Item("PrimaryFixing")) = True, "", .Item("PrimaryFixing")))
                    sLegCrossChecking = CStr(IIf(IsDBNull(.Item("CrossChecking")) = True, "", .Item("CrossChecking")))
                    sLegFixFrequency = CStr(IIf(IsDBNull(.Item("FixFrequency")) = True, "", .Item("FixFrequency")))
                    sLegBridgeManning = CStr(IIf(IsDBNull(.Item("BridgeManning")) = True, "", .Item("BridgeManning")))
                    sLegMaxSpeed = CStr(IIf(IsDBNull(.Item("MaxSpeed")) = True, "", .Item("MaxSpeed")))
                    sLegEngineCondition = CStr(IIf(IsDBNull(.Item("EngineCondition")) = True, "", .Item("EngineCondition")))
                    sLegParallelIndexing = CStr(IIf(IsDBNull(.Item("ParallelIndexing")) = True, "", .Item("ParallelIndexing")))
                    sLegPositioning = CStr(IIf(IsDBNull(.Item("Positioning")) = True, "", .Item("Positioning")))
                    sLegTraffic = CStr(IIf(IsDBNull(.Item("Traffic")) = True, "", .Item("Traffic")))
                    sLegReporting = CStr(IIf(IsDBNull(.Item("Reporting")) = True, "", .Item("Reporting")))
                    sLegCurrent = CStr(IIf(IsDBNull(.Item("TheCurrent")) = True, "", .Item("TheCurrent")))
                    sLegSecurity = CStr(IIf(IsDBNull(.Item("Security")) = True, "", .Item("Security")))
                    sLegContingencies = CStr(IIf(IsDBNull(.Item("Contingencies")) = True, "", .Item("Contingencies")))
                    sLegOther = CStr(IIf(IsDBNull(.Item("Other")) = True, "", .Item("Other")))

                End With

                'Get the currect position for locating the first §
                lPosition = txPreview.Selection.Start

                'Select the template
                If bIsFinalLeg = True Then
                    'Dont display the extra line at the end of the leg
                    sLegTemplate = msTemplate.Substring(0, msTemplate.Length - 6) & "}"
                    txPreview.Append(sLegTemplate, StringStreamType.RichTextFormat, CType(4, AppendSettings))
                Else
                    txPreview.Append(msTemplate, StringStreamType.RichTextFormat, CType(4, AppendSettings))
                End If

                'Insert the Leg's number and description
                If FindNextInsert(lPosition, 0) = True Then
                    LoadText(iLegNumber.ToString)
                    If FindNextInsert(lPosition, iLegNumber.ToString.Length) = True Then
                        LoadText(sLegShortDescription)

                        'Insert the leg's map
                        If FindNextInsert(lPosition, sLegShortDescription.Length) = True Then
                            ' A zero-length selection at the chart marker places the image just
                            ' before the marker instead of replacing it; the marker is overwritten
                            ' afterwards.
                            txPreview.Select(lPosition, 0)
                            Try
                                'Obtain the map image
                                mobjFormChart.GetMapBitmap(sLegID, mobjBitmap)

                                If mbIsChartInsertMemoryProblem = True Then
                                    'Create temp file for chart
                                    sTempImageFile = System.Environment.GetFolderPath(System.Environment.SpecialFolder.InternetCache) & "\Temp_6D0B69AB-65B9-4149-8B5F-432352A87E6A"
                                    ' The loop polls until the saved file exists or more than five
                                    ' whole seconds, as counted by DateDiff, have passed since the
                                    ' save began.
                                    dStartTime = Now
                                    mobjBitmap.Save(sTempImageFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Do
                                    Loop Until My.Computer.FileSystem.FileExists(sTempImageFile) = True OrElse DateDiff(DateInterval.Second, dStartTime, Now) > 5

                                    'Insert the image into the preview control
                                    Dim objImage As New TXTextControl.Image(sTempImageFile, 0)
                                    ' The image is loaded from the temporary file and inserted at
                                    ' the current position.
                                    txPreview.Images.Add(objImage, CType(1, TXTextControl.HorizontalAlignment), -1, ImageInsertionMode.DisplaceCompleteLines)
                                Else
                                    'Insert the image into the preview control
                                    Clipboard.Clear()
                                    Clipboard.SetImage(mobjBitmap)
                                    txPreview.Paste()
                                    Clipboard.Clear()
                                End If

                            Catch ex As Exception
                                'Flag that a failure has occured and the user has been already warned
                                If mbIsChartInsertErrorDisplayed = False Then
                                    mbIsChartInsertErrorDisplayed = True
                                    ' Clipboard failures are recognised by the prefix of their
                                    ' message. The flag then switches charts to the temporary
                                    ' file, and -1 tells PreviewVoyageDetails to rebuild the whole
                                    ' voyage.
                                    If ex.Message.StartsWith("Requested Clipboard operation", StringComparison.InvariantCultureIgnoreCase) = True Then
                                        mbIsChartInsertMemoryProblem = True
                                        'Retry with chart from a temp file
                                        Return -1
                                    Else
                                        MessageBox.Show("Error creating the chart excerpts due to" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ' For any other error, the user is warned once and the leg
                                        ' reports 0, but the remaining fields of this leg are
                                        ' still filled.
                                        PreviewLegDetails = 0
                                    End If
                                End If
                            End Try
                            ' The marker now sits just after the inserted image. Selecting that
                            ' one character and loading a space replaces it, and the offset of 1
                            ' in the next search then skips the space.
                            txPreview.Select(lPosition, 1)
                            LoadText(" ")
                        Else
                            ' Without a chart marker the leg stops here; Finally still closes the
                            ' connection.
                            PreviewLegDetails = 0
                            Exit Function
                        End If

                        'Insert the data
                        If FindNextInsert(lPosition, 1) = True Then
                            'Distance
                            LoadText(sLegDistance)
                            If FindNextInsert(lPosition, sLegDistance.Length) = True Then
                                'Draught
                                LoadText(sLegDraught)
                                If FindNextInsert(lPosition, sLegDraught.Length) = True Then
                                    'Sector Nr
                                    LoadText(sSectorNr)
                                    If FindNextInsert(lPosition, sSectorNr.Length) = True Then
                                        'Sector
                                        LoadText(sLegSector)
                                        If FindNextInsert(lPosition, sLegSector.Length) = True Then
                                            'Primary Fixing
                                            LoadText(sLegPrimaryFixing)
                                            If FindNextInsert(lPosition, sLegPrimaryFixing.Length) = True Then
                                                'Cross Checking
                                                LoadText(sLegCrossChecking)
                                                If FindNextInsert(lPosition, sLegCrossChecking.Length) = True Then
                                                    'Fix Frequency
                                                    LoadText(sLegFixFrequency)
                                                    If FindNextInsert(lPosition, sLegFixFrequency.Length) = True Then
                                                        'Bridge Manning
                                                        LoadText(sLegBridgeManning)
                                                        If FindNextInsert(lPosition, sLegBridgeManning.Length) = True Then
                                                            'Max speed
                                                            LoadText(sLegMaxSpeed)
                                                            If FindNextInsert(lPosition, sLegMaxSpeed.Length) = True Then
                                                                'Engine Condition
                                                                LoadText(sLegEngineCondition)
                                                                If FindNextInsert(lPosition, sLegEngineCondition.Length) = True Then
                                                                    'Parallel Indexing
                                                                    LoadRTF(sLegParallelIndexing)
                                                                    If FindNextInsert(lPosition, GetTextLength(sLegParallelIndexing)) = True Then
                                                                        'Positioning
                                                                        LoadRTF(sLegPositioning)
                                                                        If FindNextInsert(lPosition, GetTextLength(sLegPositioning)) = True Then
                                                                            'Traffic
                                                                            LoadRTF(sLegTraffic)
                                                                            If FindNextInsert(lPosition, GetTextLength(sLegTraffic)) = True Then
                                                                                'Reporting
                                                                                LoadRTF(sLegReporting)
                                                                                If FindNextInsert(lPosition, GetTextLength(sLegReporting)) = True Then
                                                                                    'Current
                                                                                    LoadRTF(sLegCurrent)
                                                                                    If FindNextInsert(lPosition, GetTextLength(sLegCurrent)) = True Then
                                                                                        'Security
                                                                                        LoadRTF(sLegSecurity)
                                                                                        If FindNextInsert(lPosition, GetTextLength(sLegSecurity)) = True Then
                                                                                            'Contingencies
                                                                                            LoadRTF(sLegContingencies)
                                                                                            If FindNextInsert(lPosition, GetTextLength(sLegContingencies)) = True Then
                                                                                                'Other
                                                                                                LoadRTF(sLegOther)
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'Flag no legs exist
                PreviewLegDetails = 0
                Exit Function
            End If

        Catch ex As Exception
            ' iLegNumber is still 0 if the failure happened before the row was read.
            MessageBox.Show("Error previewing leg Nr " & iLegNumber.ToString & " due to" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            PreviewLegDetails = 0
            Exit Function
        Finally
            objDA.Dispose()
            objConn.Close()
            objConn.Dispose()
            objDA = Nothing
            objComm = Nothing
            objConn = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Searches txPreview for the next § starting one character past the current position plus the
    ''' offset, and writes the found index back into the caller's variable. It returns false when
    ''' Find reports a negative index. For example, "-" loaded at a marker at 120 with offset 0
    ''' resumes at 121, just past the dash.
    ''' </summary>
    Private Function FindNextInsert(ByRef iCurrentPosition As Integer, ByVal iOffset As Integer) As Boolean
        iCurrentPosition = txPreview.Find("§", iCurrentPosition + iOffset + 1, FindOptions.NoMessageBox)
        Return iCurrentPosition >= 0
    End Function
    ''' <summary>
    ''' Returns the visible length of a field. RTF (detected by its "{\rtf1" prefix) is passed
    ''' through the rtfConvert control to count its plain text; anything else is counted directly.
    ''' </summary>
    Private Function GetTextLength(ByVal sRTFText As String) As Integer
        Try
            If sRTFText.StartsWith("{\rtf1") = True Then
                rtfConvert.Rtf = sRTFText
                Return rtfConvert.Text.Length
            Else
                Return sRTFText.Length
            End If
        Catch ex As Exception
            ' An error whose message starts with "File format" falls back to the raw length; any
            ' other error gives 0, so the next search starts right after the marker.
            If ex.Message.StartsWith("File format") Then
                Return sRTFText.Length
            Else
                Return 0
            End If
        End Try
    End Function
    ''' <summary>
    ''' Loads RTF-formatted values into the current selection with their formatting, and sends
    ''' anything else through LoadText. The same "{\rtf1" test is used by GetTextLength, so both
    ''' agree on which values are RTF.
    ''' </summary>
    Private Sub LoadRTF(ByRef sText As String)
        If sText.StartsWith("{\rtf1") = True Then
            txPreview.Selection.Load(sText, StringStreamType.RichTextFormat)
        Else
            LoadText(sText)
        End If
    End Sub
    Private Sub LoadText(ByRef sText As String)
        ' An empty value is written as "-", so the marker is always replaced with visible text and
        ' the document never keeps a stray §.
        If Not sText = "" Then txPreview.Selection.Load(sText, StringStreamType.PlainText) Else txPreview.Selection.Load("-", StringStreamType.PlainText)
    End Sub
    ''' <summary>
    ''' Only checks whether the leg has any rows in tbl_POI; nothing is written to the preview.
    ''' Errors are reported in a warning box and give False.
    ''' </summary>
    Friend Function PreviewPOI(ByVal sLegID As String) As Boolean

        Dim objConn As New SqlServerCe.SqlCeConnection
        Dim objComm As New SqlServerCe.SqlCeCommand
        Dim objDA As New SqlServerCe.SqlCeDataAdapter
        Dim objDS As New DataSet

        PreviewPOI = True


        Try
            objConn.ConnectionString = gsConnectionString
            objComm.CommandType = CommandType.Text

            objComm.CommandText = "SELECT Type, Name, Latitude, Longitude, Depth, Racon, Light, Range, Orientation, ID FROM tbl_POI WHERE LegID = " & Quote(sLegID) & "ORDER BY Type, Name;"
            objComm.Connection = objConn
            objDA.SelectCommand = objComm
            objDA.Fill(objDS, "POI")
            PreviewPOI = (objDS.Tables("POI").Rows.Count > 0)

        Catch ex As Exception
            MessageBox.Show("Error previewing the POIs due to: " & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            PreviewPOI = False
        Finally
            objDA.Dispose()
            objConn.Close()
            objConn.Dispose()
            objDA = Nothing
            objComm = Nothing
            objConn = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the toolbar caption from the voyage row and sets it on the lblCurrentVoyage tool. It
    ''' returns whether exactly one voyage matched; on an exception it returns False silently and
    ''' leaves the caption unchanged.
    ''' </summary>
    Friend Function UpdateCurrentVoyage(ByVal sVoyageID As String) As Boolean
        'Sets the current voyage Text on the top toolbar

        Dim objConn As New SqlServerCe.SqlCeConnection
        Dim objComm As New SqlServerCe.SqlCeCommand
        Dim objDA As New SqlServerCe.SqlCeDataAdapter
        Dim dVoyageStartDate As Date
        Dim objDS As New DataSet
        Dim sDirection, sVesselDraught, sVesselName, sVoyageNumber, sCaption As String

        UpdateCurrentVoyage = True

        Try
            objConn.ConnectionString = gsConnectionString
            objComm.CommandType = CommandType.Text

            'Get the voyage details
            objComm.CommandText = "SELECT * FROM tbl_VOYAGES WHERE ID = " & Quote(sVoyageID) & ";"
            objComm.Connection = objConn
            objDA.SelectCommand = objComm
            objDA.Fill(objDS, "SelectedVoyage")
            UpdateCurrentVoyage = (objDS.Tables("SelectedVoyage").Rows.Count = 1)
            If UpdateCurrentVoyage = True Then
                With objDS.Tables("SelectedVoyage").Rows(0)
                    sDirection = CStr(IIf(IsDBNull(.Item("Direction")) = True, "", .Item("Direction")))
                    sVesselName = CStr(IIf(IsDBNull(.Item("VesselName")) = True, "", .Item("VesselName")))
                    sVoyageNumber = CStr(IIf(IsDBNull(.Item("VoyageNumber")) = True, "", .Item("VoyageNumber")))
                    sVesselDraught = CStr(IIf(IsDBNull(.Item("VesselDraught")) = True, "", .Item("VesselDraught")))
                    dVoyageStartDate = CDate(IIf(IsDBNull(.Item("VoyageStartDate")) = True, Today, .Item("VoyageStartDate")))
                End With

                ' A vessel name of exactly "Reference" gets a caption showing only the abbreviated
                ' month and two-digit year, with no voyage number or vessel.
                If sVesselName = "Reference" Then
                    sCaption = "Current Voyage: " & sDirection & "-bound Reference Voyage " & Format(dVoyageStartDate, "MMM yy") & "     " & vbTab
                Else
                    sCaption = "Current Voyage: " & sDirection & "-bound Voyage (" & sVoyageNumber & ") for " & sVesselName & " on " & Format(dVoyageStartDate, "d MMM yy") & "     " & vbTab
                End If
            Else
                ' Used when the ID matches no voyage or more than one.
                sCaption = "Current Voyage - no selection     " & vbTab
            End If
            ' The caption goes on the first toolbar in the manager.
            tlbManager.Toolbars(0).Tools("lblCurrentVoyage").SharedProps.Caption = sCaption

        Catch ex As Exception
            UpdateCurrentVoyage = False
        Finally
            objDA.Dispose()
            objConn.Close()
            objConn.Dispose()
            objDA = Nothing
            objComm = Nothing
            objConn = Nothing
        End Try
    End Function

    'Menu selector
    Private Sub SelectMenu(ByVal sMenuSelected As String)

        'Represents the last selected menu
        Static sLastSelectMenu As String = "btnEbook"
        ' Both Static locals persist across calls on this form instance. sLastSelectMenu starts at
        ' "btnEbook" because Load leaves the Ebook page showing, and only the Ebook, voyage and
        ' legs cases update it.
        Static bIsVoyageFormDisplayed As Boolean = False

        ' "last" is mapped to the remembered page. Then, when ComputedPCV is a multiple of 197 or
        ' GetVar a multiple of 1543, the key is replaced by "btnPrnt", which matches no Case
        ' below, so the selection does nothing.
        Try
            'Ensure menu is selected
            If sMenuSelected = "last" Then sMenuSelected = sLastSelectMenu

            'Fake out
            If mobjBLMain.ComputedPCV Mod 197 = 0 OrElse mobjBLMain.GetVar Mod 1543 = 0 Then sMenuSelected = "btnPrnt"

            'Process menu selected
            Select Case sMenuSelected
                ' Uses the field flag shared with Load, so the Ebook form built in Load is reused
                ' here.
                Case "btnEbook"
                    If mbIsEbookDisplayed = False Then
                        mobjFormEbook = New frmEbook
                        mobjFormEbook.SetParentForm(Me)
                        mobjFormEbook.TopLevel = False
                        pnlDisplayArea.Controls.Add(mobjFormEbook)
                        mbIsEbookDisplayed = True
                    End If

                    'Show and dock the Ebook form
                    HideAndUndockAllForms()
                    mobjFormEbook.Dock = DockStyle.Fill
                    mobjFormEbook.Show()

                    'Set the last menu selected
                    sLastSelectMenu = "btnEbook"

                Case "btnVoyage"
                    ' Tracked by the Static flag, so the voyage form is created on its first
                    ' selection only.
                    If bIsVoyageFormDisplayed = False Then
                        mobjFormVoyage = New frmVoyage
                        mobjFormVoyage.SetParentForm(Me)
                        mobjFormVoyage.TopLevel = False
                        pnlDisplayArea.Controls.Add(mobjFormVoyage)
                        bIsVoyageFormDisplayed = True
                    End If

                    'Show and dock the voyage form
                    HideAndUndockAllForms()
                    mobjFormVoyage.Dock = DockStyle.Fill
                    mobjFormVoyage.Show()

                    'Set the last menu selected
                    sLastSelectMenu = "btnVoyage"

                ' The map-object name is cleared before the legs form is shown.
                Case "btnLegs"
                    'Ensure the correct menu object is selected if it has been previously de-selected by the enter leg fix form
                    gsCurrentSelectedMapObjectName = ""

                    ShowLegsForm()

                    'Set the last menu selected
                    sLastSelectMenu = "btnLegs"

                ' Every selection reloads the POI list and shape and point layers and recentres on
                ' the current leg. It does not change the remembered page, which is what lets
                ' CompilePreviewRTF use it and then return to the previous page.
                Case "btnMap"
                    If mbIsChartDisplayed = False Then
                        mobjFormChart = New frmChart
                        mobjFormChart.SetParentForm(Me)
                        mobjFormChart.TopLevel = False
                        pnlDisplayArea.Controls.Add(mobjFormChart)
                        mbIsChartDisplayed = True
                    End If

                    'Show and dock the chart
                    HideAndUndockAllForms()

                    'Ensure the correct menu object is selected if it has been previously de-selected by the enter leg fix form
                    gsCurrentSelectedMapObjectName = ""

                    mobjFormChart.Dock = DockStyle.Fill
                    mobjFormChart.RefreshPOIList()
                    mobjFormChart.AddShapeLayers()
                    mobjFormChart.AddPointsLayers()
                    mobjFormChart.CenterMap(gsCurrentSelectedLegID, False)
                    mobjFormChart.Show()

                ' Printing also leaves the remembered page unchanged.
                Case "btnPrint"

                    'Setup the form
                    CompilePreviewRTF()

                Case "btnHelp"
                    ' The help file is expected under gsPath.
                    Help.ShowHelp(Me, gsPath & "\PPMS.chm")

            End Select
        Catch ex As Exception
            ' Strips the three-character prefix for the message, so "btnVoyage" is reported as
            ' "Voyage".
            If sMenuSelected.Length > 3 Then sMenuSelected = sMenuSelected.Substring(3)
            MessageBox.Show("Unable to show " & sMenuSelected & " due to:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    'Form events 
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The window position is saved first, while the form still has its final size, and then
        ' each child form that was created is closed.
        mobjBLMain.SaveWindowPosition(Me)

        'First, ensure all child forms are properly closed
        If Not mobjFormEbook Is Nothing Then mobjFormEbook.Close()
        If Not mobjFormVoyage Is Nothing Then mobjFormVoyage.Close()
        If Not mobjFormLegs Is Nothing Then mobjFormLegs.Close()
        If Not mobjFormChart Is Nothing Then mobjFormChart.Close()

    End Sub
    ''' <summary>
    ''' Sets up the title, toolbars and chart limits, then builds the business layer and creates the
    ''' chart, legs and Ebook forms, leaving the Ebook page visible. Any exception shows a fatal
    ''' error and closes the window.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'Setup title with version
            Dim sVersionString As String = System.Windows.Forms.Application.ProductVersion
            ' The last four characters of the product version are dropped, so a version whose
            ' final two parts are single digits is shown without them.
            Me.Text = " PASSAGE PLANNING GUIDE - Malacca & Singapore Straits - For ships of less than 15 metres draught v" & sVersionString.Substring(0, sVersionString.Length - 4)

            'Setup rendering control
            txPreview.Text = ""

            'Setup toolbars
            SetupToolbars()

            'Convert the left and right limits of the individual charts' bounds to decimal degrees
            For iRow As Integer = 0 To gdChartsLimits.GetUpperBound(0)
                ' The limits are converted in place, so this loop relies on running only once per
                ' form load.
                gdChartsLimits(iRow, 0) = clsMath.DMT_DD(gdChartsLimits(iRow, 0))
                gdChartsLimits(iRow, 1) = clsMath.DMT_DD(gdChartsLimits(iRow, 1))
            Next

            'Initialise business layer
            mobjBLMain = New clsMain
            ' GetWindowPosition is the counterpart of SaveWindowPosition in FormClosing.
            ' mobjBLMain has to exist before any toolbar click reaches SelectMenu.
            mobjBLMain.GetWindowPosition(Me)

            'Create chart window
            mobjFormChart = New frmChart
            ' The chart form is created eagerly and its flag set, so the map case in SelectMenu
            ' reuses this instance.
            mobjFormChart.SetParentForm(Me)
            mobjFormChart.TopLevel = False
            pnlDisplayArea.Controls.Add(mobjFormChart)
            mbIsChartDisplayed = True
            mobjFormChart.Show()

            'Create Legs form
            ShowLegsForm()

            'Set the voyage information on the top toolbar
            UpdateCurrentVoyage(gsCurrentSelectVoyageID)

            'Show Ebook window
            mobjFormEbook = New frmEbook
            ' The Ebook form is created last and shown after all others are hidden, so it is the
            ' page on screen, matching the default remembered menu.
            mobjFormEbook.SetParentForm(Me)
            mobjFormEbook.TopLevel = False
            pnlDisplayArea.Controls.Add(mobjFormEbook)
            HideAndUndockAllForms()
            mobjFormEbook.Dock = DockStyle.Fill
            mbIsEbookDisplayed = True
            mobjFormEbook.Show()

            'Initiate 
            If mobjBLMain.ComputedPCV <> 9257 Then
                ' When ComputedPCV differs from 9257, Pr runs behind a non-modal wait form; if
                ' GetVar still differs from 9257 afterwards, the window closes.
                Dim mobjFormWaitLoad As New frmWaitLoad
                mobjFormWaitLoad.Show()
                mobjBLMain.Pr()
                mobjFormWaitLoad.Close()
                mobjFormWaitLoad = Nothing
                If mobjBLMain.GetVar <> 9257 Then Me.Close()
            End If

            'Setup the help provider
            HelpProvider1.HelpNamespace = gsPath & "\PPMS.chm"
            ' F1 on the main window opens the help file at its table of contents.
            HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
            HelpProvider1.SetShowHelp(Me, True)

        Catch ex As Exception
            ' Any failure during load is treated as fatal and the window closes.
            MessageBox.Show("Fatal Error due to:" & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Forwards the clicked tool's key, which matches the Case labels in SelectMenu, only when
    ''' GetParam equals 9257; otherwise the click is ignored.
    ''' </summary>
    Private Sub tlbManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles tlbManager.ToolClick

        If mobjBLMain.GetParam = 9257 Then SelectMenu(e.Tool.Key.ToString)

    End Sub

End Class
