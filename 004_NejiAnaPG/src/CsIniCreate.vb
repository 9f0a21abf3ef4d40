''' <summary>
''' The INI file beside the program, and its first contents.
''' </summary>
Public Class CsIniCreate

    Public ReadOnly Property INIFILE As String
        Get
            Return System.IO.Path.Combine(GetAppPath(), "NejiAnaPG.ini")
        End Get
    End Property

    Public Function CHECK_INIFILE() As Boolean
        Return System.IO.File.Exists(INIFILE)
    End Function

    ''' <summary>
    ''' Writes the defaults that fmMain_Load reads.
    ''' </summary>
    Public Sub CREATE_INI()
        Dim sDefault(,) As String = {{"CB1", "0"}, {"COLOR1", "0"}, {"COLOR2", "0"}, {"COLOR3", "0"},
            {"PEN1", "0"}, {"PEN2", "0"}, {"PEN3", "0"}, {"LINE1", "0"}, {"LINE2", "0"}, {"LINE3", "3"},
            {"LINE_LENG", "1.3"}, {"CB3", "0"}, {"CB4", "0"}}
        For i As Integer = 0 To sDefault.GetLength(0) - 1
            cIniFile.SetINIString("SYSTEM", sDefault(i, 0), sDefault(i, 1), INIFILE)
        Next
    End Sub

End Class
