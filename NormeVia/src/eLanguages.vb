''' <summary>
''' Language ids of GetLocalTranslation: English (0) is the text as written; the other ids are the
''' language columns of the translations.
''' </summary>
Public Enum eLanguages
    English = 0
End Enum
