Imports System.IO

''' <summary>
''' Values shared by the whole program.
''' </summary>
Public Module VariabiliGlobali

    ''' <summary>
    ''' Full path of the tray icon, copied beside the program.
    ''' </summary>
    Public ReadOnly FileIco As String = Path.Combine(AppContext.BaseDirectory, "InfoIP.ico")

End Module
