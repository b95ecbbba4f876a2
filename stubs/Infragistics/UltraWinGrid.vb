' Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), built on the WinForms
' DataGridView. The grid shows the first table of the DataSet it is given, one row per data row,
' under a filter row; a cell shows its value through its column's
' Format; column filters hide the rows they leave out.
Namespace Infragistics.Win.UltraWinGrid

    Public Enum AllowColMoving
        WithinBand
    End Enum

    Public Enum AllowColSizing
        Free
    End Enum

    Public Enum AllowColSwapping
        WithinBand
    End Enum

    Public Enum AutoFitStyle
        ResizeAllColumns
    End Enum

    Public Enum CellClickAction
        EditAndSelectText
        RowSelect
    End Enum

    Public Enum ColumnSizingArea
        EntireColumn
    End Enum

    Public Enum FilterComparisionOperator
        Equals
    End Enum

    Public Enum FilterEvaluationTrigger
        OnCellValueChange
    End Enum

    Public Enum FilterOperatorDefaultValue
        Contains
    End Enum

    Public Enum FilterUIType
        FilterRow
    End Enum

    Public Enum HeaderClickAction
        SortMulti
        [Select]
    End Enum

    Public Enum RowConnectorStyle
        Solid
    End Enum

    Public Enum RowFilterAction
        HideFilteredOutRows
    End Enum

    Public Enum RowFilterMode
        AllRowsInBand
    End Enum

    Public Enum RowSizing
        [Default]
        Sychronized
    End Enum

    Public Enum ScrollBounds
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        Immediate
    End Enum

    Public Enum SelectType
        None
        [Single]
    End Enum

    Public Enum UpdateMode
        OnCellChangeOrLostFocus
    End Enum

    Public Enum ViewStyle
        SingleBand
    End Enum

    ''' <summary>
    ''' These args carry neither Rows nor DisplayPromptMsg, which the Infragistics class has. The
    ''' grid also shows no confirmation prompt before a delete, as Infragistics does by default.
    ''' </summary>
    Public Class BeforeRowsDeletedEventArgs
        Inherits CancelEventArgs
    End Class

    ''' <summary>
    ''' AfterRowResize gets these with no Row. The Infragistics RowEventArgs gives the row that was
    ''' resized.
    ''' </summary>
    Public Class RowEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' These args carry no Layout, which the Infragistics class has.
    ''' </summary>
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class UltraGridOverride
        Private ReadOnly moGrid As UltraGrid

        ''' <summary>
        ''' The settings below are only stored and change nothing on screen, unlike in Infragistics.
        ''' The exceptions are RowAlternateAppearance, RowSizing, CellMultiLine and
        ''' DefaultRowHeight.
        ''' </summary>
        Public Property AllowColMoving As AllowColMoving
        Public Property AllowColSizing As AllowColSizing
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property CardAreaAppearance As Appearance
        Public Property CellClickAction As CellClickAction
        Public Property ColumnSizingArea As ColumnSizingArea
        Public Property FilterEvaluationTrigger As FilterEvaluationTrigger
        Public Property FilterOperatorDefaultValue As FilterOperatorDefaultValue
        Public Property FilterUIType As FilterUIType
        Public Property HeaderAppearance As Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public ReadOnly Property RowAlternateAppearance As Appearance = New Appearance()
        Public Property RowAppearance As Appearance
        Public Property RowFilterAction As RowFilterAction
        Public Property RowFilterMode As RowFilterMode
        Public Property RowSelectorAppearance As Appearance
        Public Property RowSelectorWidth As Integer
        Public Property RowSizing As RowSizing
        Public Property RowSpacingBefore As Integer
        Public Property SelectedRowAppearance As Appearance
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeRow As SelectType
        Public Property WrapHeaderText As DefaultableBoolean

        Friend Sub New(ByVal oGrid As UltraGrid)
            moGrid = oGrid
            AddHandler RowAlternateAppearance.Changed, Sub() moGrid.AlternatingRowsDefaultCellStyle.BackColor = RowAlternateAppearance.BackColor
        End Sub

        Public Property CellMultiLine As DefaultableBoolean
            Get
                Return If(moGrid.DefaultCellStyle.WrapMode = DataGridViewTriState.True, DefaultableBoolean.True, DefaultableBoolean.False)
            End Get
            Set(value As DefaultableBoolean)
                moGrid.DefaultCellStyle.WrapMode = If(value = DefaultableBoolean.True, DataGridViewTriState.True, DataGridViewTriState.NotSet)
            End Set
        End Property

        Public Property DefaultRowHeight As Integer
            Get
                Return moGrid.RowTemplate.Height
            End Get
            Set(value As Integer)
                moGrid.SetRowHeights(value)
            End Set
        End Property
    End Class

    Public Class UltraGridLayout
        Friend Band As UltraGridBand

        Public ReadOnly Property Override As UltraGridOverride
        ''' <summary>
        ''' None of these layout settings is read by the grid, while in Infragistics each one
        ''' changes how the grid looks or scrolls.
        ''' </summary>
        Public Property Appearance As Appearance
        Public Property AutoFitStyle As AutoFitStyle
        Public Property InterBandSpacing As Integer
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property RowConnectorColor As Color
        Public Property RowConnectorStyle As RowConnectorStyle
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property UseFixedHeaders As Boolean
        Public Property ViewStyle As ViewStyle

        Friend Sub New(ByVal oGrid As UltraGrid)
            Override = New UltraGridOverride(oGrid)
            Band = New UltraGridBand(oGrid)
        End Sub

        ' The grid shows one table, so it has one band.
        Public ReadOnly Property Bands(ByVal iIndex As Integer) As UltraGridBand
            Get
                Return {Band}(iIndex)
            End Get
        End Property
    End Class

    Public Class UltraGridBand
        Friend ReadOnly ColumnsByKey As New Dictionary(Of String, UltraGridColumn)

        Public ReadOnly Property ColumnFilters As ColumnFiltersCollection

        Friend Sub New(ByVal oGrid As UltraGrid)
            ColumnFilters = New ColumnFiltersCollection(oGrid)
        End Sub

        Public ReadOnly Property Columns(ByVal sKey As String) As UltraGridColumn
            Get
                Return ColumnsByKey(sKey)
            End Get
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly moGridColumn As DataGridViewColumn

        Friend Sub New(ByVal oGridColumn As DataGridViewColumn)
            moGridColumn = oGridColumn
        End Sub

        Public Property Caption As String
            Get
                Return moGridColumn.HeaderText
            End Get
            Set(value As String)
                moGridColumn.HeaderText = value
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Friend ReadOnly GridColumn As DataGridViewColumn
        Private msFormat As String = ""

        Public ReadOnly Property Header As ColumnHeader

        Friend Sub New(ByVal oGridColumn As DataGridViewColumn)
            GridColumn = oGridColumn
            Header = New ColumnHeader(oGridColumn)
        End Sub

        Public Property Hidden As Boolean
            Get
                Return Not GridColumn.Visible
            End Get
            Set(value As Boolean)
                GridColumn.Visible = Not value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return GridColumn.Width
            End Get
            Set(value As Integer)
                GridColumn.Width = value
            End Set
        End Property

        ' A .NET format string applied to the column's values (numbers and dates) in the cells' Text.
        Public Property Format As String
            Get
                Return msFormat
            End Get
            Set(value As String)
                msFormat = value
                CType(GridColumn.DataGridView, UltraGrid).ShowColumn(Me)
            End Set
        End Property
    End Class

    Public Class ColumnFiltersCollection
        Private ReadOnly moGrid As UltraGrid
        Private ReadOnly moFilters As New Dictionary(Of String, ColumnFilter)

        Friend Sub New(ByVal oGrid As UltraGrid)
            moGrid = oGrid
        End Sub

        Default Public ReadOnly Property Item(ByVal sKey As String) As ColumnFilter
            Get
                If Not moFilters.ContainsKey(sKey) Then moFilters.Add(sKey, New ColumnFilter(moGrid, sKey))
                Return moFilters(sKey)
            End Get
        End Property

        Public Sub ClearAllFilters()
            For Each oFilter As ColumnFilter In moFilters.Values
                oFilter.FilterConditions.Values.Clear()
            Next
            moGrid.ApplyFilters()
        End Sub

        Friend Function Passes(ByVal oRow As UltraGridRow) As Boolean
            Return moFilters.Values.All(Function(oFilter) oFilter.Passes(oRow))
        End Function
    End Class

    Public Class ColumnFilter
        Private ReadOnly moGrid As UltraGrid
        Private ReadOnly msKey As String

        Public ReadOnly Property FilterConditions As FilterConditionsCollection

        Friend Sub New(ByVal oGrid As UltraGrid, ByVal sKey As String)
            moGrid = oGrid
            msKey = sKey
            FilterConditions = New FilterConditionsCollection(oGrid)
        End Sub

        Public Sub ClearFilterConditions()
            FilterConditions.Values.Clear()
            moGrid.ApplyFilters()
        End Sub

        ' A row passes when its value reads the same as every value the filter holds (GUIDs,
        ' numbers and text compared as text, ignoring case).
        Friend Function Passes(ByVal oRow As UltraGridRow) As Boolean
            Dim sValue As String = Convert.ToString(oRow.Cells(msKey).Value)
            Return FilterConditions.Values.All(Function(oValue) String.Equals(sValue, Convert.ToString(oValue), StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class FilterConditionsCollection
        Private ReadOnly moGrid As UltraGrid
        Friend ReadOnly Values As New List(Of Object)

        Friend Sub New(ByVal oGrid As UltraGrid)
            moGrid = oGrid
        End Sub

        ' Equals is the only comparison there is.
        Public Sub Add(ByVal eOperator As FilterComparisionOperator, ByVal oValue As Object)
            ' eOperator is ignored, and every value is an equality test that a row must pass
            ' together with the others. In Infragistics the operator picks the comparison, such as
            ' StartsWith or GreaterThan.
            Values.Add(oValue)
            moGrid.ApplyFilters()
        End Sub
    End Class

    Public Class RowsCollection
        Friend ReadOnly List As New List(Of UltraGridRow)
        Friend FilterRowShown As UltraGridRow

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As UltraGridRow
            Get
                Return List(iIndex)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property FilterRow As UltraGridRow
            Get
                Return FilterRowShown
            End Get
        End Property

        Public ReadOnly Property FilteredInRowCount As Integer
            Get
                Return List.Where(Function(oRow) oRow.GridRow.Visible).Count()
            End Get
        End Property

        ' The filter row, when there is one, is at visible index 0 and the rows the filters let
        ' through follow it; an index past them gives Nothing.
        Public Function GetRowAtVisibleIndex(ByVal iIndex As Integer) As UltraGridRow
            Dim oVisible As New List(Of UltraGridRow)
            If FilterRowShown IsNot Nothing Then oVisible.Add(FilterRowShown)
            oVisible.AddRange(List.Where(Function(oRow) oRow.GridRow.Visible))
            Return If(iIndex < oVisible.Count, oVisible(iIndex), Nothing)
        End Function
    End Class

    Public Class UltraGridRow
        Private ReadOnly moGrid As UltraGrid
        Friend ReadOnly DataRow As DataRow
        Friend ReadOnly GridRow As DataGridViewRow

        Friend Sub New(ByVal oGrid As UltraGrid, ByVal oDataRow As DataRow, ByVal oGridRow As DataGridViewRow)
            moGrid = oGrid
            DataRow = oDataRow
            GridRow = oGridRow
        End Sub

        Public ReadOnly Property Cells(ByVal sKey As String) As UltraGridCell
            Get
                Return New UltraGridCell(Me, moGrid.DisplayLayout.Band.Columns(sKey))
            End Get
        End Property

        Public ReadOnly Property Activated As Boolean
            Get
                Return moGrid.ActiveRow Is Me
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return GridRow.Height
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return GridRow.Selected
            End Get
            Set(value As Boolean)
                GridRow.Selected = value
            End Set
        End Property
    End Class

    Public Class UltraGridCell
        Private ReadOnly moRow As UltraGridRow
        Private ReadOnly moColumn As UltraGridColumn

        Friend Sub New(ByVal oRow As UltraGridRow, ByVal oColumn As UltraGridColumn)
            moRow = oRow
            moColumn = oColumn
        End Sub

        ' Nothing on the filter row.
        Public ReadOnly Property Value As Object
            Get
                ' Value is read-only here, while the Infragistics cell's Value can be set.
                Return moRow.DataRow?(moColumn.GridColumn.Name)
            End Get
        End Property

        ' The value as the grid shows it: empty for a null, through the column's Format when it
        ' has one and the value takes it.
        Public ReadOnly Property Text As String
            Get
                Dim oValue As Object = Value
                If oValue Is Nothing OrElse Convert.IsDBNull(oValue) Then Return ""
                If moColumn.Format <> "" AndAlso TypeOf oValue Is IFormattable Then Return CType(oValue, IFormattable).ToString(moColumn.Format, Nothing)
                Return oValue.ToString()
            End Get
        End Property
    End Class

    Public Class UltraGrid
        Inherits DataGridView

        Private moTable As DataTable
        Private moActiveRow As UltraGridRow
        Private mbSyncing As Boolean

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public Shadows ReadOnly Property Rows As New RowsCollection()
        Public Property UpdateMode As UpdateMode

        Public Event AfterRowActivate As EventHandler
        Public Event AfterRowResize As EventHandler(Of RowEventArgs)
        Public Event BeforeRowsDeleted As EventHandler(Of BeforeRowsDeletedEventArgs)
        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            ' Cells never take typing, the filter row included, whatever CellClickAction says. In
            ' Infragistics the user types filter values into the filter row. Here filters come
            ' only from code, through ColumnFilters.
            [ReadOnly] = True
            AllowUserToAddRows = False
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End Sub

        ' A DataSet shows its first table; clearing that table empties the grid.
        Public Shadows Property DataSource As Object
            Get
                Return moTable?.DataSet
            End Get
            Set(value As Object)
                Dim oDataSet As DataSet = TryCast(value, DataSet)
                If moTable IsNot Nothing Then RemoveHandler moTable.TableCleared, AddressOf Table_Cleared
                moTable = If(oDataSet IsNot Nothing AndAlso oDataSet.Tables.Count > 0, oDataSet.Tables(0), Nothing)
                If moTable IsNot Nothing Then AddHandler moTable.TableCleared, AddressOf Table_Cleared
                ShowTable()
                RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs())
            End Set
        End Property

        Public Property ActiveRow As UltraGridRow
            Get
                Return moActiveRow
            End Get
            Set(value As UltraGridRow)
                If value Is moActiveRow Then Return
                moActiveRow = value
                ShowActiveRow()
                If value IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub Table_Cleared(ByVal sender As Object, ByVal e As DataTableClearEventArgs)
            ShowTable()
        End Sub

        ' Columns, filter row and rows are built afresh, with no filter and no active row; a column
        ' of a key shown before keeps its layout (hidden, width, caption, format).
        Private Sub ShowTable()
            Dim oLaidOut As Dictionary(Of String, UltraGridColumn) = DisplayLayout.Band.ColumnsByKey
            Dim oKept As UltraGridColumn = Nothing
            mbSyncing = True
            moActiveRow = Nothing
            MyBase.Rows.Clear()
            Columns.Clear()
            Rows.List.Clear()
            Rows.FilterRowShown = Nothing
            ' The new band brings new, empty ColumnFilters each time the table is shown again, so
            ' clearing the table or deleting a row also drops every filter. In Infragistics those
            ' changes leave the band's filters in place. A ColumnFilters fetched earlier no longer
            ' reaches the grid.
            DisplayLayout.Band = New UltraGridBand(Me)
            If moTable IsNot Nothing Then
                For Each oDataColumn As DataColumn In moTable.Columns
                    ' Columns are never sortable, whatever HeaderClickAction is set to. In
                    ' Infragistics, SortMulti sorts on a header click.
                    If Not oLaidOut.TryGetValue(oDataColumn.ColumnName, oKept) Then oKept = New UltraGridColumn(New DataGridViewTextBoxColumn() With {.Name = oDataColumn.ColumnName, .HeaderText = oDataColumn.ColumnName, .SortMode = DataGridViewColumnSortMode.NotSortable})
                    Columns.Add(oKept.GridColumn)
                    DisplayLayout.Band.ColumnsByKey.Add(oDataColumn.ColumnName, oKept)
                Next
                ' The filter row is added whatever AllowRowFiltering or FilterUIType say. In
                ' Infragistics it appears only when row filtering is allowed.
                Rows.FilterRowShown = AddRow(Nothing)
                For Each oDataRow As DataRow In moTable.Rows
                    If oDataRow.RowState <> DataRowState.Deleted Then Rows.List.Add(AddRow(oDataRow))
                Next
                For Each oColumn As UltraGridColumn In DisplayLayout.Band.ColumnsByKey.Values
                    ShowColumn(oColumn)
                Next
            End If
            CurrentCell = Nothing
            mbSyncing = False
        End Sub

        Private Function AddRow(ByVal oDataRow As DataRow) As UltraGridRow
            Dim oGridRow As DataGridViewRow = MyBase.Rows(MyBase.Rows.Add())
            Dim oRow As New UltraGridRow(Me, oDataRow, oGridRow)
            oGridRow.Tag = oRow
            Return oRow
        End Function

        Friend Sub ShowColumn(ByVal oColumn As UltraGridColumn)
            For Each oRow As UltraGridRow In Rows.List
                oRow.GridRow.Cells(oColumn.GridColumn.Index).Value = New UltraGridCell(oRow, oColumn).Text
            Next
        End Sub

        ' The DataGridView's current cell follows the active row while that row is shown.
        Private Sub ShowActiveRow()
            Dim oCell As DataGridViewCell = Nothing
            mbSyncing = True
            If moActiveRow IsNot Nothing AndAlso moActiveRow.GridRow.Visible Then
                oCell = moActiveRow.GridRow.Cells.Cast(Of DataGridViewCell)().FirstOrDefault(Function(oGridCell) oGridCell.Visible)
            End If
            CurrentCell = oCell
            mbSyncing = False
        End Sub

        Friend Sub ApplyFilters()
            mbSyncing = True
            CurrentCell = Nothing
            For Each oRow As UltraGridRow In Rows.List
                oRow.GridRow.Visible = DisplayLayout.Band.ColumnFilters.Passes(oRow)
            Next
            ShowActiveRow()
        End Sub

        Friend Sub SetRowHeights(ByVal iHeight As Integer)
            mbSyncing = True
            RowTemplate.Height = iHeight
            For Each oGridRow As DataGridViewRow In MyBase.Rows
                oGridRow.Height = iHeight
            Next
            mbSyncing = False
        End Sub

        ' The DataGridView makes its first row current when its handle is made: the active row stays.
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            mbSyncing = True
            MyBase.OnHandleCreated(e)
            ShowActiveRow()
        End Sub

        ' A click or a key that moves to another row makes it the active row.
        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            If mbSyncing OrElse CurrentRow Is Nothing OrElse CurrentRow.Tag Is moActiveRow Then Return
            moActiveRow = CType(CurrentRow.Tag, UltraGridRow)
            RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnRowHeightChanged(ByVal e As DataGridViewRowEventArgs)
            MyBase.OnRowHeightChanged(e)
            If mbSyncing Then Return
            If DisplayLayout.Override.RowSizing = RowSizing.Sychronized Then SetRowHeights(e.Row.Height)
            RaiseEvent AfterRowResize(Me, New RowEventArgs())
        End Sub

        ' Only a row of data may go, and only if no handler cancels; the grid then shows the table again.
        Protected Overrides Sub OnUserDeletingRow(ByVal e As DataGridViewRowCancelEventArgs)
            Dim oArgs As New BeforeRowsDeletedEventArgs()
            Dim oRow As UltraGridRow = CType(e.Row.Tag, UltraGridRow)
            MyBase.OnUserDeletingRow(e)
            e.Cancel = True
            If oRow.DataRow Is Nothing Then Return
            RaiseEvent BeforeRowsDeleted(Me, oArgs)
            If oArgs.Cancel Then Return
            oRow.DataRow.Delete()
            ' The rebuild also clears the active row without raising AfterRowActivate.
            ShowTable()
        End Sub
    End Class

End Namespace
