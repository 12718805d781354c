' Holds the designer-generated part of a fixed-size dialog, together with fields for result
' arrays, stray-light counters and fonts. InitializeComponent builds a group of icon buttons,
' print and cancel buttons, a progress bar, four print documents, and four wavelength text boxes
' with labels. Dispose calls CleanUP, then disposes the designer container, then the base Form.
' Option Strict Off allows late binding and implicit narrowing conversions in this file.
' KeyPreview is set, so key events reach the form before the focused control.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Drawing.Printing

Imports System.Data.sqlClient
Imports GARRAVIO.clsSingleReports

#Region " Class frmKennlinien"
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmKennlinien
    Inherits System.Windows.Forms.Form


    Private MyParent As frmUVIS

    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until they are assigned or ReDim'd, so indexing
    ''' them earlier throws.
    ''' </summary>
    Private Ergebnis1() As Double
    Private Ergebnis2() As Double
    Private Ergebnis3() As Double
    Private Ergebnis4() As Double
    Private Ergebnis5() As Double
    Private RefErgebnis1() As Double
    Private RefErgebnis2() As Double
    Private RefErgebnis3() As Double
    Private RefErgebnis4() As Double
    Private RefErgebnis5() As Double
    Private NanoE1() As Double
    Private NanoE2() As Double
    Private NanoRes1() As Boolean
    Private NanoRes2() As Boolean
    Private NanoNull() As Integer
    Private NanoWert1() As Integer
    Private NanoWert2() As Integer
    Private NanoNullB() As Integer
    Private NanoWert1B() As Integer
    Private NanoWert2B() As Integer

    ''' <summary>
    ''' Unlike the arrays above, these Integer fields start at 0 rather than Nothing, so reading
    ''' them before assignment yields 0 instead of throwing.
    ''' </summary>
    Private StreuNull340 As Integer
    Private StreuNull370 As Integer
    Private StreuWert340 As Integer
    Private StreuWert370 As Integer
    Private StreuNull220 As Integer
    Private StreuWert220 As Integer

    Private StreuErgb1 As Double
    Private StreuErgb2 As Double

    Private StreuRefNull340 As Integer
    Private StreuRefNull370 As Integer
    Private StreuRefWert340 As Integer
    Private StreuRefWert370 As Integer
    Private StreuRefNull220 As Integer
    Private StreuRefWert220 As Integer

    Private WLS() As String

    ''' <summary>
    ''' The StringBuilder stays Nothing until it is created with New, so appending to it before then
    ''' throws a NullReferenceException.
    ''' </summary>
    Private OriginalData As Text.StringBuilder

    ''' <summary>
    ''' Dim at class level makes these fonts Private. Font implements IDisposable, so fonts stored
    ''' here hold resources until they are disposed.
    ''' </summary>
    Dim Font12Bold As Font
    Dim Font11Bold As Font
    Dim Font9Bold As Font
    Dim Font12Normal As Font
    Dim Font10 As Font
    Dim Font10Symbol As Font
    Dim Font11Normal As Font

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form is disposed even if CleanUP or
        ' components.Dispose throws.
        Try
            ' When disposing is False (the finalizer path), no managed objects are touched, and
            ' CleanUP does not run.
            If disposing AndAlso components IsNot Nothing Then
                ' CleanUP runs before components.Dispose, so ToolTip1 and the other container
                ' members still exist while it runs.
                CleanUP()
                ' ToolTip1 was created with Me.components as its container, so it is disposed
                ' here. The PrintDocument fields were created without a container and are not
                ' disposed by this call.
                components.Dispose()
            End If
        Finally
            ' Disposing the base Form also disposes the controls in its Controls collection,
            ' including the group box and the buttons inside it.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKennlinien))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.cmdStreulicht2 = New System.Windows.Forms.Button
        Me.cmdRauschen = New System.Windows.Forms.Button
        Me.cmdNano = New System.Windows.Forms.Button
        Me.cmdAuflösung = New System.Windows.Forms.Button
        Me.cmdWL = New System.Windows.Forms.Button
        Me.cmdStreulicht = New System.Windows.Forms.Button
        Me.cmdLampeUV = New System.Windows.Forms.Button
        Me.cmdLampeVIS = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.PrintDocument4 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument3 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument2 = New System.Drawing.Printing.PrintDocument
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.cmdDrucken = New System.Windows.Forms.Button
        Me.cmdAbbrechen = New System.Windows.Forms.Button
        Me.lblInfo = New System.Windows.Forms.Label
        Me.chkStatistik = New System.Windows.Forms.CheckBox
        Me.cmdSaveWavelengths = New System.Windows.Forms.Button
        Me.txtWL1 = New System.Windows.Forms.TextBox
        Me.txtWL2 = New System.Windows.Forms.TextBox
        Me.txtWL3 = New System.Windows.Forms.TextBox
        Me.txtWL4 = New System.Windows.Forms.TextBox
        Me.lblWL4 = New System.Windows.Forms.Label
        Me.lblWL3 = New System.Windows.Forms.Label
        Me.lblWL2 = New System.Windows.Forms.Label
        Me.lblWL1 = New System.Windows.Forms.Label
        Me.lblAchtung = New System.Windows.Forms.Label
        Me.GroupBox9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.cmdStreulicht2)
        Me.GroupBox9.Controls.Add(Me.cmdRauschen)
        Me.GroupBox9.Controls.Add(Me.cmdNano)
        Me.GroupBox9.Controls.Add(Me.cmdAuflösung)
        Me.GroupBox9.Controls.Add(Me.cmdWL)
        Me.GroupBox9.Controls.Add(Me.cmdStreulicht)
        Me.GroupBox9.Controls.Add(Me.cmdLampeUV)
        Me.GroupBox9.Controls.Add(Me.cmdLampeVIS)
        Me.GroupBox9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox9.Location = New System.Drawing.Point(12, 15)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox9.Size = New System.Drawing.Size(408, 81)
        Me.GroupBox9.TabIndex = 17
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Kennlinien"
        '
        'cmdStreulicht2
        '
        Me.cmdStreulicht2.Image = My.Resources.Resources.stray_i
        Me.cmdStreulicht2.Location = New System.Drawing.Point(233, 28)
        Me.cmdStreulicht2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdStreulicht2.Name = "cmdStreulicht2"
        Me.cmdStreulicht2.Size = New System.Drawing.Size(40, 40)
        Me.cmdStreulicht2.TabIndex = 5051
        Me.cmdStreulicht2.UseVisualStyleBackColor = True
        '
        'cmdRauschen
        '
        Me.cmdRauschen.Image = My.Resources.Resources.sn
        Me.cmdRauschen.Location = New System.Drawing.Point(349, 28)
        Me.cmdRauschen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdRauschen.Name = "cmdRauschen"
        Me.cmdRauschen.Size = New System.Drawing.Size(40, 40)
        Me.cmdRauschen.TabIndex = 5050
        Me.cmdRauschen.UseVisualStyleBackColor = True
        '
        'cmdNano
        '
        Me.cmdNano.Image = My.Resources.Resources.nanocheck
        Me.cmdNano.Location = New System.Drawing.Point(123, 28)
        Me.cmdNano.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdNano.Name = "cmdNano"
        Me.cmdNano.Size = New System.Drawing.Size(40, 40)
        Me.cmdNano.TabIndex = 5020
        Me.cmdNano.UseVisualStyleBackColor = True
        '
        'cmdAuflösung
        '
        Me.cmdAuflösung.Enabled = False
        Me.cmdAuflösung.Image = My.Resources.Resources.reso
        Me.cmdAuflösung.Location = New System.Drawing.Point(324, 28)
        Me.cmdAuflösung.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdAuflösung.Name = "cmdAuflösung"
        Me.cmdAuflösung.Size = New System.Drawing.Size(40, 40)
        Me.cmdAuflösung.TabIndex = 2000
        Me.cmdAuflösung.UseVisualStyleBackColor = True
        Me.cmdAuflösung.Visible = False
        '
        'cmdWL
        '
        Me.cmdWL.Image = My.Resources.Resources.wlok
        Me.cmdWL.Location = New System.Drawing.Point(292, 28)
        Me.cmdWL.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdWL.Name = "cmdWL"
        Me.cmdWL.Size = New System.Drawing.Size(40, 40)
        Me.cmdWL.TabIndex = 5040
        Me.cmdWL.UseVisualStyleBackColor = True
        '
        'cmdStreulicht
        '
        Me.cmdStreulicht.Image = My.Resources.Resources.stray_no2
        Me.cmdStreulicht.Location = New System.Drawing.Point(178, 28)
        Me.cmdStreulicht.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdStreulicht.Name = "cmdStreulicht"
        Me.cmdStreulicht.Size = New System.Drawing.Size(40, 40)
        Me.cmdStreulicht.TabIndex = 5030
        Me.cmdStreulicht.UseVisualStyleBackColor = True
        '
        'cmdLampeUV
        '
        Me.cmdLampeUV.Image = My.Resources.Resources.lampeuv
        Me.cmdLampeUV.Location = New System.Drawing.Point(66, 28)
        Me.cmdLampeUV.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdLampeUV.Name = "cmdLampeUV"
        Me.cmdLampeUV.Size = New System.Drawing.Size(40, 40)
        Me.cmdLampeUV.TabIndex = 5010
        Me.cmdLampeUV.UseVisualStyleBackColor = True
        '
        'cmdLampeVIS
        '
        Me.cmdLampeVIS.Image = My.Resources.Resources.lampevis1
        Me.cmdLampeVIS.Location = New System.Drawing.Point(15, 28)
        Me.cmdLampeVIS.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdLampeVIS.Name = "cmdLampeVIS"
        Me.cmdLampeVIS.Size = New System.Drawing.Size(40, 40)
        Me.cmdLampeVIS.TabIndex = 5000
        Me.cmdLampeVIS.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 220)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(408, 18)
        Me.ProgressBar1.TabIndex = 4103
        '
        'cmdDrucken
        '
        Me.cmdDrucken.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDrucken.ForeColor = System.Drawing.Color.Black
        Me.cmdDrucken.Image = My.Resources.Resources.drucker
        Me.cmdDrucken.Location = New System.Drawing.Point(303, 106)
        Me.cmdDrucken.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdDrucken.Name = "cmdDrucken"
        Me.cmdDrucken.Size = New System.Drawing.Size(40, 40)
        Me.cmdDrucken.TabIndex = 4102
        Me.cmdDrucken.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = CType(resources.GetObject("cmdAbbrechen.Image"), System.Drawing.Image)
        Me.cmdAbbrechen.Location = New System.Drawing.Point(361, 106)
        Me.cmdAbbrechen.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 4001
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 130)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(40, 16)
        Me.lblInfo.TabIndex = 4105
        Me.lblInfo.Text = "Label1"
        '
        'chkStatistik
        '
        Me.chkStatistik.AutoSize = True
        Me.chkStatistik.Location = New System.Drawing.Point(15, 106)
        Me.chkStatistik.Name = "chkStatistik"
        Me.chkStatistik.Size = New System.Drawing.Size(160, 20)
        Me.chkStatistik.TabIndex = 4106
        Me.chkStatistik.Text = "statistische Extinktionsgrenze"
        Me.chkStatistik.UseVisualStyleBackColor = True
        '
        'cmdSaveWavelengths
        '
        Me.cmdSaveWavelengths.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSaveWavelengths.ForeColor = System.Drawing.Color.Black
        Me.cmdSaveWavelengths.Image = My.Resources.Resources.readfromstick
        Me.cmdSaveWavelengths.Location = New System.Drawing.Point(190, 106)
        Me.cmdSaveWavelengths.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdSaveWavelengths.Name = "cmdSaveWavelengths"
        Me.cmdSaveWavelengths.Size = New System.Drawing.Size(40, 40)
        Me.cmdSaveWavelengths.TabIndex = 4108
        Me.cmdSaveWavelengths.UseVisualStyleBackColor = True
        '
        'txtWL1
        '
        Me.txtWL1.Location = New System.Drawing.Point(15, 174)
        Me.txtWL1.Name = "txtWL1"
        Me.txtWL1.Size = New System.Drawing.Size(60, 22)
        Me.txtWL1.TabIndex = 4109
        '
        'txtWL2
        '
        Me.txtWL2.Location = New System.Drawing.Point(135, 174)
        Me.txtWL2.Name = "txtWL2"
        Me.txtWL2.Size = New System.Drawing.Size(60, 22)
        Me.txtWL2.TabIndex = 4110
        '
        'txtWL3
        '
        Me.txtWL3.Location = New System.Drawing.Point(245, 174)
        Me.txtWL3.Name = "txtWL3"
        Me.txtWL3.Size = New System.Drawing.Size(60, 22)
        Me.txtWL3.TabIndex = 4111
        '
        'txtWL4
        '
        Me.txtWL4.Location = New System.Drawing.Point(360, 174)
        Me.txtWL4.Name = "txtWL4"
        Me.txtWL4.Size = New System.Drawing.Size(60, 22)
        Me.txtWL4.TabIndex = 4112
        '
        'lblWL4
        '
        Me.lblWL4.AutoSize = True
        Me.lblWL4.Location = New System.Drawing.Point(364, 199)
        Me.lblWL4.Name = "lblWL4"
        Me.lblWL4.Size = New System.Drawing.Size(52, 16)
        Me.lblWL4.TabIndex = 4113
        Me.lblWL4.Text = "637,4 nm"
        '
        'lblWL3
        '
        Me.lblWL3.AutoSize = True
        Me.lblWL3.Location = New System.Drawing.Point(242, 199)
        Me.lblWL3.Name = "lblWL3"
        Me.lblWL3.Size = New System.Drawing.Size(52, 16)
        Me.lblWL3.TabIndex = 4114
        Me.lblWL3.Text = "536,3 nm"
        '
        'lblWL2
        '
        Me.lblWL2.AutoSize = True
        Me.lblWL2.Location = New System.Drawing.Point(135, 199)
        Me.lblWL2.Name = "lblWL2"
        Me.lblWL2.Size = New System.Drawing.Size(52, 16)
        Me.lblWL2.TabIndex = 4115
        Me.lblWL2.Text = "453,5 nm"
        '
        'lblWL1
        '
        Me.lblWL1.AutoSize = True
        Me.lblWL1.Location = New System.Drawing.Point(12, 198)
        Me.lblWL1.Name = "lblWL1"
        Me.lblWL1.Size = New System.Drawing.Size(52, 16)
        Me.lblWL1.TabIndex = 4116
        Me.lblWL1.Text = "360,9 nm"
        '
        'lblAchtung
        '
        Me.lblAchtung.AutoSize = True
        Me.lblAchtung.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAchtung.ForeColor = System.Drawing.Color.DarkRed
        Me.lblAchtung.Location = New System.Drawing.Point(15, 155)
        Me.lblAchtung.Name = "lblAchtung"
        Me.lblAchtung.Size = New System.Drawing.Size(220, 16)
        Me.lblAchtung.TabIndex = 4117
        Me.lblAchtung.Text = "Achtung: keine Standard-Wellenlängen!"
        '
        'frmKennlinien
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(440, 243)
        Me.Controls.Add(Me.lblAchtung)
        Me.Controls.Add(Me.lblWL1)
        Me.Controls.Add(Me.lblWL2)
        Me.Controls.Add(Me.lblWL3)
        Me.Controls.Add(Me.lblWL4)
        Me.Controls.Add(Me.txtWL4)
        Me.Controls.Add(Me.txtWL3)
        Me.Controls.Add(Me.txtWL2)
        Me.Controls.Add(Me.txtWL1)
        Me.Controls.Add(Me.cmdSaveWavelengths)
        Me.Controls.Add(Me.chkStatistik)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdDrucken)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.GroupBox9)
        Me.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKennlinien"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmKennlinien"
        Me.GroupBox9.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' With WithEvents, Handles clauses attach to whatever object the field holds, and reassigning
    ''' the field moves those handlers to the new object.
    ''' </summary>
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The eight icon buttons sit in GroupBox9's Controls, so their Locations are relative to the
    ''' group box, and moving it moves them all together.
    ''' </summary>
    Public WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Public WithEvents cmdRauschen As System.Windows.Forms.Button
    Public WithEvents cmdNano As System.Windows.Forms.Button
    ''' <summary>
    ''' InitializeComponent sets this button to both Enabled False and Visible False, so it neither
    ''' shows nor takes clicks unless code changes both properties.
    ''' </summary>
    Public WithEvents cmdAuflösung As System.Windows.Forms.Button
    Public WithEvents cmdWL As System.Windows.Forms.Button
    Public WithEvents cmdStreulicht As System.Windows.Forms.Button
    Public WithEvents cmdLampeUV As System.Windows.Forms.Button
    Public WithEvents cmdLampeVIS As System.Windows.Forms.Button
    ''' <summary>
    ''' This button's image comes from the form's own resources through ComponentResourceManager,
    ''' while the other buttons use My.Resources.
    ''' </summary>
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdDrucken As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' The four print documents are components, not controls, and they are never added to Controls.
    ''' </summary>
    Public WithEvents PrintDocument4 As System.Drawing.Printing.PrintDocument
    Public WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Public WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents cmdStreulicht2 As System.Windows.Forms.Button
    Public WithEvents lblInfo As System.Windows.Forms.Label
    ''' <summary>
    ''' The check box starts unchecked, because Checked defaults to False.
    ''' </summary>
    Public WithEvents chkStatistik As System.Windows.Forms.CheckBox
    Public WithEvents cmdSaveWavelengths As System.Windows.Forms.Button
    ''' <summary>
    ''' Unlike the Public controls above, these text boxes are Friend and start with empty Text.
    ''' </summary>
    Friend WithEvents txtWL1 As System.Windows.Forms.TextBox
    Friend WithEvents txtWL2 As System.Windows.Forms.TextBox
    Friend WithEvents txtWL3 As System.Windows.Forms.TextBox
    Friend WithEvents txtWL4 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' At design time, lblWL1 to lblWL4 show 360,9, 453,5, 536,3 and 637,4 nm beneath txtWL1 to
    ''' txtWL4.
    ''' </summary>
    Friend WithEvents lblWL4 As System.Windows.Forms.Label
    Friend WithEvents lblWL3 As System.Windows.Forms.Label
    Friend WithEvents lblWL2 As System.Windows.Forms.Label
    Friend WithEvents lblWL1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The warning label is visible from the start, in dark red at (15, 155), above the wavelength
    ''' boxes.
    ''' </summary>
    Friend WithEvents lblAchtung As System.Windows.Forms.Label
End Class
#End Region
