' Estimates how many pages a printout of the grid needs by replaying the vertical layout without
' drawing anything. Each call lays out one page's header and then rows starting at StartRow. When
' the running height reaches myEnde, it recurses for the next page. The shared AnzahlSeiten
' counter must be zero before the first call.
Option Strict On

Imports System.Data.OracleClient
Imports Microsoft.Office.Interop

Partial Friend Class frmEnzyme
    Inherits System.Windows.Forms.Form

#Region "Print Declarations"

#End Region

#Region "Print"

    Private Sub CountPages(ByVal StartRow As Integer, ByVal Y As Double, ByVal myEnde As Double)

        Dim newY As Double = Y

        Try
            ' The first page has a taller header, with eighteen 9-point lines and an extra
            ' 10-point block. Later pages use the short header.
            If AnzahlSeiten = 0 Then
                newY += Zeile12Bold
                newY += (2 * Zeile12)
                newY += (18 * Zeile9)
                newY += Zeile10Bold
                newY += (1.2 * Zeile10)
                AnzahlSeiten = 1


            Else
                newY += Zeile12Bold
                newY += (2 * Zeile12)
                newY += (3 * Zeile9)
                newY += Zeile10Bold
                AnzahlSeiten += 1
            End If
            newY += (1.2 * Zeile9)
            newY += (1.2 * Zeile9Bold)
            Dim MyNewPage As Boolean = False
            Dim myIndex As Integer = StartRow

            ' Each row takes 2.2 nine-point lines. The height check runs before the row is added,
            ' so a row still starts on this page while its top is above myEnde. After Exit For,
            ' myIndex is the first row that did not fit, so if rows 0 to 19 are placed, the next
            ' page starts at 20.
            For myIndex = StartRow To Grid1.Rows.Count - 1
                If newY >= myEnde Then
                    MyNewPage = True
                    Exit For
                End If
                newY += (2.2 * Zeile9)
            Next myIndex

            ' The new page is laid out again from the original Y. Recursion stops at 50 pages.
            If MyNewPage And AnzahlSeiten < 50 Then
                CountPages(myIndex, Y, myEnde)

            End If

        Catch ex As Exception
            WriteError("Sub SetNewValue, StartRow = " & StartRow.ToString(CI) & ", Y = " & Y.ToString(CI) & ", myEnde = " & myEnde.ToString(CI), ex)
        End Try

    End Sub

#End Region

#Region "Grid Declarations"

    Private Structure GridCell
        Dim row, col As Integer
        Dim Cell As TextBox
    End Structure

    Private Structure LetzteMessung
        Dim Sample, Parameter, Pos, SampleIndex As Integer
    End Structure

#End Region

    Private Enum MessStati
        IsOk
        IsSmallerZeroNull1
        IsSmallerZeroNull2
        IsSmallerZeroMeasure1
        IsSmallerZeroMeasure2
        IsSmallerZeroMeasure3
        IsToLowValue
        IsOutOfRange
        IsToHighValue
        IsError
    End Enum

End Class
