' Stands in for the ComponentOne controls: the FlexGrid's enumerations.
Namespace C1.Win.C1FlexGrid
    ''' <summary>What a mouse drag selects.</summary>
    Public Enum SelectionModeEnum
        [Default]
        Cell
        CellRange
        Row
    End Enum

    ''' <summary>Whether the current cell gets a focus rectangle.</summary>
    Public Enum FocusRectEnum
        None
        Light
    End Enum

    ''' <summary>When the selection is highlighted.</summary>
    Public Enum HighLightEnum
        Never
        Always
        WithFocus
    End Enum

    ''' <summary>Alignment of a column's text; General puts numbers right and the rest left.</summary>
    Public Enum TextAlignEnum
        LeftCenter
        CenterCenter
        RightCenter
        GeneralCenter
    End Enum

    ''' <summary>Which headers are drawn with the system's visual styles.</summary>
    Public Enum ShowThemedHeadersEnum
        None
        Columns
    End Enum

    ''' <summary>What the mouse pointer highlights when it moves over the grid.</summary>
    Public Enum HoverMode
        None
        Cell
        Row
    End Enum

    ''' <summary>The set of glyphs used for sorting and filtering marks.</summary>
    Public Enum IconsStyle
        Classic
        Flat
    End Enum

    Namespace Util.BaseControls
        ''' <summary>The grid's border.</summary>
        Public Enum BorderStyleEnum
            None
            FixedSingle
            Light3D
        End Enum
    End Namespace
End Namespace
