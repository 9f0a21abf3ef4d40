''' <summary>
''' The screw-hole command's globals.
''' </summary>
Module MdGlobal

    Public G_PROG_TITLE As String = "ネジ穴作図"
    ''' <summary>
    ''' The INI file that keeps the form's choices (CsIniCreate.INIFILE).
    ''' </summary>
    Public G_INIFILE As String
    ''' <summary>
    ''' The host's user colours Y1 to Y8.
    ''' </summary>
    Public UColor(0 To 7) As Color
    ''' <summary>
    ''' True once fmMain_Load has filled the form.
    ''' </summary>
    Public G_LOAD_S As Boolean = False
    Public cIniFile As New CsIniFile

    Public Function GetAppPath() As String
        ' The folder of this program's assembly.
        Dim appPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        GetAppPath = System.IO.Path.GetDirectoryName(appPath)
    End Function

End Module
