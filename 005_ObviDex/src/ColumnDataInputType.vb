Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' None is 0 and matches the declared default of ISydadexQueryColumn.DataInputType.
''' </summary>
Public Enum ColumnDataInputType
    <Description(GetType(Language.Literals), "WithoutDataInput")> None
    <Description(GetType(Language.Literals), "ManualEntry")> FreeText
    <Description(GetType(Language.Literals), "DropDownSelector")> LovCombobox
    <Description(GetType(Language.Literals), "PopupWindow")> LovWindow
    <Description(GetType(Language.Literals), "CustomPopupWindow")> SqlWindow
End Enum
