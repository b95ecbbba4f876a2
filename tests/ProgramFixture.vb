Imports System.IO
Imports System.Reflection

''' <summary>
''' Base of the fixtures that run the program: each test works on a fresh copy of the Data folder, the
''' message boxes the program shows are answered and their texts kept, and the screens are built as
''' frmMain_Load builds them. frmMain itself is never loaded, so the licence check never runs: its display
''' panel is shown in a plain window instead.
''' </summary>
<Apartment(ApartmentState.STA), SetCulture("en-US")>
Public MustInherit Class ProgramFixture

    Protected Const EAST_VOYAGE As String = "4c4f3dae-3d47-4cae-9a85-fdce0797cc36"
    Protected Const WEST_VOYAGE As String = "57b9dd38-59aa-4e7d-969e-26d229eb858f"
    Protected Const EAST_LEG3 As String = "b0f13da8-8db1-441b-a3ee-dc246c8befb1"

    Protected msDir As String
    ' The texts of the message boxes shown, in order
    Protected mlstShown As List(Of String)
    ' The answer to the message boxes still to come
    Protected mdrAnswer As DialogResult = DialogResult.OK
    ' Answers any other modal window (print dialog, frmWait ...) when set
    Protected mobjAnswerOther As Action(Of Form)
    Protected mobjMain As frmMain
    Protected mobjChart As frmChart

    Private mobjHost As Form
    Private Shared mbLimitsConverted As Boolean = False
    Private WithEvents mtmrAnswer As System.Windows.Forms.Timer

    <SetUp>
    Public Sub CopySeededDatabase()
        msDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(msDir, "Data"))
        For Each sFile As String In Directory.GetFiles(Path.Combine(TestContext.CurrentContext.TestDirectory, "Data"))
            File.Copy(sFile, Path.Combine(msDir, "Data", Path.GetFileName(sFile)))
        Next
        ' The paths as clsMain forms them
        gsPath = msDir
        gsDBPath = gsPath & "\Data\PassPlanMS#1.sdf"
        gsConnectionString = "Data Source=" + gsDBPath + ";Persist Security Info=True;SSCE:Database Password='" + gsString40 + "';"
        gsCurrentSelectVoyageID = EAST_VOYAGE
        gsCurrentSelectedLegID = ""
        gsCurrentSelectedMapObjectName = ""
        mlstShown = New List(Of String)
        mdrAnswer = DialogResult.OK
        mobjAnswerOther = Nothing
        mtmrAnswer = New System.Windows.Forms.Timer With {.Interval = 50}
        mtmrAnswer.Start()
    End Sub

    <TearDown>
    Public Sub CloseAndRemoveCopy()
        mtmrAnswer.Dispose()
        If mobjHost IsNot Nothing Then mobjHost.Dispose()
        If mobjMain IsNot Nothing Then mobjMain.Dispose()
        mobjHost = Nothing : mobjMain = Nothing : mobjChart = Nothing
        Directory.Delete(msDir, True)
    End Sub

    ' Mono's message box keeps its text in msgbox_text
    Private Sub mtmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtmrAnswer.Tick
        For Each oForm As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form))
            If oForm.Modal Then
                Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If oText IsNot Nothing Then
                    mlstShown.Add(CStr(oText.GetValue(oForm)))
                    oForm.DialogResult = mdrAnswer
                ElseIf mobjAnswerOther IsNot Nothing Then
                    mobjAnswerOther(oForm)
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' As frmMain_Load: the charts' limits to decimal degrees (once a run, as once a start), the chart
    ''' screen, the legs screen and the current voyage's caption.
    ''' </summary>
    Protected Sub StartScreens()
        If Not mbLimitsConverted Then
            For iRow As Integer = 0 To gdChartsLimits.GetUpperBound(0)
                gdChartsLimits(iRow, 0) = clsMath.DMT_DD(gdChartsLimits(iRow, 0))
                gdChartsLimits(iRow, 1) = clsMath.DMT_DD(gdChartsLimits(iRow, 1))
            Next
            mbLimitsConverted = True
        End If
        mobjMain = New frmMain
        mobjHost = New Form With {.Size = New Size(1020, 720)}
        mobjMain.pnlDisplayArea.Dock = DockStyle.Fill
        mobjHost.Controls.Add(mobjMain.pnlDisplayArea)
        mobjHost.Show()

        mobjChart = New frmChart
        mobjChart.SetParentForm(mobjMain)
        mobjChart.TopLevel = False
        mobjMain.pnlDisplayArea.Controls.Add(mobjChart)
        mobjChart.Show()
        GetType(frmMain).GetField("mobjFormChart", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(mobjMain, mobjChart)

        mobjMain.ShowLegsForm()
        mobjMain.UpdateCurrentVoyage(gsCurrentSelectVoyageID)
        Application.DoEvents()
    End Sub

    ' Lets the program's events run until the condition holds
    Protected Sub WaitUntil(ByVal bDone As Func(Of Boolean), Optional ByVal iSeconds As Integer = 10)
        Dim dEnd As Date = Now.AddSeconds(iSeconds)
        Do Until bDone() OrElse Now > dEnd
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

End Class
