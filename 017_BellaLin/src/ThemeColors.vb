' Holds a named set of theme colours and turns it into a custom palette. The application theme is
' found by reflection, through a static ThemeColors property whose name matches the entry
' assembly's name, and it can be replaced through the setter.
Imports ValmeZo

Namespace BellaLin
    Public Class ThemeColors

        ''' <summary>
        ''' Backing cache for ApplicationTheme; it stays Nothing until a lookup succeeds or a value
        ''' is set.
        ''' </summary>
        Private Shared _ApplicationTheme As ThemeColors

        Public Property Main As String
        Public Property Dark As String
        Public Property UltraDark As String
        Public Property Light As String
        Public Property UltraLight As String
        Public Property PaletteName As String
        ''' <summary>
        ''' Static preset that the ApplicationTheme lookup can select when the entry assembly's name
        ''' equals this property's name.
        ''' </summary>
        Public Shared ReadOnly Property SydadexBiblio As ThemeColors = New ThemeColors() With {
            .Main = "#ea078c",
            .Dark = "#b71172",
            .UltraDark = "#7c0c4e",
            .Light = "#ff81cb",
            .UltraLight = "#ffd6ee"
        }

        Public Shared Property ApplicationTheme As ThemeColors

            Get
                ' The cache is filled only when a matching property is found; otherwise Nothing is
                ' returned and the reflection lookup runs again on the next read.
                If _ApplicationTheme Is Nothing Then
                    Dim assemblyName = EntryAssembly.AssemblyName
                    If GetType(ThemeColors).ExistsStaticProperty(assemblyName) Then
                        _ApplicationTheme = GetType(ThemeColors).GetValueStaticProperty(Of ThemeColors)(assemblyName)
                    End If
                End If

                Return _ApplicationTheme
            End Get
            Set(ByVal appTheme As ThemeColors)
                _ApplicationTheme = appTheme
            End Set
        End Property

        Public ReadOnly Property ThemePallette As DevExpress.Xpf.Core.ThemePalette
            Get
                ' A set PaletteName makes this return Nothing, so a custom palette is built only
                ' when no name is given.
                If Not PaletteName Is Nothing Then
                    Return Nothing
                End If

                Dim customPalette = New DevExpress.Xpf.Core.ThemePalette("CustomPalette")

                ' Each empty or Nothing colour string falls back to its built-in hex default
                ' before being parsed into a Color.
                Dim mainColor = System.Windows.Media.ColorConverter.ConvertFromString(Main.IfIsNullOrEmpty("#FFdba33b"))
                Dim darkColor = System.Windows.Media.ColorConverter.ConvertFromString(Dark.IfIsNullOrEmpty("#FFb0822e"))
                Dim ultraDarkColor = System.Windows.Media.ColorConverter.ConvertFromString(UltraDark.IfIsNullOrEmpty("#FF70541e"))
                Dim lightColor = System.Windows.Media.ColorConverter.ConvertFromString(Light.IfIsNullOrEmpty("#FFfccf79"))
                Dim ultraLigth = System.Windows.Media.ColorConverter.ConvertFromString(UltraLight.IfIsNullOrEmpty("#FFfce3b3"))

                ' Dark and UltraDark only colour backstage keys, Main also colours the focused and
                ' hover foreground, and Light and UltraLight colour selection and hover states.
                With customPalette
                    .SetColor("Backstage.Window.Background", mainColor)
                    .SetColor("Focused", mainColor) 'Background del la tab del ribbon seleccionada
                    .SetColor("HoverForeground", mainColor) 'Text de la tab del ribbon seleccionada
                    .SetColor("Backstage.Delimiter", darkColor)
                    .SetColor("Backstage.HoverBackground", darkColor)
                    .SetColor("Backstage.Button.Background", ultraDarkColor)
                    .SetColor("Backstage.Editor.Background", ultraDarkColor)
                    .SetColor("Backstage.Wiondow.Background", ultraDarkColor)
                    .SetColor("Backstage.SelectionBackground", ultraDarkColor)

                    .SetColor("SelectionBackground", lightColor)
                    .SetColor("SelectionBorder", lightColor)

                    .SetColor("HoverBackground", ultraLigth)
                    .SetColor("HoverBorder", ultraLigth)
                End With

                Return customPalette
            End Get
        End Property
    End Class

End Namespace
