' Stand-in for the Infragistics Windows Forms controls (UltraPanel, UltraButton, UltraGrid and
' their layout settings), which no package registry serves. It holds only the members that
' FrmConnection uses, built on Windows Forms' Panel, Button and DataGridView: the layout settings
' that a DataGridView has too are applied to it, the others only keep the values they are given.
Namespace Global.Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum UIElementBorderStyle
        Solid
        Dotted
    End Enum

    Public Enum GradientStyle
        Vertical
        Horizontal
    End Enum

    Public Enum GradientAlignment
        Element
    End Enum

    Public Enum TextTrimming
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        WindowsXPCommand
    End Enum

    Public Enum HAlign
        Center
        Right
    End Enum

    Public Enum VAlign
        Middle
    End Enum

    Public Class FontData
        Public Property Bold As DefaultableBoolean
        Public Property Italic As DefaultableBoolean
        Public Property Name As String
        Public Property SizeInPoints As Single
    End Class

    Public Class Appearance
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property ForeColor As Color
        Public Property BorderColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property TextTrimming As TextTrimming
        Public Property TextHAlign As HAlign
        Public Property TextHAlignAsString As String
        Public Property TextVAlign As VAlign
        Public ReadOnly Property FontData As New FontData
    End Class
End Namespace

Namespace Global.Infragistics.Win.Misc

    Public Class UltraPanel
        Inherits Panel
        Private _appearance As Appearance

        Public Property UseFlatMode As DefaultableBoolean

        Public Property Appearance As Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                BackColor = value.BackColor
            End Set
        End Property

        'the panel itself holds the controls placed in its client area
        Public ReadOnly Property ClientArea As Panel
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class UltraButton
        Inherits Button
        Public Property UseFlatMode As DefaultableBoolean
    End Class
End Namespace

