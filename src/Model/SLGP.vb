' Bit flags with one distinct bit each, combinable with Or.
Namespace Model
<Flags()> _
Public Enum SLGP

    SHORTPATH = &H1
    UNCPRIORITY = &H2
    RAWPATH = &H4

End Enum
End Namespace
