' Copies the grid rows whose cell 13 is true into a DataSet, with one DataTable per group, and
' saves that DataSet as XML in windows-1252. The caller sets SetMyParent, Get_Online_Data_Grid
' (grid, sort column indexes, direction) and Get_Ref_Table_Definition before calling
' CopyGridToXML. Each row's table name is built from the values in its sort columns. GetTable
' creates a table with refdt's schema the first time a name appears and reuses it afterwards.
' Tables stay in the DataSet across calls until Dispose, which also disposes the reference table.
Imports System.Globalization
Imports System.Text
Friend Class clsCopyXML
    Implements IDisposable

#Region " Class Level Variables "

    Private MyParent As frmUVIS
    Private disposed As Boolean = False                     ' To detect redundant calls
    Private CI As CultureInfo = CultureInfo.InvariantCulture
    Private ds As DataSet = Nothing
    Private refdt As DataTable = Nothing
    Private dt As DataTable = Nothing
    Private dr As DataRow = Nothing
    Private dgv As DataGridView = Nothing
    ''' <summary>
    ''' CopyGridToXML reads three entries. An entry below 0 means no sort column at that position.
    ''' </summary>
    Private SortierSpalte() As Integer
    Private IstInverse As Boolean

#End Region

#Region " IDisposable Support "

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Try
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
            If dr IsNot Nothing Then
                dr = Nothing
            End If
            If dt IsNot Nothing Then
                dt.Dispose()
                dt = Nothing
            End If
            If refdt IsNot Nothing Then
                ' The reference definition passed in by the caller is disposed here as well.
                refdt.Dispose()
                refdt = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
            SortierSpalte = Nothing
            SortierSpalte = Nothing
        Catch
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
            Dim ErrorMessage As String = "Class clsCopyXML, " + Caller + ControlChars.CrLf + e.ToString
            MyParent.WriteErrorM(ErrorMessage, e)
        Catch
        End Try
    End Sub

#End Region

#Region " New "

    Friend Sub New()
        ' Diese Eigenschaften müssen gesetzt werden
        ds = New DataSet
        ' The DataSet uses the invariant culture for its locale-sensitive work such as string
        ' comparison.
        ds.Locale = CI
        ds.Locale = CI
        disposed = False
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

    ''' <summary>
    ''' Only stores the grid, sort columns and direction; nothing runs until CopyGridToXML.
    ''' </summary>
    Friend WriteOnly Property Get_Online_Data_Grid(ByVal SortColumns As Integer(), ByVal IsInverse As Boolean) As DataGridView
        Set(ByVal Value As DataGridView)
            IstInverse = IsInverse
            SortierSpalte = SortColumns
            dgv = Value
        End Set
    End Property

    Friend WriteOnly Property Get_Ref_Table_Definition() As DataTable
        Set(ByVal Value As DataTable)
            refdt = Value
        End Set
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

    Friend Function CopyGridToXML(ByVal Pfad As String) As Integer
        Dim con As Integer = 0
        Dim enc As System.Text.Encoding
        Try
            Dim rowfirst As Integer = MyParent.GetFirstTrue(IstInverse, dgv)
            ' A result of -99 from GetFirstTrue ends the export at once with 0, before the wait
            ' cursor or progress bar are touched.
            If rowfirst = -99 Then
                Return con
            End If
            Application.UseWaitCursor = True
            Dim step1 As Integer = 0
            Dim first As Integer = 0
            Dim last As Integer = 0
            Dim i As Integer
            Dim TabName As String
            Dim k As Integer
            MyParent.ToolStripProgressBar1.Minimum = 0
            MyParent.ToolStripProgressBar1.Maximum = dgv.Rows.Count
            MyParent.ToolStripProgressBar1.Value = 0
            MyParent.ToolStripProgressBar1.Visible = True
            MyParent.StatusStrip1.Refresh()
            ' The loop runs from first to last with step step1. With 5 rows, inverse gives
            ' 4,3,2,1,0 and otherwise 0,1,2,3,4.
            If IstInverse Then
                step1 = -1
                first = dgv.Rows.Count - 1
                last = 0
            Else
                step1 = 1
                first = 0
                last = dgv.Rows.Count - 1
            End If
            For i = first To last Step step1
                TabName = String.Empty
                ' SortierSpalte {2, -1, 5} with cells "A" and "B" at indexes 2 and 5 gives "A_B".
                ' With all three at -1 the name stays empty before CheckTabname.
                For k = 0 To 2
                    If SortierSpalte(k) > -1 Then
                        If TabName = String.Empty Then
                            TabName += dgv.Rows(i).Cells(SortierSpalte(k)).Value.ToString
                        Else
                            TabName += "_" + dgv.Rows(i).Cells(SortierSpalte(k)).Value.ToString
                        End If
                    End If
                Next
                TabName = MyParent.CheckTabname(TabName)
                ' Rows whose cell 13 is false are skipped but still move the progress bar.
                If CBool(dgv.Rows(i).Cells(13).Value) Then
                    dt = GetTable(TabName)
                    dr = dt.NewRow
                    Dim j As Integer
                    ' Cells are copied by position, so the grid's leading columns must match
                    ' refdt's column order. DBNull cells leave the new row's default value.
                    For j = 0 To dt.Columns.Count - 1
                        If dgv.Rows(i).Cells(j).Value IsNot System.DBNull.Value Then
                            dr(j) = dgv.Rows(i).Cells(j).Value
                        End If
                    Next
                    dt.Rows.Add(dr)
                    con += 1
                End If
                If MyParent.ToolStripProgressBar1.Value < MyParent.ToolStripProgressBar1.Maximum Then
                    MyParent.ToolStripProgressBar1.Value += 1
                Else
                    MyParent.ToolStripProgressBar1.Value = 0
                End If
                MyParent.StatusStrip1.Refresh()
            Next
            enc = System.Text.Encoding.GetEncoding("windows-1252")
            ' The whole DataSet is written, including tables filled by earlier calls on this
            ' instance. The same encoding is then passed to XML_Insert_Encoding.
            MyParent._Writer.DS_Save_XML(Pfad, ds, enc)
            MyParent._Writer.XML_Insert_Encoding(Pfad, enc)
            Application.UseWaitCursor = False
        Catch ex As Exception
            WriteError("Function CopyGridToXML, Pfad = " + Pfad, ex)
            ' On any error the count is 0, though rows already added remain in the DataSet.
            con = 0
            Application.UseWaitCursor = False
        End Try
        MyParent.StatusStrip1.Refresh()
        Return con
    End Function

#End Region

#Region " Private Functions and Subs "

    Private Function GetTable(ByVal TabName As String) As DataTable
        Try
            If Not ds.Tables.Contains(TabName) Then
                ' Clone copies refdt's columns and constraints but none of its rows.
                dt = refdt.Clone
                dt.TableName = TabName
                ds.Tables.Add(dt)
            End If
        Catch ex As Exception
            WriteError("Function GetTable, TabName = " + TabName, ex)
        End Try
        ' When creating the table failed, the error is logged and this lookup returns Nothing, so
        ' the caller's NewRow throws into its own Catch.
        Return ds.Tables(TabName)
    End Function

#End Region

End Class
