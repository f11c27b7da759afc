''' <summary>
''' Outcome codes that functions return, numbered 0 through 3.
''' </summary>
Public Enum RESULTTYPE
    SUCCESS = 0
    FAILED = 1
    NOPROCESS = 2
    EMPTY = 3
End Enum
