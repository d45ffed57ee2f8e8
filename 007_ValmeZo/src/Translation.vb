Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Class Translation : Implements ITranslation

    ''' <summary>
    ''' Idioma de la traduccion
    ''' </summary>
    Public Property Language As Languages Implements ITranslation.Language

    ''' <summary>
    ''' Valor de la traduccion
    ''' </summary>
    Public Property Translate As String Implements ITranslation.Translate

    ''' <summary>
    ''' El usuario edito el valor o lo automatizo el sistema
    ''' </summary>
    Public Property Automatic As Boolean Implements ITranslation.Automatic

    ''' <summary>
    ''' Almacena un hash del valor original para poder verificar si la traduccion esta actualizada
    ''' En caso de tratarse de un literal almacena su valor para poder detectar cambios
    ''' En caso de tratarse de algun objeto almacena lastchangeedition para comprobar si ha habido cambios
    ''' y la traduccion podria estar obsoleta
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Hash As String Implements ITranslation.Hash

    ''' <summary>
    ''' Set to local time when the instance is created.
    ''' </summary>
    Public Property [Date] As Date = Now() Implements ITranslation.[Date]

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The default language takes no translation; it throws after the fields are assigned.
    ''' </summary>
    Public Sub New(translated As String, hash As String, lang As Languages)
        Me.Translate = translated
        Me.Hash = hash
        Me.Language = lang
        If lang.IsDefaultLanguage Then Throw New NotExpectedException()

    End Sub

    ''' <summary>
    ''' The hash comes from the item, so a later change to the item can mark this translation
    ''' outdated.
    ''' </summary>
    Public Sub New(item As ICommonBusinessItem, translated As String, lang As Languages, isAutomatic As Boolean)
        Me.New(translated, item.TranslationHash, lang)
        Me.Automatic = isAutomatic
    End Sub

End Class
