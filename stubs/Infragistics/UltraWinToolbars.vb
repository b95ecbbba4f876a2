' Stand-in for the Infragistics toolbars manager (Infragistics.Win.UltraWinToolbars), built on
' the WinForms ToolStrip: each toolbar becomes a ToolStrip in the top dock area, its tools show
' the caption and large image of their shared properties, and a button click raises ToolClick.
Namespace Infragistics.Win.UltraWinToolbars

    Public Enum DockedPosition
        Top = DockStyle.Top
        Bottom = DockStyle.Bottom
        Left = DockStyle.Left
        Right = DockStyle.Right
    End Enum

    Public Enum RuntimeCustomizationOptions
        None
    End Enum

    Public Enum ToolDisplayStyle
        TextOnlyInMenus
    End Enum

    Public Enum ToolbarStyle
        OfficeXP
    End Enum

    Public Class ToolClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property Tool As ToolBase

        Friend Sub New(ByVal oTool As ToolBase)
            Tool = oTool
        End Sub
    End Class

    Public Class ToolAppearances
        Public Property Appearance As Appearance = New Appearance()
    End Class

    Public Class SharedProps
        Private msCaption As String = ""
        Private moItem As ToolStripItem

        ''' <summary>
        ''' DisplayStyle is not read, so toolbar items always show their caption. With
        ''' TextOnlyInMenus, Infragistics leaves the caption off toolbar buttons.
        ''' </summary>
        Public Property DisplayStyle As ToolDisplayStyle
        Public ReadOnly Property AppearancesLarge As ToolAppearances = New ToolAppearances()
        Public ReadOnly Property AppearancesSmall As ToolAppearances = New ToolAppearances()

        Public Property Caption As String
            Get
                Return msCaption
            End Get
            Set(value As String)
                msCaption = value
                If moItem IsNot Nothing Then moItem.Text = value
            End Set
        End Property

        ' The item on the bar shows the caption and the large image, and follows their changes.
        Friend Sub Attach(ByVal oItem As ToolStripItem)
            ' Only the large image is shown, whatever UseLargeImagesOnToolbar says. The small
            ' appearance and the manager's image lists are not read, unlike in Infragistics, which
            ' uses small images on toolbars when UseLargeImagesOnToolbar is False.
            Dim oAppearance As Appearance = AppearancesLarge.Appearance
            moItem = oItem
            oItem.Text = msCaption
            oItem.Image = TryCast(oAppearance.Image, Image)
            AddHandler oAppearance.Changed, Sub() oItem.Image = TryCast(oAppearance.Image, Image)
        End Sub
    End Class

    Public MustInherit Class ToolBase
        Friend moSharedProps As New SharedProps()

        Public ReadOnly Property Key As String

        Protected Sub New(ByVal sKey As String)
            Key = sKey
        End Sub

        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return moSharedProps
            End Get
        End Property
    End Class

    Public Class ButtonTool
        Inherits ToolBase

        Public Sub New(ByVal sKey As String)
            MyBase.New(sKey)
        End Sub
    End Class

    Public Class LabelTool
        Inherits ToolBase

        Public Sub New(ByVal sKey As String)
            MyBase.New(sKey)
        End Sub
    End Class

    Public Class ToolbarSettings
        Public Property FillEntireRow As DefaultableBoolean
    End Class

    Public Class UltraToolbar
        Public ReadOnly Property Key As String
        Public ReadOnly Property Tools As KeyedList(Of ToolBase) = New KeyedList(Of ToolBase)(Function(oTool) oTool.Key)
        Public ReadOnly Property Settings As ToolbarSettings = New ToolbarSettings()
        Public Property DockedColumn As Integer
        Public Property DockedRow As Integer
        Public Property FloatingLocation As Point
        Public Property FloatingSize As Size
        Public Property Text As String

        Public Sub New(ByVal sKey As String)
            Key = sKey
        End Sub

        Public ReadOnly Property NonInheritedTools As KeyedList(Of ToolBase)
            Get
                Return Tools
            End Get
        End Property
    End Class

    Public Class UltraToolbarsDockArea
        Inherits Panel

        Private moToolbarsManager As UltraToolbarsManager

        Public Property DockedPosition As DockedPosition
            Get
                Return CType(Dock, DockedPosition)
            End Get
            Set(value As DockedPosition)
                Dock = CType(value, DockStyle)
            End Set
        End Property

        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return moToolbarsManager
            End Get
            Set(value As UltraToolbarsManager)
                moToolbarsManager = value
                value.DockAreas.Add(Me)
            End Set
        End Property
    End Class

    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Friend ReadOnly DockAreas As New List(Of UltraToolbarsDockArea)

        Public ReadOnly Property Toolbars As KeyedList(Of UltraToolbar) = New KeyedList(Of UltraToolbar)(Function(oToolbar) oToolbar.Key)
        Public ReadOnly Property Tools As KeyedList(Of ToolBase) = New KeyedList(Of ToolBase)(Function(oTool) oTool.Key)
        Public Property AlwaysShowMenusExpanded As DefaultableBoolean
        Public Property DesignerFlags As Integer
        Public Property DockWithinContainer As Control
        Public Property DockWithinContainerBaseType As Type
        Public Property ImageListLarge As ImageList
        Public Property ImageListSmall As ImageList
        Public Property LockToolbars As Boolean
        Public Property Office2007UICompatibility As Boolean
        Public Property RuntimeCustomizationOptions As RuntimeCustomizationOptions
        Public Property ShowFullMenusDelay As Integer
        Public Property ShowQuickCustomizeButton As Boolean
        Public Property Style As ToolbarStyle
        Public Property UseLargeImagesOnToolbar As Boolean

        Public Event ToolClick As EventHandler(Of ToolClickEventArgs)

        Public Sub New(ByVal oContainer As IContainer)
            oContainer.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' A toolbar's tools share the properties of the manager's tools with the same key.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' Every toolbar goes to the dock area at the top, and DockedRow, DockedColumn and the
            ' floating settings are never read. Infragistics places each toolbar by its own docked
            ' position.
            Dim oDockArea As UltraToolbarsDockArea = DockAreas.Find(Function(oArea) oArea.DockedPosition = DockedPosition.Top)
            For Each oToolbar As UltraToolbar In Toolbars
                Dim oStrip As New ToolStrip() With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden, .Text = oToolbar.Text}
                For Each oTool As ToolBase In oToolbar.Tools
                    Dim oItem As ToolStripItem
                    oTool.moSharedProps = Tools(oTool.Key).SharedProps
                    If TypeOf oTool Is ButtonTool Then
                        oItem = New ToolStripButton() With {.TextImageRelation = TextImageRelation.ImageAboveText}
                        AddHandler oItem.Click, Sub() RaiseEvent ToolClick(Me, New ToolClickEventArgs(oTool))
                    Else
                        oItem = New ToolStripLabel()
                    End If
                    oTool.SharedProps.Attach(oItem)
                    oStrip.Items.Add(oItem)
                Next
                oDockArea.Controls.Add(oStrip)
            Next
        End Sub
    End Class

End Namespace
