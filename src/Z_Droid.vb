' The module stands in a namespace of its own, imported by the project, so that System.IO.Path
' keeps its name in the files that import System.IO (a module of the root namespace would win).
Namespace Estado

    ''' <summary>
    ''' State shared by the main window and the settings dialog: the located company, the
    ''' configured folders and the database being built.
    ''' </summary>
    Module Z_Droid
        Public Path As String = ""
        Public Direc As String = ""
        Public DirExe As String = ""
        Public Comun As String = ""
        Public NameEmp As String = ""
        Public direcDroid As String = ""
        Public NumberReg As String = ""
        Public ModuloEXE_operation As String = ""
        Public TheEnd As Integer

        ''' <summary>The number a field's text holds, 0 when it holds none.</summary>
        Public Function DatNumeric(texto As String) As Double
            If IsNumeric(texto) Then Return CDbl(texto)
            Return 0
        End Function

        ' moverForm drags the borderless window through user32, which only Windows has.
        Public Declare Function ReleaseCapture Lib "user32" () As Integer
        Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (hWnd As IntPtr, wMsg As Integer, wParam As Integer, lParam As Integer) As Integer
    End Module

End Namespace
