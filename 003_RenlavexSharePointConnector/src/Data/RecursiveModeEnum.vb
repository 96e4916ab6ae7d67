' Three modes with implicit values FilesOnly 0, Recursive 1, RecursiveAll 2.
Namespace Data
Public Enum RecursiveModeEnum
    FilesOnly
    Recursive
    RecursiveAll
End Enum
End Namespace
