' Stands in for the ComponentOne controls: the visual styles of the input controls.
Namespace C1.Win.C1Input
    ''' <summary>The look of an input control; src names UXTheme (5) as the base style and Office2010Black (6) as the style.</summary>
    Public Enum VisualStyle
        Custom = 0
        UXTheme = 5
        Office2010Black = 6
    End Enum
End Namespace
