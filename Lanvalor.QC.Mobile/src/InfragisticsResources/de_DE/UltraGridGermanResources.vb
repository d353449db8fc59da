' Installs German text for the filter dialog and the row-filter dropdown of every UltraWinGrid by
' overriding the grid's built-in strings by resource key. SetCaptions writes through the shared
' Resources.Customizer, so one call affects all grids in the process, and it should run before any
' filter UI is shown. Keys must match the grid's own resource names exactly, and a misspelled key
' silently leaves the default text in place.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Shared
Namespace InfragisticsResources.de_DE
Public Class UltraGridGermanResources


    Public Shared Sub SetCaptions()
        Dim c As ResourceCustomizer = Infragistics.Win.UltraWinGrid.Resources.Customizer
        c.SetCustomizedString("FilterDialogTitle", "Benutzerdefinierter Filter")
        ' The {0} placeholder is filled in by the grid at runtime, so every translation of this
        ' string must keep it.
        c.SetCustomizedString("FilterDialogApplyLabelText", "Filter basierend auf {0} der folgenden Bedingungen:")
        c.SetCustomizedString("FilterDialogAllComboItem", "Alle")
        c.SetCustomizedString("FilterDialogAnyComboItem", "Beliebig")
        ' The parentheses set these special entries apart from real cell values listed in the same
        ' dropdown.
        c.SetCustomizedString("RowFilterDropDownAllItem", "(Alle)")
        c.SetCustomizedString("RowFilterDropDownBlanksItem", "(Leerer Eintrag)")
        c.SetCustomizedString("RowFilterDropDownCustomItem", "(Benutzerdefiniert)")
        c.SetCustomizedString("RowFilterDropDownNonBlanksItem", "(Eintrag)")
        c.SetCustomizedString("RowFilterDialogBlanksItem", "(Leerer Eintrag)")
        c.SetCustomizedString("RowFilterDialogDBNullItem", "(DBNull)")
        c.SetCustomizedString("RowFilterDialogEmptyTextItem", "(Leerer Text)")
        ' These are the comparison operators offered when a user builds a filter condition.
        c.SetCustomizedString("RowFilterDropDownEquals", "Gleich")
        c.SetCustomizedString("RowFilterDropDownNotEquals", "Nicht gleich")
        c.SetCustomizedString("RowFilterDropDownLessThan", "Kleiner als")
        c.SetCustomizedString("RowFilterDropDownLessThanOrEqualTo", "Kleiner als oder gleich")
        c.SetCustomizedString("RowFilterDropDownGreaterThan", "Größer als")
        c.SetCustomizedString("RowFilterDropDownGreaterThanOrEqualTo", "Größer als oder gleich")
        c.SetCustomizedString("RowFilterDropDownLike", "Wie")
        c.SetCustomizedString("RowFilterDropDownMatch", "Entspricht dem regulären Ausdruck")
        c.SetCustomizedString("RowFilterDropDown_Operator_StartsWith", "Beginnt mit")
        c.SetCustomizedString("RowFilterDropDown_Operator_DoesNotStartWith", "Beginnt nicht mit")
        c.SetCustomizedString("RowFilterDropDown_Operator_Contains", "Beinhaltet")
        c.SetCustomizedString("RowFilterDropDown_Operator_DoesNotContain", "Beinhaltet nicht")
        c.SetCustomizedString("RowFilterDropDown_Operator_EndsWith", "Endet mit")
        c.SetCustomizedString("RowFilterDropDown_Operator_DoesNotEndWith", "Endet nicht mit")
        c.SetCustomizedString("RowFilterDropDown_Operator_DoesNotMatch", "Entspricht nicht")
        c.SetCustomizedString("RowFilterDropDown_Operator_NotLike", "Nicht wie")
        ' The ampersand makes the next letter the keyboard access key (Alt+H, Alt+L, Alt+A), so
        ' these letters must stay distinct within the dialog.
        c.SetCustomizedString("FilterDialogConditionAddButtonText", "&Hinzufügen")
        c.SetCustomizedString("FilterDialogConditionDeleteButtonText", "&Löschen")
        c.SetCustomizedString("FilterDialogCancelButtonText", "&Abbrechen")

    End Sub

End Class
End Namespace
