Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' A form or control that sets its captions from the language file.
    ''' </summary>
    Public Interface ILanguage
        Sub ApplyLanguageSettings()
    End Interface

End Namespace
