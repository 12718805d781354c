' Builds one row of the measurement results table from the form's current inputs and computed
' values and appends it to ExTable. The row carries sample details, absorbance results,
' calibration coefficients, dilution, the rounded final result, and date, time, user and device
' serial taken from MyParent. Columns 9 to 13 are filled one way in standard mode and another way
' otherwise.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data


Partial Friend Class frmStandard
	Inherits System.Windows.Forms.Form

    Private Structure Measurement
        Dim F4 As String
        Dim F3 As String
        Dim F2 As String
        Dim F1 As String
        Dim F0 As String
        Dim Result As String
        Dim SAKRes As String
        Dim TRes As String
        Dim ERes As String
        Dim Luft As Boolean
        Dim Wellenlänge As String
        Dim Nummer As String
        Dim Ort As String
        Dim Bezeichnung As String
        Dim Verdünnung As Integer
        Dim Soll As Double
        Dim Toleranz As Double
        Dim Trübung As Integer
    End Structure


    Sub FillExRow()
        Dim ColumnsName() As String
        Try
            ' NewRow only takes the table's schema; the row joins the table at Rows.Add, so any
            ' earlier exception leaves the table unchanged and is just logged.
            ExRow = ExTable.NewRow()
            ReDim ColumnsName(ExTable.Columns.Count - 1)
            Dim i As Integer
            For i = 0 To ExTable.Columns.Count - 1
                ColumnsName(i) = ExTable.Columns.Item(i).ColumnName
            Next

            ' Rows.Count is read before the add, so rows are numbered 0, 1, 2 and so on.
            ExRow.Item(0) = ExTable.Rows.Count
            ExRow.Item(1) = Me.lstWellenlänge.Text
            ExRow.Item(2) = Me.lstEinheit.Text
            ExRow.Item(3) = Me.txtBezeichnung.Text
            ExRow.Item(4) = Me.txtOrt.Text
            ExRow.Item(5) = Me.txtNummer.Text

            ' Math.Round rounds half to even by default, so 0.1235 becomes 0.124 and 0.1245
            ' becomes 0.124.
            ExRow.Item(6) = Math.Round(Extinktion, 3)
            ExRow.Item(7) = Math.Round(Transmission, 2)
            ExRow.Item(8) = Math.Round(SAK, 2)


            ' In standard mode only a factor and an intercept are kept, and the three higher
            ' coefficients are stored as 0.
            If IsStandard = True Then
                ExRow.Item(9) = 0
                ExRow.Item(10) = 0
                ExRow.Item(11) = 0

                ' Val stops at the first non-numeric character and only accepts a period as the
                ' decimal point, so "1,5" is stored as 1.
                ExRow.Item(12) = Val(Me.txtFaktor.Text)
                ExRow.Item(13) = Val(Me.txtAbschnitt.Text)
            Else
                ExRow.Item(9) = Val(Me.txtF4.Text)
                ExRow.Item(10) = Val(Me.txtF3.Text)
                ExRow.Item(11) = Val(Me.txtF2.Text)
                ExRow.Item(12) = Val(Me.txtF1.Text)
                ExRow.Item(13) = Val(Me.txtF0.Text)

            End If

            ExRow.Item(14) = Me.Verdünnungsfaktor

            Dim n As Integer
            ' Val gives 0 for non-numeric text. The digits are clamped to 0 to 4, so 7 rounds
            ' 1.234567 to 1.2346.
            n = CInt(Val(Me.txtDezimalen.Text.Trim))
            If n > 4 Then n = 4
            If n < 0 Then n = 0
            ExRow.Item(15) = Math.Round(Result, n)

            ExRow.Item(16) = MyParent.Get_Date_String
            ExRow.Item(17) = MyParent.Get_Time_String

            ExRow.Item(18) = MyParent._MN_User.User_Name
            ExRow.Item(19) = MyParent._Geraet.Seriennummer


            ExTable.Rows.Add(ExRow)
        Catch ex As Exception
            WriteError("Sub FillExRow", ex)
        Finally
            Erase ColumnsName
            ColumnsName = Nothing
        End Try


    End Sub


End Class
