''' <summary>
''' Shows a text table supplied by the caller in an editable grid and can save the grid as a CSV
''' file. The caller must fill TXBASE, indexed as (column, row), and set CX and CY before the form
''' loads, because Load builds the grid from them. Rows are added from the highest row index down to
''' row 0. The first row added is dropped if it is blank, and the last column is dropped if it is
''' blank in every row. flg is False after Load and turns True only once a CSV has been written, so
''' the caller can read it after the form closes.
''' </summary>
Public Class fmMain

    Public TXBASE(,) As String
    Public CX As Integer
    Public CY As Integer
    Public flg As Boolean

    ''' <summary>
    ''' Columns are headed 1 to CX. The rows are reversed: with CY = 3, grid rows 0, 1 and 2 hold
    ''' TXBASE rows 2, 1 and 0.
    ''' </summary>
    Sub Gridview()

        For J As Integer = 0 To CX - 1
            Dim textColumn As New DataGridViewTextBoxColumn
            textColumn.HeaderText = (J + 1).ToString 'ヘッダのテキスト
            textColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            textColumn.ReadOnly = False
            DataGridView1.Columns.Add(textColumn)
        Next

        For J As Integer = CY - 1 To 0 Step -1

            Dim CELLVAL(0 To CX - 1) As String
            For K As Integer = 0 To CX - 1
                CELLVAL(K) = TXBASE(K, J)
            Next
            ' Only the row with index CY - 1 is tested for content, and it is skipped if every
            ' cell is Nothing or whitespace; blank rows further down are always kept.
            If J = CY - 1 Then
                Dim F_HasText As Boolean = False
                For M As Integer = 0 To CELLVAL.Length - 1
                    If (CELLVAL(M) IsNot Nothing) AndAlso CELLVAL(M).Trim <> "" Then
                        F_HasText = True
                        Exit For
                    End If
                Next
                If F_HasText Then
                    DataGridView1.Rows.Add(CELLVAL)
                End If
            Else
                DataGridView1.Rows.Add(CELLVAL)
            End If
        Next

        '必要のない列を消す
        Dim flag As Boolean = False
        ' Scans the last column of every row and stops at the first cell with non-blank text.
        For J As Integer = 0 To DataGridView1.Rows.Count - 1
            Dim DAN As Integer = DataGridView1.ColumnCount - 1
            Dim CELLVAL As String = ""
            If DataGridView1.Rows(J).Cells(DAN).Value Is Nothing Then
                CELLVAL = ""
            Else
                CELLVAL = DataGridView1.Rows(J).Cells(DAN).Value.ToString
            End If
            If CELLVAL.Trim <> "" Then
                flag = True
                Exit For
            End If
        Next
        ' Removes at most one column, even when the columns before it are also empty.
        If flag = False Then
            Dim DAN As Integer = DataGridView1.ColumnCount - 1
            DataGridView1.Columns.RemoveAt(DAN)
        End If

    End Sub

    Private Sub fmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resets the export flag so that a value left from an earlier use of this form cannot
        ' report a save that did not happen.
        flg = False
        Gridview()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'CSVファイルの保存場所を指定する
        If SFD1.ShowDialog() = DialogResult.OK Then

            Dim FN As String = SFD1.FileName
            ' Deleting the old file first means no content from the previous file can survive into
            ' the new one.
            If IO.File.Exists(FN) Then
                IO.File.Delete(FN)
            End If

            'ファイルをオープンする
            Dim FileNumber As Integer = FreeFile()
            ' OpenMode.Output creates the file for writing; each PrintLine call below adds one
            ' line with a line ending.
            FileOpen(FileNumber, SFD1.FileName, OpenMode.Output)

            '行数分スキャン
            For J As Integer = 0 To DataGridView1.Rows.Count - 1

                '行毎のバッファ
                Dim LineTemp As String = ""

                'セルの数分スキャン
                For I As Integer = 0 To DataGridView1.Columns.Count - 1

                    ' An empty cell becomes an empty field, and a comma follows every column but
                    ' the last. For example, "A", Nothing, "C" gives "A,,C". A cell with a comma
                    ' or a double quote is quoted, its quotes doubled: a,"b" gives "a,""b""".
                    If DataGridView1.Rows(J).Cells(I).Value IsNot Nothing Then
                        Dim CELLTX As String = DataGridView1.Rows(J).Cells(I).Value.ToString
                        If CELLTX.Contains(",") OrElse CELLTX.Contains("""") Then
                            CELLTX = """" & CELLTX.Replace("""", """""") & """"
                        End If
                        LineTemp = LineTemp & CELLTX

                        'コンマ区切り
                        If I <> DataGridView1.Columns.Count - 1 Then
                            LineTemp = LineTemp & ","
                        End If

                        '最終列でなければコンマ格納
                    ElseIf I <> DataGridView1.Columns.Count - 1 Then
                        LineTemp = LineTemp & ","
                    End If

                Next


                ' Line breaks inside cells are stripped after quoting so that each grid row stays
                ' on one file line; a cell holding "a", CR, LF, "b" is written as "ab".
                LineTemp = LineTemp.Replace(vbCr, "")
                LineTemp = LineTemp.Replace(vbLf, "")

                'バッファをファイルに書き込む
                PrintLine(FileNumber, LineTemp)

            Next

            'ファイルをクローズする
            FileClose(FileNumber)

            MsgBox("CSVが出力されました", MsgBoxStyle.Information, "カスタムコマンド")
            ' Set only on this path, after FileClose, so that cancelling the dialog leaves flg
            ' False.
            flg = True
            Close()

        End If
    End Sub
End Class
