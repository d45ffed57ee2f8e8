' Special column names, each mapped to fixed text: item and order in lowercase, Id and IdParent as
' written.
Imports Sydadex.Sql

Public Enum SpecialColumnNames
    <NonTranslatableDescription("item")> Item
    <NonTranslatableDescription("order")> Order
    <NonTranslatableDescription("Id")> Id
    <NonTranslatableDescription("IdParent")> IdParent
End Enum
