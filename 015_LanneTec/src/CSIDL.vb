''' <summary>
''' Shell special-folder ids (CSIDL values) that UCExplorerBrowser asks the shell for, to get the
''' icon and display name of its permanent tree roots. The numbers are the shell's own; the
''' framework's Environment.SpecialFolder uses the same numbers (Desktop 0, Personal/MyDocuments 5,
''' MyComputer 17).
''' </summary>
Public Enum CSIDL As Integer
    CSIDL_DESKTOP = &H0
    CSIDL_MYDOCUMENTS = &H5
    CSIDL_DRIVES = &H11
End Enum
