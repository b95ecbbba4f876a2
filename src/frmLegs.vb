Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinEditors

Imports PPMalaccaSingapore.clsConstants

Imports WSIL_UtilTx
Imports TXTextControl
Imports System.Drawing.Printing

Partial Public Class frmLegs
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run first. Until it does, every WithEvents control field is Nothing
    ''' and no Handles-clause handler is attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container exists only when the designer added a component that needs it,
        ' so it can be Nothing. When disposing is False the call comes from finalization and
        ' managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, including finalization, so the form's own handle and
        ' child controls are always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are WithEvents, so assigning a new control to one hooks up every handler that
    ''' names it in a Handles clause, and setting it to Nothing unhooks them. Replace controls
    ''' through the field, not around it, or their events stop arriving.
    ''' </summary>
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
    ''' Unlike the other flags this starts True, so any code that reads it sees True from
    ''' construction until something clears it.
    ''' </summary>
    Private mbIsUpdatingFromDB As Boolean = True
    ''' <summary>
    ''' Starts False, so nothing reading it sees it set until code raises it.
    ''' </summary>
    Private mbIsChangingDate As Boolean = False

    ''' <summary>
    ''' Both operation codes start at 0 and keep that value until code assigns them.
    ''' </summary>
    Private miOperationToConfirmAllTabs As Integer = 0

    Private miOperationToConfirmPOIs As Integer = 0

    ''' <summary>
    ''' Nothing until assigned, so any member that reads this before assignment gets a null
    ''' reference.
    ''' </summary>
    Private mobjParentForm As frmMain
    Private mobjBLLegs As clsLegs

    ''' <summary>
    ''' The DataSets are Nothing until filled. Anything that binds or reads them before then must
    ''' allow for a missing DataSet, not only an empty one.
    ''' </summary>
    Private mdsMainGrid As DataSet
    Private mdsPOIs As DataSet

    Private mdsExternalDocs As DataSet
    Private mdsExternalDocsDescription As DataSet

    ''' <summary>
    ''' A String field left unassigned is Nothing, not an empty string, so a check for "no POI
    ''' selected" has to cover Nothing.
    ''' </summary>
    Private msCurrentSelectedPOI_ID As String

    ''' <summary>
    ''' The direction holds the text "Unknown" until code assigns a real value, so it is never
    ''' Nothing unless explicitly set to it.
    ''' </summary>
    Private msDirection As String = "Unknown"

#End Region

End Class
