''' <summary>
''' Names of HTML elements, grouped as structure, layout and content, and headings; some members are
''' spelled in lower case.
''' </summary>
Public Enum HtmlElementNames

    ' ----------------------
    ' NIVEL ESTRUCTURAL
    ' ----------------------
    Html
    Body
    Head

    ' ----------------------
    ' LAYOUT / CONTENIDO
    ' ----------------------
    Div
    Style
    Script

    Table
    Span
    ul
    li

    ' ----------------------
    ' TITULOS
    ' ----------------------
    h1
    h2
    h3
    h4
    h5
    h6

End Enum
