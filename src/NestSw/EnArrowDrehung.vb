Namespace NestSw
''' <summary>
''' Arrow side of a dimension, as the option "Pfeilseite" numbers it (0 to 3).
''' </summary>
Public Enum EnArrowDrehung
    swArrowAuto = 0
    swArrowOutIn = 1
    swArrowInIn = 2
    swArrowInOut = 3
End Enum
End Namespace
