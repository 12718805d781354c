<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWeinscan
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWeinscan))
        Me.cmdOpenOffice = New System.Windows.Forms.Button()
        Me.cmdExcel = New System.Windows.Forms.Button()
        Me.cmdAbbrechen = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdNeuLaden = New System.Windows.Forms.Button()
        Me.Grid1 = New System.Windows.Forms.DataGridView()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.chkRaw = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFaktor = New System.Windows.Forms.TextBox()
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOpenOffice
        '
        Me.cmdOpenOffice.Image = My.Resources.Resources.ods
        Me.cmdOpenOffice.Location = New System.Drawing.Point(485, 21)
        Me.cmdOpenOffice.Name = "cmdOpenOffice"
        Me.cmdOpenOffice.Size = New System.Drawing.Size(40, 40)
        Me.cmdOpenOffice.TabIndex = 1073
        Me.cmdOpenOffice.UseVisualStyleBackColor = True
        '
        'cmdExcel
        '
        Me.cmdExcel.Image = My.Resources.Resources.excel3
        Me.cmdExcel.Location = New System.Drawing.Point(427, 21)
        Me.cmdExcel.Name = "cmdExcel"
        Me.cmdExcel.Size = New System.Drawing.Size(40, 40)
        Me.cmdExcel.TabIndex = 1072
        Me.cmdExcel.UseVisualStyleBackColor = True
        '
        'cmdAbbrechen
        '
        Me.cmdAbbrechen.Image = My.Resources.Resources.ende
        Me.cmdAbbrechen.Location = New System.Drawing.Point(658, 23)
        Me.cmdAbbrechen.Name = "cmdAbbrechen"
        Me.cmdAbbrechen.Size = New System.Drawing.Size(40, 40)
        Me.cmdAbbrechen.TabIndex = 1076
        Me.cmdAbbrechen.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(603, 21)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(40, 40)
        Me.cmdPrint.TabIndex = 1075
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Image = My.Resources.Resources.copy
        Me.cmdCopy.Location = New System.Drawing.Point(546, 21)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(40, 40)
        Me.cmdCopy.TabIndex = 1074
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdNeuLaden
        '
        Me.cmdNeuLaden.Image = My.Resources.Resources.arrow_green_left
        Me.cmdNeuLaden.Location = New System.Drawing.Point(366, 21)
        Me.cmdNeuLaden.Name = "cmdNeuLaden"
        Me.cmdNeuLaden.Size = New System.Drawing.Size(40, 40)
        Me.cmdNeuLaden.TabIndex = 1071
        Me.cmdNeuLaden.UseVisualStyleBackColor = True
        '
        'Grid1
        '
        Me.Grid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grid1.Location = New System.Drawing.Point(7, 69)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Size = New System.Drawing.Size(880, 321)
        Me.Grid1.TabIndex = 1077
        '
        'chkRaw
        '
        Me.chkRaw.AutoSize = True
        Me.chkRaw.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRaw.ForeColor = System.Drawing.Color.Navy
        Me.chkRaw.Location = New System.Drawing.Point(12, 21)
        Me.chkRaw.Name = "chkRaw"
        Me.chkRaw.Size = New System.Drawing.Size(101, 20)
        Me.chkRaw.TabIndex = 1310
        Me.chkRaw.Text = "use raw data"
        Me.chkRaw.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(157, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 1311
        Me.Label1.Text = "Verdünnungsfaktor"
        '
        'txtFaktor
        '
        Me.txtFaktor.Location = New System.Drawing.Point(260, 22)
        Me.txtFaktor.Name = "txtFaktor"
        Me.txtFaktor.Size = New System.Drawing.Size(41, 20)
        Me.txtFaktor.TabIndex = 1312
        Me.txtFaktor.Text = "1"
        '
        'frmWeinscan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(904, 407)
        Me.Controls.Add(Me.txtFaktor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkRaw)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.cmdOpenOffice)
        Me.Controls.Add(Me.cmdExcel)
        Me.Controls.Add(Me.cmdAbbrechen)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdNeuLaden)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWeinscan"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmWeinscan"
        CType(Me.Grid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdOpenOffice As System.Windows.Forms.Button
    Public WithEvents cmdExcel As System.Windows.Forms.Button
    Public WithEvents cmdAbbrechen As System.Windows.Forms.Button
    Public WithEvents cmdPrint As System.Windows.Forms.Button
    Public WithEvents cmdCopy As System.Windows.Forms.Button
    Public WithEvents cmdNeuLaden As System.Windows.Forms.Button
    Public WithEvents Grid1 As DataGridView
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents chkRaw As System.Windows.Forms.CheckBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtFaktor As System.Windows.Forms.TextBox
End Class
