' The shell's file-operation code and flags that Recycle hands to SHFileOperation, with the values
' of the Win32 constants (the same as 003's FO_DELETE, FOF_ALLOWUNDO and FOF_NOCONFIRMATION).
Module avwCommon
    Public Enum FileFunc
        FO_DELETE = &H3
    End Enum

    <Flags()> Public Enum FILEOP_FLAGS As Short
        FOF_NOCONFIRMATION = &H10
        FOF_ALLOWUNDO = &H40
    End Enum
End Module
