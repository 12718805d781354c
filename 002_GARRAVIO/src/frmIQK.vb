' Declares the disposal logic and the private state of a form class. The state covers paths,
' datasets, tables and views, measurement values, statistics and paging counters, and the other
' parts of the same partial class share it. Disposal runs the class's own CleanUp before releasing
' the designer container, and base disposal always follows.
Imports System.Math
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.ServiceProcess
Imports System.Globalization
Imports System.Windows

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmIQK
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even when CleanUp or components.Dispose throws.
        Try
            ' Managed cleanup happens only on explicit disposal and only when the designer
            ' container exists, so if components is Nothing, CleanUp is skipped as well.
            If disposing AndAlso components IsNot Nothing Then
                ' CleanUp runs before components.Dispose, so anything it touches in the container
                ' has not been disposed yet.
                CleanUp()
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Declarations for frmIQK 1"
    Private MyParent As frmUVIS

    Private IsLoaded As Boolean

    Private DataPath As String
    Private MethodenFilePath As String
    Private MethodenFilePath2 As String

    Private dv As DataView
    Private ds As DataSet
    Private CI As CultureInfo

    ''' <summary>
    ''' Dim at class level declares private fields, the same access as the Private declarations
    ''' around them.
    ''' </summary>
    Dim ds_MethodenFile As DataSet
    Dim dt_MN_Teste As DataTable
    Dim dt_MN_Standards As DataTable
    Dim dv_MN_Teste As DataView
    Dim dv_MN_Standards As DataView
    Dim dt_Special_Methods As DataTable
    Dim dv_Special_Methods As DataView

    Private GTable As DataTable
    Private tTable As DataTable

    '---------------------
    Private LoadIsReady As Boolean

    Private Anwender As String
    Private SelectedAnwender As String
    Private Seriennummer As String
    Private Kenngröße As String
    Private Datum As String
    Private AbDatum As Date
    Private BisDatum As Date
    Private Messwert As Single
    Private Sollwert As Single
    Private Delta As Single

    Private MethodenDigits As Integer
    Private Methodennummer As String
    Private Methodenname As String
    Private Wellenlänge As String
    Private Stellen As Integer

    Private XMLNames As String()
    Private XMLTypes As Type()
    Private NamenSpalte As String

    Private IsActivated As Boolean
    Private IsIQK As Boolean

    Private OriginalTableHasChanged As Boolean
    Private Sortsuccess As Boolean

    Private Seite As Integer
    Private ErsteZeile As Integer
    Private LetzteZeile As Integer

    ''' <summary>
    ''' These statistics are Single, so they hold about seven significant decimal digits.
    ''' </summary>
    Private Mittelwert As Single
    Private Stdabw As Single
    Private Grenzwert As Single
    Private Toleranz As Single

    Private Seiten As Integer
    Private StartSeite As Integer
    Private EndSeite As Integer

    Private NCTest As QuariRiaTest
    Private StandardValue As Single

    '----------------------

    Private NichtAnzeigen As Boolean
    Private HeaderCounter0 As Integer
    Private HeaderCounter1 As Integer
    Private HeaderCounter2 As Integer
    Private HeaderCounter3 As Integer
    Private HeaderCounter5 As Integer

#End Region

End Class
