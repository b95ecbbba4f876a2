Imports System.Data.SqlServerCe
Imports System.IO

''' <summary>
''' The Voyage screen (frmVoyage), built as frmMain.SelectMenu("btnVoyage") builds it and
''' driven by its controls. After each job the toolbar caption and the legs grid follow the current
''' voyage. The Open and Save dialogs are answered as a user does, with a file in the test's folder.
''' </summary>
<TestFixture>
Public Class VoyageTests
    Inherits ProgramFixture

    ''' <summary>
    ''' The Voyage screen under test, built afresh by OpenVoyageScreen in each test; every helper
    ''' below drives this instance.
    ''' </summary>
    Private mobjVoyage As frmVoyage
    ' The file name the last file dialog offered
    Private msOfferedFile As String

#Region "Jobs"

    <Test>
    Public Sub Select_MakesTheVoyageCurrent()
        OpenVoyageScreen()
        ' The fixture's SetUp makes the East reference current, so the screen opens with it
        ' chosen.
        Assert.AreEqual("East: Reference - voy.REF-E on 15 Jan 2008", mobjVoyage.cboSelectExisting.Text)
        ' The lists hold DataRowView items, so the voyage is found by its ID column, not by its
        ' text.
        Choose(mobjVoyage.cboSelectExisting, IndexOf(mobjVoyage.cboSelectExisting, WEST_VOYAGE))
        mobjVoyage.cmdVoyageSelect.PerformClick()

        Assert.AreEqual(WEST_VOYAGE, gsCurrentSelectVoyageID)
        ' Single() also proves that exactly one message box came up; the fixture's timer kept its
        ' text and answered it with OK.
        Assert.AreEqual("The voyage 'West: Reference - voy.REF-W on 15 Jan 2008' has been selected." & vbCrLf & _
            "Click on the Voyage Legs icon to view/edit your passage plan.", mlstShown.Single())
        Assert.AreEqual("West", mobjVoyage.txtDirection.Text)
        ' The caption ends in five spaces and a tab, so the whole string is compared, padding
        ' included.
        Assert.AreEqual("Current Voyage: West-bound Reference Voyage Jan 08     " & vbTab, Caption())
        ' The grid's row order must match the legs ordered by Number in the database.
        CollectionAssert.AreEqual(LegIDs(WEST_VOYAGE), GridLegIDs())
    End Sub

    <Test>
    Public Sub CreateFromReference_CopiesItsLegsAndPOIs()
        OpenVoyageScreen()
        CreateFromReference("West")

        ' The new voyage's ID is only reachable through the global that Create sets.
        Dim sNew As String = gsCurrentSelectVoyageID
        Assert.AreNotEqual(WEST_VOYAGE, sNew)
        StringAssert.StartsWith("The West-bound Reference voyage has been duplicated successfully.", mlstShown.Last())
        Assert.AreEqual(LegIDs(WEST_VOYAGE).Count, LegIDs(sNew).Count)
        Assert.AreEqual(POICount(WEST_VOYAGE), POICount(sNew))
        CollectionAssert.AreEqual(LegIDs(sNew), GridLegIDs())
        ' The caption writes today as "d MMM yy" and the list writes it as "dd MMM yyyy", so both
        ' expectations are built from Today and hold on any day.
        Assert.AreEqual("Current Voyage: West-bound Voyage (Copy of reference voy. (West)) for Enter your vessel name here... on " & _
            Format(Today, "d MMM yy") & "     " & vbTab, Caption())
        Assert.AreEqual("West: Enter your vessel name here... - voy.Copy of reference voy. (West) on " & Format(Today, "dd MMM yyyy"), _
            mobjVoyage.cboSelectExisting.Text)
    End Sub

    <Test>
    Public Sub Import_AddsTheVoyageOfTheFile()
        OpenVoyageScreen()
        Dim sCopy As String = ""
        ' The copy is exported and then deleted, so the import that follows adds a voyage whose ID
        ' is no longer in the database.
        Dim sFile As String = ExportedAndDeletedCopy(sCopy)
        Import(sFile)

        ' The imported voyage keeps the ID it had in the file and becomes current.
        Assert.AreEqual(sCopy, gsCurrentSelectVoyageID)
        StringAssert.StartsWith("Your voyage has been imported successfully.", mlstShown.Last())
        Assert.AreEqual(LegIDs(EAST_VOYAGE).Count, LegIDs(sCopy).Count)
        Assert.AreEqual(POICount(EAST_VOYAGE), POICount(sCopy))
        CollectionAssert.AreEqual(LegIDs(sCopy), GridLegIDs())
        StringAssert.StartsWith("Current Voyage: East-bound Voyage (Copy of reference voy. (East))", Caption())
    End Sub

    <Test>
    Public Sub Export_WritesTheVoyageWithItsLegsAndPOIs()
        OpenVoyageScreen()
        ' The file goes in the test's folder, which TearDown deletes.
        Dim sFile As String = Path.Combine(msDir, "west.dat")
        Export(sFile, WEST_VOYAGE)

        ' msOfferedFile holds the name that the Save dialog offered before AnswerFileDialog typed
        ' the path over it.
        Assert.AreEqual("West) Reference - voy.REF-W on 15 Jan 2008.dat", msOfferedFile)
        StringAssert.StartsWith("Your voyage has been exported successfully.", mlstShown.Last())
        Dim dsRead As New DataSet
        ' The export is an XML DataSet with its schema inside a Deflate stream, so it is read back
        ' through the same two layers.
        Using fs As New FileStream(sFile, FileMode.Open), df As New Compression.DeflateStream(fs, Compression.CompressionMode.Decompress)
            dsRead.ReadXml(df, XmlReadMode.ReadSchema)
        End Using
        Assert.AreEqual(WEST_VOYAGE, dsRead.Tables("SelectedVoyage").Rows.Cast(Of DataRow).Single()("ID").ToString())
        Assert.AreEqual(LegIDs(WEST_VOYAGE).Count, dsRead.Tables("SelectedLegs").Rows.Count)
        Assert.AreEqual(POICount(WEST_VOYAGE), dsRead.Tables("SelectedPOI").Rows.Count)
    End Sub

    <Test>
    Public Sub Delete_RemovesTheVoyageAndSelectsTheEastReference()
        OpenVoyageScreen()
        CreateFromReference("West")
        Dim sCopy As String = gsCurrentSelectVoyageID
        Delete(sCopy)

        Assert.AreEqual(EAST_VOYAGE, gsCurrentSelectVoyageID)
        StringAssert.StartsWith("The voyage 'West: Enter your vessel name here...", mlstShown.Last())
        Assert.AreEqual(0, Query("SELECT ID FROM tbl_VOYAGES WHERE ID = @ID", sCopy).Rows.Count)
        Assert.AreEqual(0, LegIDs(sCopy).Count)
        ' The remaining POIs add up to exactly those of the two references, so the deleted copy's
        ' POIs went with it.
        Assert.AreEqual(POICount(EAST_VOYAGE) + POICount(WEST_VOYAGE), Query("SELECT ID FROM tbl_POI").Rows.Count)
        ' FindIndex gives -1 when no row of the delete list has the copy's ID.
        Assert.AreEqual(-1, IndexOf(mobjVoyage.cboDeleteExisting, sCopy))
        Assert.AreEqual("Current Voyage: East-bound Reference Voyage Jan 08     " & vbTab, Caption())
        CollectionAssert.AreEqual(LegIDs(EAST_VOYAGE), GridLegIDs())
    End Sub

    <Test>
    Public Sub EditDetails_SavesThemAndRewritesEveryLegDraught()
        OpenVoyageScreen()
        CreateFromReference("East")
        Dim sCopy As String = gsCurrentSelectVoyageID
        mobjVoyage.txtVesselName.Text = "Sea Star"
        mobjVoyage.txtVoyageNumber.Text = "042"
        mobjVoyage.txtVesselDraught.Text = "10.5"
        ' The warning is expected as soon as the draught text changes, before anything is
        ' confirmed.
        Assert.IsTrue(mobjVoyage.lblVoyageDraughtWarning.Visible)
        ' The end date follows a start date set after it
        mobjVoyage.udatStartVoyage.Value = New Date(2031, 3, 4)
        Assert.AreEqual(New Date(2031, 3, 4), mobjVoyage.udatEndVoyage.Value)
        ' Confirm writes the start date of 4 Mar 2031 and the end date that followed it.
        mobjVoyage.cmdVoyageConfirm.PerformClick()

        Assert.AreEqual("The voyage details have been updated.", mlstShown.Last())
        Dim dtrVoyage As DataRow = Query("SELECT * FROM tbl_VOYAGES WHERE ID = @ID", sCopy).Rows(0)
        ' The draught is compared as the text "10.5", as it is stored.
        Assert.AreEqual({"Sea Star", "042", "10.5"}, {dtrVoyage("VesselName"), dtrVoyage("VoyageNumber"), dtrVoyage("VesselDraught")})
        Assert.AreEqual({New Date(2031, 3, 4), New Date(2031, 3, 4)}, {dtrVoyage("VoyageStartDate"), dtrVoyage("VoyageEndDate")})
        ' Every leg row of the voyage must now hold the voyage's draught.
        Assert.That(Query("SELECT Draught FROM tbl_LEGS WHERE VoyageID = @ID", sCopy).Rows.Cast(Of DataRow).Select(Function(r) r("Draught")), Has.All.EqualTo("10.5"))
        ' The legs grid shows the new draught too, checked row by row through its index.
        Assert.That(Enumerable.Range(0, mobjMain.mobjFormLegs.ugdLegs.Rows.Count).Select(Function(i) mobjMain.mobjFormLegs.ugdLegs.Rows(i).Cells("Draught").Text), Has.All.EqualTo("10.5"))
        Assert.AreEqual("Current Voyage: East-bound Voyage (042) for Sea Star on 4 Mar 31     " & vbTab, Caption())
        Assert.AreEqual("East: Sea Star - voy.042 on 04 Mar 2031", mobjVoyage.cboSelectExisting.Text)
    End Sub

#End Region

#Region "Rules"

    <Test>
    Public Sub ReferenceVoyages_AreReadOnlyAndCannotBeDeleted()
        OpenVoyageScreen()
        ' The East reference is current when the screen opens, so its detail fields are the ones
        ' expected to be read-only.
        Assert.IsTrue(mobjVoyage.txtVesselName.ReadOnly AndAlso mobjVoyage.txtVoyageNumber.ReadOnly AndAlso mobjVoyage.txtVesselDraught.ReadOnly)
        Assert.IsTrue(mobjVoyage.udatStartVoyage.ReadOnly AndAlso mobjVoyage.udatEndVoyage.ReadOnly)
        ' Delete answers Yes to the confirmation, yet the refusal message is still expected, and
        ' the voyage and the current selection stay unchanged.
        Delete(WEST_VOYAGE)

        Assert.AreEqual("You cannot delete the reference East-bound or West-bound voyage.", mlstShown.Last())
        Assert.AreEqual(1, Query("SELECT ID FROM tbl_VOYAGES WHERE ID = @ID", WEST_VOYAGE).Rows.Count)
        Assert.AreEqual(EAST_VOYAGE, gsCurrentSelectVoyageID)
    End Sub

    <Test>
    Public Sub EditDetails_EmptyFieldsAreFlaggedAndNothingIsSaved()
        OpenVoyageScreen()
        CreateFromReference("East")
        Dim iShown As Integer = mlstShown.Count
        ' A name of a single space is flagged just as an empty one is.
        EditDetails(" ", "", "")

        Assert.AreEqual("Enter a vessel name", mobjVoyage.errProvVoyage.GetError(mobjVoyage.txtVesselName))
        Assert.AreEqual("Enter a voyage number", mobjVoyage.errProvVoyage.GetError(mobjVoyage.txtVoyageNumber))
        Assert.AreEqual("Enter the voyage mean draught", mobjVoyage.errProvVoyage.GetError(mobjVoyage.txtVesselDraught))
        ' The count of message boxes is unchanged, so validation fails without showing one.
        Assert.AreEqual(iShown, mlstShown.Count)
        Assert.AreEqual("Enter your vessel name here...", Query("SELECT VesselName FROM tbl_VOYAGES WHERE ID = @ID", gsCurrentSelectVoyageID).Rows(0)(0))
    End Sub

    <Test>
    Public Sub Duplicate_OfAUserVoyage_KeepsTheVesselAndNumbersTheCopyIn32Characters()
        OpenVoyageScreen()
        CreateFromReference("East")
        Dim sFirst As String = gsCurrentSelectVoyageID
        ' The number is 25 characters long. "Copy of voy. " takes 13, so only its first 19
        ' characters, "2031-ABCDEFGHIJKLMN", fit within 32.
        EditDetails("Sea Star", "2031-ABCDEFGHIJKLMNOPQRSTU", "12.0")
        Duplicate(sFirst)

        Assert.AreNotEqual(sFirst, gsCurrentSelectVoyageID)
        StringAssert.StartsWith("The selected voyage has been duplicated successfully.", mlstShown.Last())
        Assert.AreEqual(POICount(sFirst), POICount(gsCurrentSelectVoyageID))
        Assert.AreEqual("Sea Star", mobjVoyage.txtVesselName.Text)
        Assert.AreEqual("Copy of voy. 2031-ABCDEFGHIJKLMN", mobjVoyage.txtVoyageNumber.Text)
    End Sub

    <Test>
    Public Sub Import_TheSameFileTwice_TheSecondIsRefused()
        OpenVoyageScreen()
        Dim sCopy As String = ""
        Dim sFile As String = ExportedAndDeletedCopy(sCopy)
        Import(sFile)
        ' The leg count after the first import is the baseline for checking that the second adds
        ' none.
        Dim iLegs As Integer = Query("SELECT ID FROM tbl_LEGS").Rows.Count
        Import(sFile)

        ' The last two messages are the refusal and then the general failure, in that order.
        CollectionAssert.AreEqual({"The voyage is already in the database.", "Unable to import the file '" & sFile & "'."}, mlstShown.Skip(mlstShown.Count - 2))
        Assert.AreEqual(iLegs, Query("SELECT ID FROM tbl_LEGS").Rows.Count)
        Assert.AreEqual(1, Query("SELECT ID FROM tbl_VOYAGES WHERE ID = @ID", sCopy).Rows.Count)
    End Sub

    <Test>
    Public Sub Import_AFileWhoseLegsAreInTheDatabase_LeavesNoPartOfItsVoyage()
        OpenVoyageScreen()
        CreateFromReference("East")
        Dim sFile As String = Path.Combine(msDir, "copy.dat")
        Export(sFile, gsCurrentSelectVoyageID)
        ' The file given another voyage ID: its legs and POIs still clash with the copy's
        Dim dsFile As New DataSet, sOther As String = Guid.NewGuid().ToString()
        Using fs As New FileStream(sFile, FileMode.Open), df As New Compression.DeflateStream(fs, Compression.CompressionMode.Decompress)
            dsFile.ReadXml(df, XmlReadMode.ReadSchema)
        End Using
        ' The ID column is typed as a Guid in the file's schema, so a Guid is stored, not the
        ' string.
        dsFile.Tables("SelectedVoyage").Rows(0)("ID") = New Guid(sOther)
        Using fs As New FileStream(sFile, FileMode.Create), df As New Compression.DeflateStream(fs, Compression.CompressionMode.Compress)
            dsFile.WriteXml(df, XmlWriteMode.WriteSchema)
        End Using
        Import(sFile)

        ' The specific error comes second to last, just before the general "Unable to import"
        ' message.
        StringAssert.StartsWith("Error adding voyage data for ID: " & sOther, mlstShown(mlstShown.Count - 2))
        Assert.AreEqual("Unable to import the file '" & sFile & "'.", mlstShown.Last())
        ' No voyage row with the new ID is left in the database.
        Assert.AreEqual(0, Query("SELECT ID FROM tbl_VOYAGES WHERE ID = @ID", sOther).Rows.Count)
    End Sub

    <Test>
    Public Sub Export_AVoyageWithoutLegs_IsRefused()
        Dim sEmpty As String = Guid.NewGuid().ToString()
        ' The voyage is inserted before the screen opens, so its lists already include it. Query
        ' serves for this INSERT as well as for selects.
        Query("INSERT INTO tbl_VOYAGES (ID, Direction, VesselName, VoyageNumber) VALUES (@ID, 'East', 'Empty', '1')", sEmpty)
        OpenVoyageScreen()
        Dim sFile As String = Path.Combine(msDir, "empty.dat")
        Export(sFile, sEmpty)

        StringAssert.StartsWith("The selected voyage doesn't contain any leg information. It cannot be exported.", mlstShown(mlstShown.Count - 2))
        Assert.AreEqual("Unable to export the file '" & sFile & "'.", mlstShown.Last())
        ' The refusal comes before any file is written.
        Assert.IsFalse(File.Exists(sFile))
    End Sub

#End Region

#Region "Helpers"

    ' As frmMain.SelectMenu("btnVoyage"), once the screens are up
    Private Sub OpenVoyageScreen()
        ' StartScreens sets up mobjMain and its display panel, which the screen is added to below.
        StartScreens()
        mobjVoyage = New frmVoyage
        mobjVoyage.SetParentForm(mobjMain)
        ' A form must stop being top-level before it can be added to a panel's controls.
        mobjVoyage.TopLevel = False
        mobjMain.pnlDisplayArea.Controls.Add(mobjVoyage)
        mobjVoyage.Show()
        ' Lets Load and the events queued by Show run before the test touches the controls.
        Application.DoEvents()
    End Sub

    ' As a user picks a voyage: the list opened, the voyage chosen, the list closed
    Private Sub Choose(ByVal objCombo As ComboBox, ByVal iIndex As Integer)
        ' The list is opened, set and closed as a user would, so code that reacts to the list
        ' closing sees the new index.
        objCombo.DroppedDown = True
        objCombo.SelectedIndex = iIndex
        objCombo.DroppedDown = False
    End Sub

    Private Function IndexOf(ByVal objCombo As ComboBox, ByVal sVoyageID As String) As Integer
        ' Gives -1 when no item has that ID. Choose then sets SelectedIndex to -1, which clears
        ' the selection.
        Return objCombo.Items.Cast(Of DataRowView).ToList().FindIndex(Function(r) r("ID").ToString() = sVoyageID)
    End Function

    Private Sub CreateFromReference(ByVal sDirection As String)
        ' The Create group is expanded first, as a user must do before using its controls.
        mobjVoyage.ugrpCreateVoyage.Expanded = True
        ' The direction list holds the plain strings "East" and "West", so a plain IndexOf finds
        ' them.
        Choose(mobjVoyage.cboDefaultDirection, mobjVoyage.cboDefaultDirection.Items.IndexOf(sDirection))
        mobjVoyage.cmdVoyageCreate.PerformClick()
    End Sub

    Private Sub Duplicate(ByVal sVoyageID As String)
        mobjVoyage.ugrpCreateVoyage.Expanded = True
        ' With the Existing option checked, Create duplicates the voyage chosen in
        ' cboExistingVoyage.
        mobjVoyage.optExisting.Checked = True
        Choose(mobjVoyage.cboExistingVoyage, IndexOf(mobjVoyage.cboExistingVoyage, sVoyageID))
        mobjVoyage.cmdVoyageCreate.PerformClick()
    End Sub

    Private Sub EditDetails(ByVal sName As String, ByVal sNumber As String, ByVal sDraught As String)
        mobjVoyage.txtVesselName.Text = sName
        mobjVoyage.txtVoyageNumber.Text = sNumber
        mobjVoyage.txtVesselDraught.Text = sDraught
        mobjVoyage.cmdVoyageConfirm.PerformClick()
    End Sub

    Private Sub Delete(ByVal sVoyageID As String)
        ' The Yes answer stays for every later message box in the test; SetUp puts it back to OK
        ' for the next test.
        mdrAnswer = DialogResult.Yes
        Choose(mobjVoyage.cboDeleteExisting, IndexOf(mobjVoyage.cboDeleteExisting, sVoyageID))
        mobjVoyage.cmdVoyageDelete.PerformClick()
    End Sub

    ' The next Open or Save dialog is answered as a user does: the file's path typed over the name
    ' it offers, then its Open or Save button
    Private Sub AnswerFileDialog(ByVal sFile As String)
        mobjAnswerOther = Sub(oForm As Form)
                              ' A breadth-first walk: the list grows while it is read by index, so
                              ' nested controls at every depth end up in it.
                              Dim lstControls As New List(Of Control)(oForm.Controls.Cast(Of Control))
                              Dim iNext As Integer = 0
                              Do While iNext < lstControls.Count
                                  lstControls.AddRange(lstControls(iNext).Controls.Cast(Of Control)) : iNext += 1
                              Loop
                              ' The exact type check excludes ComboBox subclasses. Single throws
                              ' unless exactly one editable plain combo, the file name box, is
                              ' found.
                              Dim objName As ComboBox = lstControls.OfType(Of ComboBox).Single(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                              msOfferedFile = objName.Text
                              objName.Text = sFile
                              ' A missing file to open is given up, as its message would hold the test
                              Dim objButton As Button = lstControls.OfType(Of Button).Single(Function(c) c.Text = "Open" OrElse c.Text = "Save")
                              ' The Open dialog is cancelled when the file does not exist.
                              If objButton.Text = "Open" AndAlso Not File.Exists(sFile) Then objButton = lstControls.OfType(Of Button).Single(Function(c) c.Text = "Cancel")
                              ' Cleared before the click, so this handler answers one dialog only
                              ' and any later modal window is left to the message box branch.
                              mobjAnswerOther = Nothing
                              objButton.PerformClick()
                          End Sub
    End Sub

    Private Sub Import(ByVal sFile As String)
        ' The answer is set up before the click, because the dialog is modal and is answered by
        ' the fixture's timer while PerformClick waits.
        AnswerFileDialog(sFile)
        ' Chosen afresh: after a voyage is made, Create waits for another choice
        mobjVoyage.ugrpCreateVoyage.Expanded = True
        mobjVoyage.optDefault.Checked = True
        mobjVoyage.optImport.Checked = True
        mobjVoyage.cmdVoyageCreate.PerformClick()
    End Sub

    Private Sub Export(ByVal sFile As String, ByVal sVoyageID As String)
        Choose(mobjVoyage.cboExportExisting, IndexOf(mobjVoyage.cboExportExisting, sVoyageID))
        ' The voyage is chosen first. The Save dialog only opens on the Export click, which the
        ' timer then answers.
        AnswerFileDialog(sFile)
        mobjVoyage.cmdVoyageExport.PerformClick()
    End Sub

    ' A copy of the East reference, written to a file and then deleted
    Private Function ExportedAndDeletedCopy(ByRef sCopy As String) As String
        ' Create makes the copy current, so its ID is read from the global straight after.
        CreateFromReference("East")
        sCopy = gsCurrentSelectVoyageID
        Dim sFile As String = Path.Combine(msDir, "copy.dat")
        Export(sFile, sCopy)
        ' Delete's Yes answer takes the copy out, so only the exported file is left of it.
        Delete(sCopy)
        Return sFile
    End Function

    Private Function Caption() As String
        ' The same toolbar label that the Select and Delete tests expect to follow the current
        ' voyage.
        Return mobjMain.tlbManager.Toolbars(0).Tools("lblCurrentVoyage").SharedProps.Caption
    End Function

    Private Function GridLegIDs() As List(Of String)
        Dim objRows = mobjMain.mobjFormLegs.ugdLegs.Rows
        ' The grid's rows are read by index, and each ID cell is turned to text to match LegIDs.
        Return Enumerable.Range(0, objRows.Count).Select(Function(i) objRows(i).Cells("ID").Value.ToString()).ToList()
    End Function

    Private Function LegIDs(ByVal sVoyageID As String) As List(Of String)
        ' Ordered by Number, so the result compares in order with GridLegIDs.
        Return Query("SELECT ID FROM tbl_LEGS WHERE VoyageID = @ID ORDER BY Number", sVoyageID).Rows.Cast(Of DataRow).Select(Function(r) r("ID").ToString()).ToList()
    End Function

    Private Function POICount(ByVal sVoyageID As String) As Integer
        ' POIs belong to legs, so a voyage's POIs are counted through its legs.
        Return Query("SELECT ID FROM tbl_POI WHERE LegID IN (SELECT ID FROM tbl_LEGS WHERE VoyageID = @ID)", sVoyageID).Rows.Count
    End Function

    ' Through the database stand-in, on this test's copy
    Private Function Query(ByVal sSQL As String, Optional ByVal sID As String = "") As DataTable
        ' Each call opens its own connection on the test's copy of the database.
        Dim sqlConn As New SqlCeConnection With {.ConnectionString = gsConnectionString}
        Dim sqlComm As New SqlCeCommand With {.CommandText = sSQL, .Connection = sqlConn}
        ' @ID is always added, even when the SQL does not use it, so one helper serves every
        ' query.
        sqlComm.Parameters.AddWithValue("@ID", sID)
        Dim sqlAdapt As New SqlCeDataAdapter With {.SelectCommand = sqlComm}
        Dim dsResult As New DataSet
        ' Fill opens and closes the connection itself. A statement that returns no rows, such as
        ' an INSERT, creates no "Result" table.
        sqlAdapt.Fill(dsResult, "Result")
        sqlConn.Dispose()
        ' An empty table is returned when Fill made no "Result" table, so callers can read
        ' Rows.Count either way.
        Return If(dsResult.Tables("Result"), New DataTable)
    End Function

#End Region

End Class
