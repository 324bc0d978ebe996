''' <summary>
''' Five change scopes with fixed integer values, Task as 0 through Equipment as 4.
''' </summary>
Public Enum Estimate_Change
    Task = 0
    All = 1
    Material = 2
    Labour = 3
    Equipment = 4
End Enum
