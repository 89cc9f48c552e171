' Stand-in for Google.API.Translate: the Language enum, with the members Pelbenor maps locales to.
Namespace Google.API.Translate

    Public Enum Language
        Unknown
        Arabic
        Bulgarian
        Catalan
        Chinese
        ChineseSimplified
        ChineseTraditional
        Croatian
        Czech
        Danish
        Dutch
        English
        Estonian
        Filipino
        Finnish
        French
        German
        Greek
        Hebrew
        Hindi
        Hungarian
        Indonesian
        Italian
        Japanese
        Korean
        Latvian
        Lithuanian
        Norwegian
        Persian
        Polish
        Portuguese
        Romanian
        Russian
        Serbian
        Slovak
        Slovenian
        Spanish
        Swedish
        Thai
        Turkish
        Ukrainian
        Vietnamese
    End Enum

End Namespace
