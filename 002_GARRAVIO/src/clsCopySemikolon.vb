''' <summary>
''' Exports the rows of a DataTable as semicolon-separated text: a header line of trimmed column
''' names, then one line per row whose value at index 13 is true. Any column named "deleted" is left
''' out of both. The caller sets SetMyParent, Save_To_File, Append_Text and Inverse_Rows first, then
''' reads Set_Export_Table, which stores the table, runs the export and returns the number of data
''' lines. The constructor switches the current thread to en-US culture, and Dispose restores the
''' saved culture and disposes the table. Progress shows on the parent form's status strip, and the
''' text goes to the parent's writer in windows-1252.
''' </summary>
Friend Class clsCopySemikolon
    Implements IDisposable

#Region " Class Level Variables "

    Private MyParent As frmUVIS
    Private disposed As Boolean = False                     ' To detect redundant calls
    Private ThisThread As System.Threading.Thread = Nothing
    Private OriginalCulture As System.Globalization.CultureInfo = Nothing
    Private ExRow As DataRow = Nothing
    Private ExTable As DataTable = Nothing
    Private Speicherort As String = String.Empty
    Private AppendText As Boolean = False
    Private InverseRows As Boolean = False

#End Region

#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposed ends up True whether disposing is True or False and even when CleanUp
            ' throws, so a second call does nothing.
            If Not Me.disposed Then
                If disposing Then
                    Try
                        CleanUp()
                        Me.disposed = True
                    Catch ex As Exception
                    End Try
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            WriteError("Overridable Overloads Sub Dispose, disposing = " + disposing.ToString, ex)
        End Try
    End Sub

    Private Sub CleanUp()
        Try
            Application.UseWaitCursor = False
            ' Undoes the en-US switch made in New, on the thread that built this object.
            ThisThread.CurrentCulture = OriginalCulture
            ExRow = Nothing
            If ExTable IsNot Nothing Then
                ' The table handed to Set_Export_Table is disposed here, so the caller must not
                ' use it after disposing this object.
                ExTable.Dispose()
                ExTable = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    Friend Overloads Sub Dispose() Implements IDisposable.Dispose
        Try
            Dispose(True)
            GC.SuppressFinalize(Me)
        Catch ex As Exception
            WriteError("Overloads Sub Dispose", ex)
        End Try
    End Sub

#End Region

#Region " Private Error Sub "

    Private Sub WriteError(ByVal Caller As String, ByVal e As System.Exception)
        ' Schreibt Fehler in Datei
        Try
            Dim ErrorMessage As String = "Class clsCopySemikolon, " + Caller + ControlChars.CrLf + e.ToString
            ' Logging goes through the parent form. Any failure here is swallowed so error
            ' reporting never throws, including when MyParent is still Nothing.
            MyParent.WriteErrorM(ErrorMessage, e)
        Catch
        End Try
    End Sub

#End Region

#Region " New "

    Friend Sub New()
        ' Diese Eigenschaften müssen gesetzt werden
        Try
            ThisThread = System.Threading.Thread.CurrentThread
            OriginalCulture = ThisThread.CurrentCulture
            disposed = False
            ' Under en-US, cell values are turned into text in en-US form, for example a decimal
            ' 1.5 is written with a point.
            ThisThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        Catch ex As Exception
            WriteError("Sub New", ex)
        End Try
    End Sub

#End Region

#Region " Class Level Properties "

#Region " Set / Get Properties "

    Friend Property SetMyParent() As frmUVIS
        ' Diese Eigenschaft muss gesetzt werden
        Get
            Return MyParent
        End Get
        Set(ByVal Value As frmUVIS)
            MyParent = Value
        End Set
    End Property

    Friend WriteOnly Property Save_To_File() As String
        ' Diese Eigenschaft muss gesetzt werden
        Set(ByVal Value As String)
            Speicherort = Value
        End Set
    End Property

    Friend WriteOnly Property Append_Text() As Boolean
        ' Diese Eigenschaft muss gesetzt werden
        Set(ByVal Value As Boolean)
            AppendText = Value
        End Set
    End Property

    Friend WriteOnly Property Inverse_Rows() As Boolean
        ' Diese Eigenschaft muss gesetzt werden
        Set(ByVal Value As Boolean)
            InverseRows = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property is what runs the export, so SetMyParent and the other setters must be
    ''' set before it. An empty table returns 0 without touching the form or the file.
    ''' </summary>
    Friend ReadOnly Property Set_Export_Table(ByVal exdt As DataTable) As Integer
        ' Diese Eigenschaft muss gesetzt werden
        Get
            ExTable = exdt
            If ExTable.Rows.Count > 0 Then
                Return CopyToSemikolon()
            End If
            Return 0
        End Get
    End Property

#End Region

#Region " Get Properties "

    Friend ReadOnly Property IsDisposed() As Boolean
        ' hole bool whether the Object Is disposed
        Get
            Return Me.disposed
        End Get
    End Property

#End Region

#End Region

#Region " Public Functions and Subs "

    Private Function CopyToSemikolon() As Integer
        Dim con As Integer = 0
        Try
            Application.UseWaitCursor = True
            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Maximum = ExTable.Rows.Count
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True
            MyParent.StatusStrip1.Refresh()
            Dim sb As New System.Text.StringBuilder(50000)
            Dim text As String = String.Empty
            Dim i As Integer
            For i = 0 To ExTable.Columns.Count - 1
                ' Columns A, deleted, B give "A;B;" here, and the step below cuts this to "A;B"
                ' plus CrLf.
                If ExTable.Columns(i).ColumnName <> "deleted" Then
                    sb.Append(ExTable.Columns(i).ColumnName.ToString.Trim + ";")
                End If
            Next
            ' Rebuilding the buffer from all but its last character removes the trailing
            ' semicolon. If every column is named "deleted" the buffer is empty, Substring throws
            ' and the outer Catch returns 0.
            text = sb.ToString.Substring(0, sb.Length - 1) + ControlChars.CrLf
            sb.Remove(0, sb.ToString.Length)
            sb.Append(text)
            Dim first As Integer = 0
            Dim last As Integer = ExTable.Rows.Count - 1
            Dim step1 As Integer = 1
            ' Inverse order walks from the last row down to index 0, e.g. 2,1,0 for three rows.
            If InverseRows Then
                first = ExTable.Rows.Count - 1
                last = 0
                step1 = -1
            End If
            Dim j As Integer
            Dim k As Integer
            For k = first To last Step step1
                ExRow = ExTable.Rows(k)
                If CBool(ExRow(13)) Then
                    For j = 0 To ExRow.ItemArray.GetUpperBound(0)
                        If ExTable.Columns(j).ColumnName <> "deleted" Then
                            ' DBNull leaves the field empty but its separator is still written, so
                            ' fields stay aligned. Values " x " and DBNull in columns A and B give
                            ' "x;;", and after the cut below "x;".
                            If ExRow(j) IsNot System.DBNull.Value Then
                                sb.Append(ExRow(j).ToString.Trim)
                            End If
                            sb.Append(";")
                        End If
                    Next
                    text = sb.ToString.Substring(0, sb.Length - 1) + ControlChars.CrLf
                    sb.Remove(0, sb.ToString.Length)
                    sb.Append(text)
                    con += 1
                End If
                ' Maximum is the row count, and the bar steps once per row, exported or not.
                If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                    MyParent.ToolStripProgressBar1.Value += 1
                Else
                    MyParent.ToolStripProgressBar1.Value = 0
                End If
                MyParent.StatusStrip1.Refresh()
            Next
            Try
                ' An empty path writes nothing, yet the count of built lines is still returned.
                If Speicherort <> String.Empty Then
                    If AppendText And System.IO.File.Exists(Speicherort) Then
                        ' Two CrLf pairs leave an empty line between the existing content and the
                        ' appended block, which carries its own header line.
                        MyParent._Writer.SaveText(ControlChars.CrLf + ControlChars.CrLf + sb.ToString, Speicherort, IO.FileMode.Append, System.Text.Encoding.GetEncoding("windows-1252"))
                    Else
                        If System.IO.File.Exists(Speicherort) Then
                            ' An existing file is first kept as a ".old" copy, then replaced by a
                            ' new one.
                            MoveFile()
                        End If
                        MyParent._Writer.SaveText(sb.ToString, Speicherort, IO.FileMode.Create, System.Text.Encoding.GetEncoding("windows-1252"))
                    End If
                End If
            Catch ex As Exception
                WriteError("Sub CopyToSemikolon, Exception 1", ex)
                ' A failed save reports 0 lines even though they were built.
                con = 0
            End Try
            Application.UseWaitCursor = False
            MyParent.ToolStripProgressBar1.Visible = False
            Return con
        Catch ex As Exception
            WriteError("Sub CopyToSemikolon, Exception 2", ex)
            con = 0
            MyParent.ToolStripProgressBar1.Visible = False
            Application.UseWaitCursor = False
        End Try
        Application.UseWaitCursor = False
        MyParent.ToolStripProgressBar1.Visible = False
        MyParent.StatusStrip1.Refresh()
        Return con
    End Function

    Private Sub MoveFile()
        Try
            'Schreibt vorhandene Datei um
            Dim temp As String = Speicherort + ".old"
            ' File.Copy does not overwrite, so when a ".old" file already exists it throws and the
            ' error is logged. The original then stays, and the Create mode in the caller
            ' overwrites it.
            System.IO.File.Copy(Speicherort, temp)
            System.IO.File.Delete(Speicherort)
        Catch ex As Exception
            WriteError("Sub MoveFile, Speicherort = " + Speicherort, ex)
        End Try
    End Sub

#End Region

End Class
