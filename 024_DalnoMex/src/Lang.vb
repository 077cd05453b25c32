''' <summary>
''' Language codes: 0 is KEY and 1 to 10 are named languages. END_OF_LANGUAGE is 11, and ALL through
''' Italian follow at 12 to 17.
''' </summary>
Public Enum Lang
    KEY = 0
    ENGLISH = 1
    SPANISH = 2
    POLISH = 3
    CHINESE = 4
    HEBREW = 5
    RUSSIAN = 6
    PORTUGUESE = 7
    JAPANESE = 8
    KOREAN = 9
    ROMANIAN = 10
    END_OF_LANGUAGE
    ALL
    Arabic
    Czech
    French
    German
    Italian
    eng = ENGLISH
    L_en_En = ENGLISH
    HEB = HEBREW
End Enum
