''' <summary>
''' Attaches to an already running drawing application through COM and, on a Button1 click,
''' processes every entity that DB.FindEntAll returns. Each entity is processed on its own: the
''' selection is cleared, only that entity is selected, and DB.CmdSseprSymb is called. After the
''' loop the document is redrawn once and its operation mode is reset. Only the application object
''' is released with ReleaseComObject; the document and DB references are just set to Nothing.
''' </summary>
Public Class Form1
    '****************************************************************************
    'APIの宣言
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function MoveWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    Private Const GWL_HWNDPARENT = -8
    '****************************************************************************
    'MDRAFアプリケーションのクラス名

    Private MDRAFCLASS As String = "MDSpt04MainClass"
    Private MDRAFCLASS2 As String = "MDSpt04MainClassOLE"
    Private InsertFile As String
    Private F_Wari As Boolean
    Const PI As Double = 3.14159265358973
    '****************************************************************************
    Public Function GetAppObj() As Object
        ' GetObject with no path attaches to an instance that is already running rather than
        ' starting one, and it raises an error if none is registered.
        GetAppObj = GetObject(, "MDrafWin.Application")
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim m_AppObj As Object
        Dim DB As Object

        'MDraf起動
        m_AppObj = GetAppObj()

        'ドキュメントオブジェクト取得
        Dim m_DocObj = m_AppObj.ActiveDocument

        'DBオブジェクト取得
        DB = m_DocObj.DB

        Dim EntAttr As Object
        Dim EntIdx As Object

        EntAttr = DB.NewEntAttr
        EntIdx = DB.NewIndexArray

        Dim Cnt As Integer
        ' FindEntAll fills EntIdx and returns a count, and the loop below reads EntIdx.GetAt(0)
        ' through GetAt(Cnt - 1); a count of zero skips the loop entirely.
        Cnt = DB.FindEntAll(EntIdx, EntAttr, 99)

        Dim i As Integer
        Dim IdxNo As Integer
        Dim mEnt As Object
        Dim RSLT As Boolean

        IdxNo = -1
        If Cnt > 0 Then
            For i = 0 To Cnt - 1
                IdxNo = EntIdx.GetAt(i)
                mEnt = DB.GetEntObjAt(IdxNo)

                ' Clearing the selection first makes CmdSseprSymb act on this one entity only, not
                ' on entities left selected by earlier passes.
                DB.SelOffAll()
                RSLT = DB.SelOnEnt(IdxNo)

                If RSLT Then
                    Dim RTN As Boolean
                    RTN = DB.CmdSseprSymb()

                End If
            Next i
        End If
        ' Redrawing happens once after all entities are handled, not once per entity.
        m_DocObj.ReDrawAll()

        m_DocObj.OpToDefault()
        DB = Nothing
        m_DocObj = Nothing

        ' ReleaseComObject drops the wrapper's hold on the application instance at once instead of
        ' waiting for garbage collection.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(m_AppObj)
        m_AppObj = Nothing
    End Sub

End Class
