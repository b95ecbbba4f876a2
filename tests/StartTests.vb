Imports System.Reflection

''' <summary>
''' The start: frmMain shown as the program shows it (its Load builds the screens and runs the
''' licence check, whose unlock dialog is refused), the window position kept between starts, the About
''' box and the e-book screen. Each Load converts the charts' limits again and the close stores the window
''' position, so both are put back after each test.
''' </summary>
<TestFixture>
Public Class StartTests
    Inherits ProgramFixture

    Private Const APP_NAME As String = "SMSPPMSSettings"
    Private mdLimits As Double(,)
    Private msSettings As String(,)

    <SetUp>
    Public Sub KeepLimitsAndSettings()
        mdLimits = CType(gdChartsLimits.Clone(), Double(,))
        msSettings = GetAllSettings(APP_NAME, "Prefs")
        If msSettings IsNot Nothing Then DeleteSetting(APP_NAME)
    End Sub

    <TearDown>
    Public Sub RestoreLimitsAndSettings()
        gdChartsLimits = mdLimits
        If GetAllSettings(APP_NAME, "Prefs") IsNot Nothing Then DeleteSetting(APP_NAME)
        If msSettings Is Nothing Then Exit Sub
        For iRow As Integer = 0 To msSettings.GetUpperBound(0)
            SaveSetting(APP_NAME, "Prefs", msSettings(iRow, 0), msSettings(iRow, 1))
        Next
    End Sub

    ' A new frmMain shown; while the unlock dialog of its Load is up, oSeen runs, then the dialog is refused
    Private Sub StartProgram(ByVal oSeen As Action)
        mobjAnswerOther = Sub(oForm As Form)
                              If Not TypeOf oForm Is SMSLBL.frmInfo Then Exit Sub
                              oSeen()
                              CType(oForm.CancelButton, Button).PerformClick()
                          End Sub
        mobjMain = New frmMain
        mobjMain.Show()
    End Sub

    <Test>
    Public Sub Start_BuildsTheScreensAndCaptionThenClosesWhenTheUnlockIsRefused()
        Dim lstScreens As New List(Of String)
        Dim sFront As String = ""
        Dim sCaption As String = ""
        StartProgram(Sub()
                         For Each oScreen As Form In mobjMain.pnlDisplayArea.Controls.OfType(Of Form)()
                             lstScreens.Add(oScreen.Name)
                             If oScreen.Dock = DockStyle.Fill Then sFront &= oScreen.Name
                         Next
                         sCaption = mobjMain.tlbManager.Toolbars(0).Tools("lblCurrentVoyage").SharedProps.Caption
                     End Sub)

        CollectionAssert.AreEquivalent({"frmChart", "frmLegs", "frmEbook"}, lstScreens)
        Assert.AreEqual("frmEbook", sFront)
        StringAssert.StartsWith("Current Voyage: East-bound Reference Voyage", sCaption)
        CollectionAssert.IsEmpty(mlstShown)
        Assert.IsTrue(mobjMain.IsDisposed)
        Assert.IsFalse(Application.OpenForms.OfType(Of frmWaitLoad)().Any())
    End Sub

    <Test>
    Public Sub WindowPosition_TheNextStartOpensWhereTheLastWasClosed()
        Dim oLeft As New Rectangle(123, 87, 900, 650)
        Dim oRestored As Rectangle
        ' The user moves and sizes the window, then refuses the unlock
        StartProgram(Sub() mobjMain.Bounds = oLeft)
        StartProgram(Sub() oRestored = mobjMain.Bounds)
        Assert.AreEqual(oLeft, oRestored)
    End Sub

    <Test>
    Public Sub AboutBox_ClosesOnAClickOnItsButtonALabelOrItself()
        Dim oAbout As frmAbout = Nothing
        Dim oOnClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each oClick As Action In {Sub() oAbout.cmdOK.PerformClick(),
                                      Sub() oOnClick.Invoke(oAbout.lblCopyright, {EventArgs.Empty}),
                                      Sub() oOnClick.Invoke(oAbout, {EventArgs.Empty})}
            oAbout = New frmAbout
            oAbout.Show()
            oClick()
            Assert.IsTrue(oAbout.IsDisposed)
        Next
    End Sub

    <Test>
    Public Sub Ebook_ShowsItsDocumentReadOnly()
        StartScreens()
        ' As the E-book tool builds it
        Dim oEbook As New frmEbook
        oEbook.SetParentForm(mobjMain)
        oEbook.TopLevel = False
        mobjMain.pnlDisplayArea.Controls.Add(oEbook)
        oEbook.Dock = DockStyle.Fill
        oEbook.Show()

        StringAssert.StartsWith("PASSAGE PLANNING GUIDE", oEbook.rtbEbook.Text.Trim())
        StringAssert.Contains("Published by Northwind Marine Press Ltd", oEbook.rtbEbook.Text)
        Assert.IsTrue(oEbook.rtbEbook.ReadOnly)
    End Sub

End Class