Namespace Global.Infragistics.Win.UltraWinGrid

    Public Enum CellClickAction
        EditAndSelectText
        CellSelect
        RowSelect
    End Enum

    Public Enum HeaderClickAction
        SortMulti
        SortSingle
    End Enum

    Public Enum ScrollBounds
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        Immediate
    End Enum

    Public Enum ViewStyle
        SingleBand
    End Enum

    Public Enum ViewStyleBand
        OutlookGroupBy
    End Enum

    Public Enum GroupByBoxStyle
        Compact
    End Enum

    Public Enum AllowColMoving
        NotAllowed
        WithinBand
    End Enum

    Public Enum Scrollbars
        Both
        None
    End Enum

    Public Enum AutoFitStyle
        ExtendLastColumn
        ResizeAllColumns
    End Enum

    Public Enum RowSizing
        AutoFixed
    End Enum

    Public Enum FilterUIType
        FilterRow
    End Enum

    Public Enum RowSelectorHeaderStyle
        SeparateElement
    End Enum

    Public Enum RowSelectorNumberStyle
        ListIndex
    End Enum

    Public Enum SortIndicator
        None
        Descending
    End Enum

    Public Class GroupByBox
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property PromptAppearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Style As GroupByBoxStyle
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As New Appearance
        Public Property ActiveRowAppearance As New Appearance
        Public Property CardAreaAppearance As New Appearance
        Public Property CellAppearance As New Appearance
        Public Property FilterCellAppearance As New Appearance
        Public Property FilterClearButtonAppearance As New Appearance
        Public Property GroupByRowAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property RowAlternateAppearance As New Appearance
        Public Property RowAppearance As New Appearance
        Public Property RowSelectorAppearance As New Appearance
        Public Property RowSelectorHeaderAppearance As New Appearance
        Public Property TemplateAddRowAppearance As New Appearance
        Public Property AllowColMoving As AllowColMoving
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property AllowUpdate As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property FilterUIType As FilterUIType
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowSelectorHeaderStyle As RowSelectorHeaderStyle
        Public Property RowSelectorNumberStyle As RowSelectorNumberStyle
        Public Property RowSelectors As DefaultableBoolean
        Public Property RowSizing As RowSizing
        Public Property WrapHeaderText As DefaultableBoolean
    End Class

    Public Class UltraGridColumn
        Private ReadOnly Band As UltraGridBand
        Private _sortIndicator As SortIndicator

        Public ReadOnly Property Key As String

        Public Sub New(ByVal Key As String, ByVal Band As UltraGridBand)
            Me.Key = Key
            Me.Band = Band
        End Sub

        Public Property SortIndicator As SortIndicator
            Get
                Return _sortIndicator
            End Get
            Set(ByVal value As SortIndicator)
                _sortIndicator = value
                Band.Sort()
            End Set
        End Property
    End Class

    Public Class UltraGridBand
        Friend Table As DataTable

        Public ReadOnly Property Columns As New List(Of UltraGridColumn)
        Public Property ColHeadersVisible As Boolean = True
        Public Property ColHeaderLines As Integer = 1
        Public Property Override As New UltraGridOverride

        'orders the rows by the columns that show a sort indicator, in the band's column order
        Friend Sub Sort()
            ' Only columns set to Descending enter the sort expression. Infragistics also sorts a
            ' band by ascending sort indicators, and this stub has no value for those.
            Table.DefaultView.Sort = String.Join(", ", From col In Columns Where col.SortIndicator = SortIndicator.Descending Select "[" & col.Key & "] DESC")
        End Sub
    End Class

    Public Class UltraGridLayout
        Public ReadOnly Property Bands As New List(Of UltraGridBand)
        Public Property Appearance As New Appearance
        Public Property GroupByBox As New GroupByBox
        Public Property Override As New UltraGridOverride
        Public Property AutoFitStyle As AutoFitStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property Scrollbars As Scrollbars
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyle As ViewStyle
        Public Property ViewStyleBand As ViewStyleBand

        'puts every setting of the layout and of its bands back to its default; the bands' columns stay
        Public Sub Reset()
            ResetProperties(Me, New UltraGridLayout)
            For Each band In Bands
                ResetProperties(band, New UltraGridBand)
            Next
        End Sub

        Private Shared Sub ResetProperties(ByVal target As Object, ByVal defaults As Object)
            For Each prop In target.GetType().GetProperties()
                If prop.CanWrite Then prop.SetValue(target, prop.GetValue(defaults))
            Next
        End Sub
    End Class

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
        Public Property Layout As UltraGridLayout
    End Class

    Public Class UltraGrid
        Inherits DataGridView

        Public Event InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
        Public Event AfterRowActivate(ByVal sender As Object, ByVal e As EventArgs)

        Public ReadOnly Property DisplayLayout As New UltraGridLayout
        Public Property UseFlatMode As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean

        Public Sub New()
            AllowUserToAddRows = False
        End Sub

        'shows the first table of a DataSet: band 0 gets a column for each of its columns
        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                ' The stub accepts only a DataSet and shows only its first table, as a single
                ' band, so any other value fails this cast. Infragistics also binds a DataTable, a
                ' DataView or a list, and builds a band for each related table.
                Dim band As New UltraGridBand With {.Table = CType(value, DataSet).Tables(0)}
                For Each col As DataColumn In band.Table.Columns
                    band.Columns.Add(New UltraGridColumn(col.ColumnName, band))
                Next
                DisplayLayout.Bands.Clear()
                DisplayLayout.Bands.Add(band)
                RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs With {.Layout = DisplayLayout})
                ApplyLayout()
                MyBase.DataSource = band.Table
            End Set
        End Property

        ''' <summary>
        ''' Infragistics gives an UltraGridRow here. This stub gives the DataGridView's current row,
        ''' which is Nothing when there is no current cell.
        ''' </summary>
        Public ReadOnly Property ActiveRow As DataGridViewRow
            Get
                Return CurrentRow
            End Get
        End Property

        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            ' The stub raises this on every change of the current cell, including a move between
            ' cells of the same row and clearing the cell. Infragistics raises AfterRowActivate
            ' only when another row becomes active.
            RaiseEvent AfterRowActivate(Me, e)
        End Sub

        Private Sub ApplyLayout()
            With DisplayLayout
                Me.ReadOnly = (.Override.AllowUpdate = DefaultableBoolean.False)
                AllowUserToDeleteRows = (.Override.AllowDelete <> DefaultableBoolean.False)
                AllowUserToOrderColumns = (.Override.AllowColMoving = AllowColMoving.WithinBand)
                ColumnHeadersVisible = .Bands(0).ColHeadersVisible
                RowHeadersVisible = (.Override.RowSelectors <> DefaultableBoolean.False)
                ScrollBars = If(.Scrollbars = UltraWinGrid.Scrollbars.None, System.Windows.Forms.ScrollBars.None, System.Windows.Forms.ScrollBars.Both)
                AutoSizeColumnsMode = If(.AutoFitStyle = AutoFitStyle.ResizeAllColumns, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
                SelectionMode = If(.Override.CellClickAction = CellClickAction.RowSelect, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End With
        End Sub
    End Class
End Namespace
