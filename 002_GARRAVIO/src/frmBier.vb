' Declares disposal and the per-instance state of frmBier: fonts, pens and a Graphics reference,
' several DataSets, DataTables and DataRows, jagged Double arrays, and Boolean flags whose
' comments mark program-loaded and measurement-running states. Disposal calls CleanUp and then
' frees the designer components, but only on an explicit dispose when the components container
' exists.
Imports System.Globalization
Imports System.Drawing.Drawing2D

Partial Friend Class frmBier
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if CleanUp or components.Dispose throws.
        Try
            ' CleanUp is skipped whenever components is Nothing, so it depends on the designer
            ' having created the container; it runs before the components are freed.
            If disposing AndAlso components IsNot Nothing Then
                CleanUp()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Typed as frmUVIS, the same form whose nested StandardMeasurement type is used below.
    ''' </summary>
    Dim MyParent                As frmUVIS

    Dim fontgreek               As Font
    Dim font8                   As Font
    Dim font10                  As Font

    Dim Grau                    As Color
    Dim Graustift               As Pen
    Dim Weisstift               As Pen
    Dim btgr                    As Graphics


    Dim ListDS                  As DataSet
    Dim ListTable               As DataTable
    Dim RunList                 As Boolean

    Dim NullIsMeasured          As Boolean

    ''' <summary>
    ''' Jagged arrays, so each inner row can have its own length; all stay Nothing until assigned.
    ''' </summary>
    Dim Kupfer()()              As Double
    Dim Cyclamat()()            As Double
    Dim Eisen()()               As Double


    Dim ds                      As DataSet
    Dim dt1                     As DataTable
    Dim dt2                     As DataTable
    Dim dt3                     As DataTable
    Dim dt4                     As DataTable
    Dim dt5                     As DataTable
    Dim dr                      As DataRow
    Dim ExportRow               As DataRow
    Dim ExportTable             As DataTable
    Dim ExRow                   As DataRow
    Dim ExTable                 As DataTable
    Dim IsNewStandard           As Boolean

    'TESTNAMEN, die am DEVICE im Setup angezeigt werden:
    '***************************************************
    Dim OnlineFenster As frmOnline
    Dim LoadIsReady As Boolean 'Bestimmungen, ob Programm geladen ist
    Dim MessungLäuft As Boolean 'Bestimmen, ob eine Messung gemacht wird
    Dim Abbrechen   As Boolean
    Dim HeaderIsSet As Boolean 'Header einer Tabelle
    Dim IsActivated As Boolean 'Aktivierter Arbeitsplatz
    ''' <summary>
    ''' Integer field that holds 0 until it is set.
    ''' </summary>
    Private Verdünnungsfaktor As Integer
    Dim IodCounter As Integer
    Private StandardMeasurement As frmUVIS.StandardMeasurement
End Class
