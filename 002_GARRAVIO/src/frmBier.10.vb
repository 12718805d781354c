' Builds an in-memory table of measurement results, one row per sample, holding four readings, a
' result with remark, up to six extra values, a delta, timestamp, operator and dilution factor.
' CreateDataTable must run before FillExRow, because FillExRow writes into the shared ExTable and
' ExRow fields. FillExRow pulls its remaining data from form controls, the dilution field, the
' Cyclamat, Eisen and Kupfer arrays and MyParent. Both methods log exceptions through WriteError
' instead of rethrowing them.
Imports System.Data.OracleClient
Imports System.Math
Imports Microsoft.Office.Interop

Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form
#Region "Deklarationen"

#End Region

    ''' <summary>
    ''' Creates a fresh table on each call, so any rows from an earlier run are dropped.
    ''' </summary>
    Private Sub CreateDataTable()
        Try
            ExTable = New DataTable()
            ExTable.Locale = CI

            'Fülle die Columns
            ExTable.Columns.Add("Index", Type.GetType("System.Int32"))
            ExTable.Columns.Add("Sample", Type.GetType("System.String"))
            ExTable.Columns.Add("E1", Type.GetType("System.Double"))
            ExTable.Columns.Add("E2", Type.GetType("System.Double"))
            ExTable.Columns.Add("E3", Type.GetType("System.Double"))
            ExTable.Columns.Add("E4", Type.GetType("System.Double"))
            ExTable.Columns.Add("Result", Type.GetType("System.Double"))
            ExTable.Columns.Add("Remark", Type.GetType("System.String"))

            ' ES1 to ES6 hold the second element of each entry in the chosen test's array, and
            ' stay zero for other tests.
            ExTable.Columns.Add("ES1", Type.GetType("System.Double"))
            ExTable.Columns.Add("ES2", Type.GetType("System.Double"))
            ExTable.Columns.Add("ES3", Type.GetType("System.Double"))
            ExTable.Columns.Add("ES4", Type.GetType("System.Double"))
            ExTable.Columns.Add("ES5", Type.GetType("System.Double"))
            ExTable.Columns.Add("ES6", Type.GetType("System.Double"))
            ExTable.Columns.Add("Delta", Type.GetType("System.Double"))

            ExTable.Columns.Add("Date", Type.GetType("System.String"))
            ExTable.Columns.Add("Time", Type.GetType("System.String"))
            ExTable.Columns.Add("Operator", Type.GetType("System.String"))
            ExTable.Columns.Add("Dilution", Type.GetType("System.Int32"))


        Catch ex As Exception
            ' Logged and swallowed, so ExTable may be left with only some columns.
            WriteError("Sub CreateDataTable", ex)
        End Try
    End Sub

    Private Sub FillExRow(ByVal E1 As Double, ByVal E2 As Double,
                          ByVal E3 As Double, ByVal E4 As Double,
                          ByVal Result As Double, ByVal B As Double)
        Try
            ExRow = ExTable.NewRow
            ' Uses the row count before the add, so the first row gets Index 0, the second 1, and
            ' so on.
            ExRow("Index") = ExTable.Rows.Count
            ExRow("Sample") = txtProbe.Text
            ExRow("E1") = E1
            ExRow("E2") = E2
            ExRow("E3") = E3
            ExRow("E4") = E4
            ' A negative result is stored as 0 with the remark "> 180"; for example, Result -2.5
            ' gives Result 0 and Remark "> 180".
            If Result < 0 Then
                ExRow("Result") = 0
                ExRow("Remark") = "> 180"
            Else
                ExRow("Result") = Result
                ExRow("Remark") = String.Empty
            End If

            ' Zero defaults keep the ES columns from being DBNull when the selected test fills
            ' none of them.
            ExRow("ES1") = 0
            ExRow("ES2") = 0
            ExRow("ES3") = 0
            ExRow("ES4") = 0
            ExRow("ES5") = 0
            ExRow("ES6") = 0
            ExRow("Delta") = B


            ExRow("Date") = MyParent.Get_Date_String
            ExRow("Time") = MyParent.Get_Time_String
            ExRow("Operator") = MyParent._MN_User.User_Name
            ExRow("Dilution") = Verdünnungsfaktor

            ' Each branch below overwrites the zero defaults; tests 12 and 13 fill four columns,
            ' and test 17 fills all six.
            If lstTest.SelectedIndex = 12 Then
                'Cyclamat
                ExRow("ES1") = Cyclamat(0)(1)
                ExRow("ES2") = Cyclamat(1)(1)
                ExRow("ES3") = Cyclamat(2)(1)
                ExRow("ES4") = Cyclamat(3)(1)
            End If

            If lstTest.SelectedIndex = 13 Then
                'Eisen
                ExRow("ES1") = Eisen(0)(1)
                ExRow("ES2") = Eisen(1)(1)
                ExRow("ES3") = Eisen(2)(1)
                ExRow("ES4") = Eisen(3)(1)
            End If

            If lstTest.SelectedIndex = 17 Then
                'Kupfer
                ExRow("ES1") = Kupfer(0)(1)
                ExRow("ES2") = Kupfer(1)(1)
                ExRow("ES3") = Kupfer(2)(1)
                ExRow("ES4") = Kupfer(3)(1)
                ExRow("ES5") = Kupfer(4)(1)
                ExRow("ES6") = Kupfer(5)(1)
            End If

            ' The row is added only after every field is set, so a failed assignment adds no row.
            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            ' The log includes the four readings and the result, formatted with CI; B is not
            ' included.
            WriteError("Sub FillExRow, E1 = " & E1.ToString(CI) & ", " _
                       & "E2 = " & E2.ToString(CI) & ", " _
                       & "E3 = " & E3.ToString(CI) & ", " _
                       & "E4 = " & E4.ToString(CI) & ", " _
                       & "Result = " & Result.ToString(CI), ex)
        End Try
    End Sub
End Class
