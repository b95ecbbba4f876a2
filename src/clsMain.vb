' Runs a product-unlock check and keeps the main window's placement between runs. Pr fills a
' clsSMS_Pro object with key parts, R values, a product code and settings, then calls its PCk
' check. Depending on the returned code, Pr either records that code directly or opens frmInfo and
' takes its dVal. Either way the outcome lands in mdRes, which all three read-only properties
' return. The constructor builds the application path, database path and connection string into
' shared variables, and the two window methods read and write the same four registry values.
Imports System.Windows.Forms.Application

Public Class clsMain

    'Passplan Malacca/Singapore

    Friend ReadOnly Property ComputedPCV() As Double
        Get
            Return mdRes
        End Get
    End Property

    ''' <summary>
    ''' GetVar and GetParam return the same mdRes field as ComputedPCV, so all three give 0 until Pr
    ''' has stored a result.
    ''' </summary>
    Friend ReadOnly Property GetVar() As Double
        Get
            Return mdRes
        End Get
    End Property

    Friend ReadOnly Property GetParam() As Double
        Get
            GetParam = mdRes
        End Get
    End Property

    ''' <summary>
    ''' Assembles three key strings and five R values, hands them with the product code to
    ''' clsSMS_Pro, and leaves the outcome in mdRes.
    ''' </summary>
    Friend Sub Pr()
        Dim lKey1 As String
        Dim lKey2 As String
        Dim lKey3 As String
        Dim lR1 As String
        Dim lR2 As String
        Dim lR3 As String
        Dim lR4 As String
        Dim lR5 As String
        Dim lRes As Long
        Dim lReg As SMSLBL.clsSMS_Pro
        Dim s_Error_Message As String
        Dim oForm As SMSLBL.frmInfo

        Dim g3 As String = "O"
        Dim g1 As Short = 85
        ' msString42 is already set by its field initializer when this runs; g2 is also handed to
        ' the form later as sGarbColl.
        Dim g2 = String.Concat("<KEY2-PART1>", msString42)
        s_Error_Message = ""
        lReg = New SMSLBL.clsSMS_Pro

        lKey1 = "<KEY1-PART1>" & g3 & "<KEY1-PART2>"
        lKey2 = g2
        ' Chr(g1) turns the Short into one character before it is spliced between the two key
        ' parts, the same way g3 is spliced into lKey1.
        lKey3 = "<KEY3-PART1>" & Chr(g1) & "<KEY3-PART2>"

        lR1 = "<R1>"
        lR2 = "<R2>"
        lR3 = "<R3>"
        lR4 = "<R4>"
        lR5 = "<R5>"

        lReg.Key1 = lKey1
        lReg.Key2 = lKey2
        lReg.Key3 = lKey3
        lReg.R1 = lR1
        lReg.R2 = lR2
        lReg.R3 = lR3
        lReg.R4 = lR4
        lReg.R5 = lR5
        lReg.Product = "PPM2"
        lReg.TMaxDays = 0
        lReg.StartLetterVirtualProductCode = ""

        Dim sCursor As System.Windows.Forms.Cursor
        ' The previous cursor is kept so it can be restored after each PCk call, including the
        ' retry in the 9256 branch.
        sCursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' s_Error_Message is passed to PCk and is the text later shown in the 9259 message boxes.
        lRes = lReg.PCk(s_Error_Message)
        System.Windows.Forms.Cursor.Current = sCursor

        ' 9257 and 9259 end the method here, and 9256 triggers exactly one retry. Any other code
        ' falls through to the frmInfo dialog below, and so does a retry that returns neither 9257
        ' nor 9259.
        Select Case lRes
            Case 9257
                mdRes = 9257
                Exit Sub
            Case 9256
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                lRes = lReg.PCk(s_Error_Message)
                System.Windows.Forms.Cursor.Current = sCursor
                If lRes = 9257 Then
                    mdRes = 9257
                    Exit Sub
                ElseIf lRes = 9259 Then
                    MsgBox(s_Error_Message, MsgBoxStyle.Critical, "Error")
                    mdRes = 9259
                    Exit Sub
                End If
            Case 9259
                MsgBox(s_Error_Message, MsgBoxStyle.Critical, " Error")
                mdRes = 9259
                Exit Sub
        End Select

        ' The dialog receives the same clsSMS_Pro instance and its serial number, and ShowDialog
        ' blocks until the dialog closes.
        oForm = New SMSLBL.frmInfo
        oForm.StartLetterVirtualProductCode = ""
        oForm.SlotNr = 0
        oForm.sWebServiceAddressForTest = "http://webservices.publisher.example/unlockservice/test.htm"
        oForm.sProduct = lReg.Product
        oForm.sSN = lReg.GetSerialNumber
        oForm.sGarbColl = g2
        oForm.objBL = lReg
        oForm.sWhat = "e-book"
        oForm.sBoxCodeForXUnlock = "This e-book needs to be unlocked." & vbCrLf & "The code on the installation instructions insert allows to unlock the e-book on one computer (including one backup)."
        oForm.sBoxCodeIsWhere = "Your CD code is on the installation instructions insert."
        oForm.sPhoneFaxButtons = "Phone/Fax"
        oForm.sPhoneFax = "You can contact the publisher by phone +44 (0)1000 000 000 or fax +44 (0)1000 000 001. Unlock codes are issued during the UK business days from 0900 to 1700 GMT."
        oForm.VistaText = "Due to Windows Vista security restrictions, it is recommended to run the program with administrative rights when you use it for the first time." & vbCrLf & _
            "If you have not done so already, close this program and restart it using the following method:" & vbCrLf & _
            "Right-click on the program icon and select 'Run As Administrator'. Use the program for some time while running with administrative rights." & vbCrLf & _
            "Failure to do this could force you to re-enter the unlock code each time the program is run. It may also generate errors while running in normal user mode."
        oForm.ShowDialog()
        ' Whatever dVal holds when the dialog closes becomes the stored result.
        mdRes = oForm.dVal
    End Sub

