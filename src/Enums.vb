''' <summary>
''' Shared enumerations for retrieval: content kinds, registered retriever classes, locale
''' requirements, GUI mode and wiki projects. Content types count from 1; the others start at 0 or
''' use flag values.
''' </summary>
Public Enum EnumRetrieverContentTypes
    Text = 1
    Video = 2
    Images = 3
    Sound = 4
    Service = 5
    Any = 6
End Enum

Public Enum RegisteredRetrieverClassesEnum
    Wikipedia = 0
    Wiktionary = 1
    Wikiquote = 2
    YahooSpellingSuggestion = 3
    GoogleTranslate = 4
    GoogleDictionary = 5
    Youtube = 6
    Bliptv = 7
    GoogleImageSearch = 8
    Picasa = 9
    Flickr = 10
    Vimeo = 11
    Veoh = 12
    SoundCloud = 13
End Enum

''' <summary>
''' Each value is a distinct power of two, so several can be Or-ed into one value without clashing.
''' </summary>
Public Enum RetrieverLocaleRequirement
    RequiresSourceLocale = 2
    AutoDeterminesSourceLocale = 4
    FixedSourceLocales = 8
    FixedTargetLocales = 16
    LocaleAgnostic = 32
End Enum

Public Enum PelbenorGuiMode
    Full = 0
    Limited = 1
End Enum

''' <summary>
''' Each member maps to a host suffix in WikimediaUtils._getProjectBaseURL.
''' </summary>
Public Enum WikimediaProjectsEnum
    Wikipedia = 0
    Wiktionary = 1
    Wikiquote = 2
    Lurkmore = 3
End Enum
