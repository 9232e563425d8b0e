''' <summary>
''' Four address verdicts, from Good through ProbablyGreylisted and ProbablyBad to Bad.
''' </summary>
Enum AddressStatus
    Good
    ProbablyGreylisted
    ProbablyBad
    Bad
End Enum
