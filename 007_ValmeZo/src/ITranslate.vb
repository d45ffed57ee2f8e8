''' <summary>
''' Translates text from a source language to a target language, both taken from Languages.
''' </summary>
Public Interface ITranslate

    Function TranslateText(text As String, targetLanguage As Languages, sourceLanguage As Languages) As String

End Interface
