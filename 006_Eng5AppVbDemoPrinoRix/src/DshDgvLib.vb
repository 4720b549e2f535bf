' Stands in for the grid helper library DshDgvLib (DshDgvLib64.dll), which is not in the tree.
' Only the members class_dgv_*.vb and formDgv.vb call, written from those callers.
Imports System.IO

Namespace Global.DshDgvLib

    ''' <summary>
    ''' Fills a DataGridView with a fixed number of text columns and rows (column, row order as
    ''' the callers pass them).
    ''' </summary>
    Public Class DshDgv
        Private dgv As DataGridView
        Private n_clm As Integer
        Private n_row As Integer
        Private char_size As Integer
        Private row_height As Integer
        Private max_visible_row As Integer
        Private back_color As Color = Color.White
        Private fore_color As Color = Color.Black

        Public Sub InitSet(ByVal dgv As DataGridView, ByVal n_clm As Integer, ByVal n_row As Integer, ByVal char_size As Integer, ByVal row_height As Integer, ByVal max_visible_row As Integer)
            Me.dgv = dgv
            Me.n_clm = n_clm
            Me.n_row = n_row
            Me.char_size = char_size
            Me.row_height = row_height
            Me.max_visible_row = max_visible_row
            dgv.Columns.Clear()
            dgv.ColumnCount = n_clm
            dgv.RowHeadersVisible = False
            dgv.AllowUserToAddRows = False
            dgv.ReadOnly = True
        End Sub

        ' clm_size is in characters; each column gets clm_size * char_size pixels.
        Public Sub SetHeaderColumnSize(ByVal clm_size() As Integer, ByVal header() As String)
            For i As Integer = 0 To n_clm - 1
                dgv.Columns(i).HeaderText = header(i)
                dgv.Columns(i).Width = clm_size(i) * char_size
                dgv.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End Sub

        Public Sub SetColumnAlignment(ByVal align_list() As DataGridViewContentAlignment)
            For i As Integer = 0 To n_clm - 1
                dgv.Columns(i).DefaultCellStyle.Alignment = align_list(i)
            Next
        End Sub

        Public Sub SetColumnHeaderBackColor(ByVal c As Color)
            dgv.EnableHeadersVisualStyles = False
            dgv.ColumnHeadersDefaultCellStyle.BackColor = c
        End Sub

        Public Sub SetColor(ByVal back As Color, ByVal fore As Color)
            back_color = back
            fore_color = fore
        End Sub

        ' Creates the rows set by InitSet, empty, in the colours set by SetColor.
        Public Sub Draw()
            dgv.Rows.Clear()
            If n_row > 0 Then dgv.Rows.Add(n_row)
            dgv.DefaultCellStyle.BackColor = back_color
            dgv.DefaultCellStyle.ForeColor = fore_color
            For Each r As DataGridViewRow In dgv.Rows
                r.Height = row_height
            Next
        End Sub

        Public Sub SetColumnColor(ByVal clm As Integer, ByVal back As Color, ByVal fore As Color)
            dgv.Columns(clm).DefaultCellStyle.BackColor = back
            dgv.Columns(clm).DefaultCellStyle.ForeColor = fore
        End Sub

        Public Sub PutCellData(ByVal clm As Integer, ByVal row As Integer, ByVal data As String)
            dgv.Rows(row).Cells(clm).Value = data
        End Sub

        Public Sub PutRowData(ByVal row As Integer, ByVal data() As String)
            For i As Integer = 0 To n_clm - 1
                dgv.Rows(row).Cells(i).Value = data(i)
            Next
        End Sub

        Public Sub ClearAllData()
            For Each r As DataGridViewRow In dgv.Rows
                For Each c As DataGridViewCell In r.Cells
                    c.Value = Nothing
                Next
            Next
        End Sub

        ' Sizes the grid to its columns and up to max_visible_row rows, and the form around it
        ' (margin pixels on each side). fit_width / fit_height choose which sides of the form follow.
        Public Sub AdjustFormSize(ByVal f As Form, ByVal margin As Integer, ByVal top_margin As Integer, ByVal fit_width As Boolean, ByVal fit_height As Boolean)
            Dim w As Integer = 0
            For Each c As DataGridViewColumn In dgv.Columns
                w += c.Width
            Next
            Dim rows As Integer = Math.Min(n_row, max_visible_row)
            dgv.Width = w + margin + SystemInformation.VerticalScrollBarWidth
            dgv.Height = dgv.ColumnHeadersHeight + rows * row_height + margin
            dgv.Left = margin
            If fit_width Then f.ClientSize = New Size(dgv.Right + margin, f.ClientSize.Height)
            If fit_height Then f.ClientSize = New Size(f.ClientSize.Width, dgv.Bottom + top_margin + margin)
        End Sub
    End Class

    ''' <summary>
    ''' Writes a grid to an HTML table and shows it.
    ''' </summary>
    Public Class DshDgvHtml
        ' Asks for the file to write, offering fname; "" when the user cancels.
        Public Shared Function InputHtmFileName(ByVal fname As String) As String
            Using dlg As New SaveFileDialog()
                dlg.FileName = fname
                dlg.Filter = "HTML (*.html)|*.html|All (*.*)|*.*"
                If dlg.ShowDialog() <> DialogResult.OK Then Return ""
                Return dlg.FileName
            End Using
        End Function

        ' msg holds the heading fields separated by Chr(0): title, then label / value pairs.
        Public Shared Sub MakeHtmlFile(ByVal dgv As DataGridView, ByVal fname As String, ByVal msg As String)
            Dim hdr() As String = msg.Split(Chr(0))
            Using w As New StreamWriter(fname, False, System.Text.Encoding.UTF8)
                w.WriteLine("<html><head><meta charset=""utf-8""><title>" & enc(hdr(0)) & "</title></head><body>")
                w.WriteLine("<h3>" & enc(hdr(0)) & "</h3>")
                For i As Integer = 1 To hdr.Length - 2 Step 2
                    w.WriteLine("<p>" & enc(hdr(i)) & " : " & enc(hdr(i + 1)) & "</p>")
                Next
                w.WriteLine("<table border=""1"" cellspacing=""0""><tr>")
                For Each c As DataGridViewColumn In dgv.Columns
                    w.Write("<th>" & enc(c.HeaderText) & "</th>")
                Next
                w.WriteLine("</tr>")
                For Each r As DataGridViewRow In dgv.Rows
                    w.Write("<tr>")
                    For Each c As DataGridViewCell In r.Cells
                        w.Write("<td>" & enc(If(c.Value Is Nothing, "", c.Value.ToString())) & "</td>")
                    Next
                    w.WriteLine("</tr>")
                Next
                w.WriteLine("</table></body></html>")
            End Using
        End Sub

        Public Shared Sub ShowHtml(ByVal fname As String)
            Process.Start(fname)
        End Sub

        Private Shared Function enc(ByVal s As String) As String
            Return System.Net.WebUtility.HtmlEncode(s)
        End Function
    End Class

End Namespace