#Region " Windows Constructor "

    ''' <summary>
    ''' Result shared by Pr and the three properties; it starts at 0 before Pr runs.
    ''' </summary>
    Dim mdRes As Double = 0

    ''' <summary>
    ''' Underscores and equals signs are stripped from the literal when the field is initialized.
    ''' </summary>
    Private msString42 As String = "<KEY2-PART2>".Replace("_", "").Replace("=", "")

    Private msString41 As String = "<DB-PASSWORD-PART2>';".Replace("_", "").Replace("=", "")

    'this is called whenever the application should be initialized
    Friend Sub New()
        ' Field initializers run right after MyBase.New, so msString41 is already stripped when
        ' the connection string is built below.
        MyBase.New()
        gsPath = Application.StartupPath
        gsDBPath = gsPath & "\Data\PassPlanMS#1.sdf"
        ' The database file is expected in a Data folder beside the executable, and the password
        ' is joined from a literal, gsString40 and msString41.
        gsConnectionString = "Data Source=" + gsDBPath + ";Persist Security Info=True;SSCE:Database Password='<DB-PASSWORD-PART1>" + gsString40 + msString41
    End Sub

#End Region

    Friend Sub GetWindowPosition(ByRef objMainForm As frmMain)
        Dim lLeft As Integer
        Dim lTop As Integer
        Dim lWidth As Integer
        Dim lHeight As Integer
        Dim lDefLeft As Integer
        Dim lDefTop As Integer

        ' Any failure, such as a stored value that CInt cannot parse, is swallowed and leaves the
        ' form's existing placement.
        Try
            If objMainForm Is Nothing Then Exit Sub
            ' Sizes of 1020 by 720 apply when no size has been saved yet.
            lWidth = CInt(GetSetting("SMSPPMSSettings", "Prefs", "MainW", "1020"))
            lHeight = CInt(GetSetting("SMSPPMSSettings", "Prefs", "MainH", "720"))

            'center default
            lDefLeft = CInt((Screen.PrimaryScreen.WorkingArea.Width - lWidth) / 2)
            ' With a 1920-wide working area, (1920-1020)/2 gives 450; a working area narrower than
            ' the window gives a negative value, which is clamped to 0 below.
            lDefTop = CInt((Screen.PrimaryScreen.WorkingArea.Height - lHeight) / 2)
            If lDefLeft < 0 Then lDefLeft = 0
            If lDefTop < 0 Then lDefTop = 0

            ' Saved X and Y take precedence, so the centered defaults apply only when those keys
            ' are absent.
            lLeft = CInt(GetSetting("SMSPPMSSettings", "Prefs", "MainX", CStr(lDefLeft)))
            lTop = CInt(GetSetting("SMSPPMSSettings", "Prefs", "MainY", CStr(lDefTop)))

            objMainForm.Location = New System.Drawing.Point(lLeft, lTop)
            objMainForm.Size = New System.Drawing.Size(lWidth, lHeight)
        Catch
        End Try
    End Sub 'GetWindowPosition

    Friend Sub SaveWindowPosition(ByVal objMainForm As frmMain)
        Dim lLeft As Integer
        Dim lTop As Integer
        Dim lWidth As Integer
        Dim lHeight As Integer
        Try
            If objMainForm Is Nothing Then Exit Sub
            ' Minimized and maximized states are skipped so that only a normal window's bounds are
            ' stored for GetWindowPosition to restore.
            If objMainForm.WindowState = FormWindowState.Minimized OrElse _
               objMainForm.WindowState = FormWindowState.Maximized Then
                Exit Sub
            End If
            lLeft = objMainForm.Location.X
            lTop = objMainForm.Location.Y
            lWidth = objMainForm.Size.Width
            lHeight = objMainForm.Size.Height
            ' Uses the same application, section and key names that GetWindowPosition reads.
            SaveSetting("SMSPPMSSettings", "Prefs", "MainX", CStr(lLeft))
            SaveSetting("SMSPPMSSettings", "Prefs", "MainY", CStr(lTop))
            SaveSetting("SMSPPMSSettings", "Prefs", "MainW", CStr(lWidth))
            SaveSetting("SMSPPMSSettings", "Prefs", "MainH", CStr(lHeight))
        Catch
            '(overlooked error)
        End Try
    End Sub

End Class
