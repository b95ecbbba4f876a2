' Stand-in for the Infragistics tab control (Infragistics.Win.UltraWinTabControl), built on the
' WinForms TabControl: each UltraTab shows its UltraTabPageControl as a TabPage.
Namespace Infragistics.Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        ExcelHidden
    End Enum

    Public Enum ViewStyle
        Office2007
    End Enum

    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class UltraTab
        Private moTabPage As UltraTabPageControl

        Public Property Key As String
        ''' <summary>
        ''' Text and ToolTipText reach the page only in EndInit. Later changes don't show, unlike
        ''' with the Infragistics tab.
        ''' </summary>
        Public Property Text As String
        Public Property ToolTipText As String
        Public ReadOnly Property ClientAreaAppearance As Appearance = New Appearance()

        Public Sub New()
            AddHandler ClientAreaAppearance.Changed, Sub() If moTabPage IsNot Nothing Then moTabPage.BackColor = ClientAreaAppearance.BackColor
        End Sub

        Public Property TabPage As UltraTabPageControl
            Get
                Return moTabPage
            End Get
            Set(value As UltraTabPageControl)
                moTabPage = value
                value.Tab = Me
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return CType(moTabPage.Parent, TabControl).SelectedTab Is moTabPage
            End Get
            Set(value As Boolean)
                If value Then CType(moTabPage.Parent, TabControl).SelectedTab = moTabPage
            End Set
        End Property
    End Class

    Public Class UltraTabPageControl
        Inherits TabPage

        Private moTab As UltraTab

        Public Property Tab As UltraTab
            Get
                Return moTab
            End Get
            Friend Set(value As UltraTab)
                moTab = value
            End Set
        End Property
    End Class

    ' Holds controls shown on every tab; the designer adds it like a page, but it gets no tab.
    Public Class UltraTabSharedControlsPage
        Inherits TabPage
    End Class

    Public Class UltraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Public ReadOnly Property Tabs As KeyedList(Of UltraTab) = New KeyedList(Of UltraTab)(Function(oTab) oTab.Key)
        ''' <summary>
        ''' This page is never added to the control, so its controls show on no tab. Infragistics
        ''' shows them on every tab.
        ''' </summary>
        Public Property SharedControlsPage As UltraTabSharedControlsPage
        Public Property Style As UltraTabControlStyle
        Public Property UseHotTracking As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean
        Public Property ViewStyle As ViewStyle

        Public Event SelectedTabChanged As EventHandler(Of SelectedTabChangedEventArgs)

        Public Shadows ReadOnly Property SelectedTab As UltraTab
            Get
                Return TryCast(MyBase.SelectedTab, UltraTabPageControl)?.Tab
            End Get
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If SelectedTab IsNot Nothing Then RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs())
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' The designer adds the pages as controls; the tabs, in their own order, decide which
        ' pages show and with what caption.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            TabPages.Clear()
            For Each oTab As UltraTab In Tabs
                oTab.TabPage.Text = oTab.Text
                oTab.TabPage.ToolTipText = oTab.ToolTipText
                TabPages.Add(oTab.TabPage)
            Next
        End Sub
    End Class

End Namespace
