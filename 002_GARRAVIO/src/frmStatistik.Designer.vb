<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatistik
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            Call CleanUP()
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private MyParent As frmUVIS
    Private CI As System.Globalization.CultureInfo
    Private StartIndex As Integer
    Private OldListIndex As Integer
    Private dr As System.Data.DataRow
    Private Det As clsRegression
    Private bmp As System.Drawing.Bitmap
    Private btgr As System.Drawing.Graphics
    Private BStift As System.Drawing.Pen
    Private GStift As System.Drawing.Pen
    Private SStift As System.Drawing.Pen
    Private R1Stift As System.Drawing.Pen
    Private R2Stift As System.Drawing.Pen
    Private GreyStift As System.Drawing.Pen
    Private LoadIsReady As Boolean
    Private TableIsFilled As Boolean
    Private TableIsFixed As Boolean
    Private IsCalculated As Boolean
    Private OhneNullRechnen As Boolean
    Private IsActivated As Boolean
    Private SavedAsFile As Boolean
    Private IsFromFile As Boolean
    Private MethodIsSet As Boolean
    Private IstAbbruch As Boolean
    Private IstZweiNull As Boolean
    Private NoCuvTest As Boolean
    Private Correlation() As Double
    Private Terminator As String
    Private SEP As Char
    Private FirstValue As Double
    Private SecondValue As Double
    Private Y()() As Double
    Private FFaktor()() As Double
    Private UseY() As Boolean
    Private Outlier() As Boolean
    Private Sy0() As Double
    Private SF0() As Double
    Private SF1() As Double
    Private verfSt() As Double
    Private verfVarKo() As Double
    Private Bestimmungsgrenze As Double
    Private Nachweisgrenze As Double
    Private Erfassungsgrenze As Double
    Private A() As Double
    Private B() As Double
    Private C() As Double
    Private D() As Double
    Private E() As Double
    Private F() As Double
    Private K() As Double
    Private Sx() As Double
    Private Sy() As Double
    Private Sxy() As Double
    Private V() As Double
    Private Xmax As Double
    Private Xmin As Double
    Private Ymax As Double
    Private Ymin As Double
    Private D1 As Double
    Private DifX As Double
    Private DifY As Double
    Private Breite As Double
    Private Höhe As Double
    Private FaktorX As Double
    Private FaktorY As Double
    Private bx As Double
    Private by As Double
    Private DeltaX As Double
    Private VB1 As Double
    Private VB2 As Double
    Private IsIntern As Boolean
    Private Seite As Integer
    Private Const MinSatzlänge As Integer = 40
    Private Const Grenze As Double = 0.03
    Private Const MarginX As Integer = 10
    Private Const MarginY As Integer = 10
    Private FirstCuvette As String
    Private DeleteFromFileLoad As Boolean
    Private ext As String
    Private Dezimalzeichen As Char
    Private Daten As System.Text.StringBuilder
    Private ZeroIsMeasured As Boolean
    Private IsDINMode As Boolean
End Class
