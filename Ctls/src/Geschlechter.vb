''' <summary>
''' Enumeration of three values: maennlich is 0, weiblich 1, saechlich 2.
''' </summary>
Public Enum Geschlechter
    maennlich
    weiblich
    saechlich
End Enum
