' Stand-in for the Infragistics UltraGridOverride: the row, cell and header settings of a grid
' layout or of one band. The grid stand-in paints with the appearances, selection and click
' settings; the fixed-row, card, merge, spacing and border settings are held only.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridOverride

        Private ReadOnly moBag As SettingBag
        Private ReadOnly moLayout As UltraGridLayout

        Friend Sub New(ByVal layout As UltraGridLayout)
            moLayout = layout
            moBag = New SettingBag(AddressOf OnChanged)
        End Sub

        Private Sub OnChanged()
            moLayout.OnChanged()
        End Sub

        Public Sub Reset()
            moBag.Clear()
        End Sub

#Region " Appearances "

        Public Property ActiveCellAppearance() As Appearance
            Get
                Return moBag.GetAppearance("ActiveCellAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("ActiveCellAppearance", value)
            End Set
        End Property

        Public Property ActiveRowAppearance() As Appearance
            Get
                Return moBag.GetAppearance("ActiveRowAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("ActiveRowAppearance", value)
            End Set
        End Property

        Public Property CardAreaAppearance() As Appearance
            Get
                Return moBag.GetAppearance("CardAreaAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("CardAreaAppearance", value)
            End Set
        End Property

        Public Property CardCaptionAppearance() As Appearance
            Get
                Return moBag.GetAppearance("CardCaptionAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("CardCaptionAppearance", value)
            End Set
        End Property

        Public Property CellAppearance() As Appearance
            Get
                Return moBag.GetAppearance("CellAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("CellAppearance", value)
            End Set
        End Property

        Public Property FixedRowAppearance() As Appearance
            Get
                Return moBag.GetAppearance("FixedRowAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("FixedRowAppearance", value)
            End Set
        End Property

        Public Property FixedRowCellAppearance() As Appearance
            Get
                Return moBag.GetAppearance("FixedRowCellAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("FixedRowCellAppearance", value)
            End Set
        End Property

        Public Property FixedRowSelectorAppearance() As Appearance
            Get
                Return moBag.GetAppearance("FixedRowSelectorAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("FixedRowSelectorAppearance", value)
            End Set
        End Property

        Public Property GroupByColumnHeaderAppearance() As Appearance
            Get
                Return moBag.GetAppearance("GroupByColumnHeaderAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("GroupByColumnHeaderAppearance", value)
            End Set
        End Property

        Public Property GroupByRowAppearance() As Appearance
            Get
                Return moBag.GetAppearance("GroupByRowAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("GroupByRowAppearance", value)
            End Set
        End Property

        Public Property HeaderAppearance() As Appearance
            Get
                Return moBag.GetAppearance("HeaderAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("HeaderAppearance", value)
            End Set
        End Property

        Public Property MergedCellAppearance() As Appearance
            Get
                Return moBag.GetAppearance("MergedCellAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("MergedCellAppearance", value)
            End Set
        End Property

        Public Property RowAlternateAppearance() As Appearance
            Get
                Return moBag.GetAppearance("RowAlternateAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("RowAlternateAppearance", value)
            End Set
        End Property

        Public Property RowAppearance() As Appearance
            Get
                Return moBag.GetAppearance("RowAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("RowAppearance", value)
            End Set
        End Property

        Public Property RowSelectorAppearance() As Appearance
            Get
                Return moBag.GetAppearance("RowSelectorAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("RowSelectorAppearance", value)
            End Set
        End Property

        Public Property SelectedCardCaptionAppearance() As Appearance
            Get
                Return moBag.GetAppearance("SelectedCardCaptionAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("SelectedCardCaptionAppearance", value)
            End Set
        End Property

        Public Property SpecialRowSeparatorAppearance() As Appearance
            Get
                Return moBag.GetAppearance("SpecialRowSeparatorAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("SpecialRowSeparatorAppearance", value)
            End Set
        End Property

        Public Property TemplateAddRowAppearance() As Appearance
            Get
                Return moBag.GetAppearance("TemplateAddRowAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("TemplateAddRowAppearance", value)
            End Set
        End Property

#End Region

#Region " Behaviour "

        Public Property AllowAddNew() As AllowAddNew
            Get
                Return moBag.GetValue("AllowAddNew", AllowAddNew.Default)
            End Get
            Set(ByVal value As AllowAddNew)
                moBag.SetValue("AllowAddNew", value)
            End Set
        End Property

        Public Property AllowDelete() As DefaultableBoolean
            Get
                Return moBag.GetValue("AllowDelete", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("AllowDelete", value)
            End Set
        End Property

        Public Property AllowRowFiltering() As DefaultableBoolean
            Get
                Return moBag.GetValue("AllowRowFiltering", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("AllowRowFiltering", value)
            End Set
        End Property

        Public Property AllowRowSummaries() As AllowRowSummaries
            Get
                Return moBag.GetValue("AllowRowSummaries", AllowRowSummaries.Default)
            End Get
            Set(ByVal value As AllowRowSummaries)
                moBag.SetValue("AllowRowSummaries", value)
            End Set
        End Property

        Public Property AllowUpdate() As DefaultableBoolean
            Get
                Return moBag.GetValue("AllowUpdate", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("AllowUpdate", value)
            End Set
        End Property

        Public Property CellClickAction() As CellClickAction
            Get
                Return moBag.GetValue("CellClickAction", CellClickAction.Default)
            End Get
            Set(ByVal value As CellClickAction)
                moBag.SetValue("CellClickAction", value)
            End Set
        End Property

        Public Property GroupByRowInitialExpansionState() As GroupByRowInitialExpansionState
            Get
                Return moBag.GetValue("GroupByRowInitialExpansionState", GroupByRowInitialExpansionState.Default)
            End Get
            Set(ByVal value As GroupByRowInitialExpansionState)
                moBag.SetValue("GroupByRowInitialExpansionState", value)
            End Set
        End Property

        Public Property HeaderClickAction() As HeaderClickAction
            Get
                Return moBag.GetValue("HeaderClickAction", HeaderClickAction.Default)
            End Get
            Set(ByVal value As HeaderClickAction)
                moBag.SetValue("HeaderClickAction", value)
            End Set
        End Property

        Public Property RowSelectors() As DefaultableBoolean
            Get
                Return moBag.GetValue("RowSelectors", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("RowSelectors", value)
            End Set
        End Property

        Public Property RowSizing() As RowSizing
            Get
                Return moBag.GetValue("RowSizing", RowSizing.Default)
            End Get
            Set(ByVal value As RowSizing)
                moBag.SetValue("RowSizing", value)
            End Set
        End Property

        Public Property SelectTypeCell() As SelectType
            Get
                Return moBag.GetValue("SelectTypeCell", SelectType.Default)
            End Get
            Set(ByVal value As SelectType)
                moBag.SetValue("SelectTypeCell", value)
            End Set
        End Property

        Public Property SelectTypeCol() As SelectType
            Get
                Return moBag.GetValue("SelectTypeCol", SelectType.Default)
            End Get
            Set(ByVal value As SelectType)
                moBag.SetValue("SelectTypeCol", value)
            End Set
        End Property

        Public Property SelectTypeRow() As SelectType
            Get
                Return moBag.GetValue("SelectTypeRow", SelectType.Default)
            End Get
            Set(ByVal value As SelectType)
                moBag.SetValue("SelectTypeRow", value)
            End Set
        End Property

#End Region

#Region " Styles held only "

        Public Property BorderStyleCardArea() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyleCardArea", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyleCardArea", value)
            End Set
        End Property

        Public Property BorderStyleCell() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyleCell", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyleCell", value)
            End Set
        End Property

        Public Property BorderStyleHeader() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyleHeader", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyleHeader", value)
            End Set
        End Property

        Public Property BorderStyleRow() As UIElementBorderStyle
            Get
                Return moBag.GetValue("BorderStyleRow", UIElementBorderStyle.Default)
            End Get
            Set(ByVal value As UIElementBorderStyle)
                moBag.SetValue("BorderStyleRow", value)
            End Set
        End Property

        Public Property CardSpacing() As Integer
            Get
                Return moBag.GetValue("CardSpacing", -1)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("CardSpacing", value)
            End Set
        End Property

        Public Property CellPadding() As Integer
            Get
                Return moBag.GetValue("CellPadding", -1)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("CellPadding", value)
            End Set
        End Property

        Public Property CellSpacing() As Integer
            Get
                Return moBag.GetValue("CellSpacing", -1)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("CellSpacing", value)
            End Set
        End Property

        Public Property FixedRowIndicator() As FixedRowIndicator
            Get
                Return moBag.GetValue("FixedRowIndicator", FixedRowIndicator.Default)
            End Get
            Set(ByVal value As FixedRowIndicator)
                moBag.SetValue("FixedRowIndicator", value)
            End Set
        End Property

        Public Property FixedRowSortOrder() As FixedRowSortOrder
            Get
                Return moBag.GetValue("FixedRowSortOrder", FixedRowSortOrder.Default)
            End Get
            Set(ByVal value As FixedRowSortOrder)
                moBag.SetValue("FixedRowSortOrder", value)
            End Set
        End Property

        Public Property FixedRowStyle() As FixedRowStyle
            Get
                Return moBag.GetValue("FixedRowStyle", FixedRowStyle.Default)
            End Get
            Set(ByVal value As FixedRowStyle)
                moBag.SetValue("FixedRowStyle", value)
            End Set
        End Property

        Public Property HeaderStyle() As HeaderStyle
            Get
                Return moBag.GetValue("HeaderStyle", HeaderStyle.Default)
            End Get
            Set(ByVal value As HeaderStyle)
                moBag.SetValue("HeaderStyle", value)
            End Set
        End Property

        Public Property MergedCellStyle() As MergedCellStyle
            Get
                Return moBag.GetValue("MergedCellStyle", MergedCellStyle.Default)
            End Get
            Set(ByVal value As MergedCellStyle)
                moBag.SetValue("MergedCellStyle", value)
            End Set
        End Property

        Public Property RowSelectorNumberStyle() As RowSelectorNumberStyle
            Get
                Return moBag.GetValue("RowSelectorNumberStyle", RowSelectorNumberStyle.Default)
            End Get
            Set(ByVal value As RowSelectorNumberStyle)
                moBag.SetValue("RowSelectorNumberStyle", value)
            End Set
        End Property

        ''' <summary>The format dialog lists header styles for it, so it takes a HeaderStyle.</summary>
        Public Property RowSelectorStyle() As HeaderStyle
            Get
                Return moBag.GetValue("RowSelectorStyle", HeaderStyle.Default)
            End Get
            Set(ByVal value As HeaderStyle)
                moBag.SetValue("RowSelectorStyle", value)
            End Set
        End Property

        Public Property RowSelectorWidth() As Integer
            Get
                Return moBag.GetValue("RowSelectorWidth", 0)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("RowSelectorWidth", value)
            End Set
        End Property

        Public Property RowSpacingBefore() As Integer
            Get
                Return moBag.GetValue("RowSpacingBefore", -1)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("RowSpacingBefore", value)
            End Set
        End Property

        Public Property SpecialRowSeparator() As SpecialRowSeparator
            Get
                Return moBag.GetValue("SpecialRowSeparator", SpecialRowSeparator.Default)
            End Get
            Set(ByVal value As SpecialRowSeparator)
                moBag.SetValue("SpecialRowSeparator", value)
            End Set
        End Property

        Public Property SpecialRowSeparatorHeight() As Integer
            Get
                Return moBag.GetValue("SpecialRowSeparatorHeight", -1)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("SpecialRowSeparatorHeight", value)
            End Set
        End Property

#End Region

    End Class

End Namespace
