#Region "Imports"

Imports Sydadex.Sql
Imports ValmeZo.Language

#End Region

#Region "Enumeradores"

''' <summary>
''' Determina el tipo de llamada que se ejecuta cuando se invoca un hipervínculo
''' </summary>
Public Enum HyperlinkMode
    <Description(GetType(Literals), NameOf(Literals.OpenBrowser))>
    Browser
    ''' <summary>
    ''' Get is a Visual Basic keyword, so GET needs brackets while POST does not. Browser is 0,
    ''' the value of an unset field.
    ''' </summary>
    <Description(GetType(Literals), NameOf(Literals.GetCall))>
    [GET]
    <Description(GetType(Literals), NameOf(Literals.PostCall))>
    POST
End Enum

#End Region
